' Help window that closes on Escape, caught in the preview phase before child controls.
Imports System.Windows.Input

Class winHelp

    Private Sub winHelp_PreviewKeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles Me.PreviewKeyDown
        Try
            If e.Key = Key.Escape Then Me.Close()
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub
End Class
