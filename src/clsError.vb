''' <summary>
''' Shows a given exception in a modal winError dialog.
''' </summary>
Public Class clsError

    Public Shared Sub ShowError(ByVal ex As Exception)
        Dim w As New winError(ex)
        w.ShowDialog()
    End Sub

End Class
