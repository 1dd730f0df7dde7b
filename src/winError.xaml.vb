''' <summary>
''' Runs a dialog showing product name, version, current time, OS name and a shortened trace of the
''' exception passed to the constructor. FilterErrorText splits the text on carriage returns and
''' keeps the first line plus only the lines containing ".vb:". With CRLF newlines, each kept line
''' still begins with its line feed, so the line breaks survive. The email button turns those line
''' feeds into "%0D%0A" and opens a mailto URI with a subject and body built from the displayed
''' fields. It shows a message box if that fails, and closes the window either way.
''' </summary>
Public Class winError

    Private m_Ex As Exception

    Public Sub New(ex As Exception)
        InitializeComponent()
        m_Ex = ex
    End Sub

#Region " Windows code "

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    Private Sub winError_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Dim ai As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo = My.Application.Info
        txtProgram.Text = ai.ProductName
        txtVersion.Text = String.Format("{0}.{1}.{2}", ai.Version.Major, ai.Version.Minor, ai.Version.Build)
        ai = Nothing
        txtTime.Text = Now.ToShortDateString & " " & Now.ToLongTimeString
        txtOS.Text = My.Computer.Info.OSFullName
        txtError.Text = FilterErrorText(m_Ex.ToString)
    End Sub

    Private Function FilterErrorText(ErrorText As String) As String
        Dim Lines() As String = ErrorText.Split(vbCr)
        Dim sb As New System.Text.StringBuilder

        sb.Append(Lines(0))
        For Each item In Lines
            If item.Contains(".vb:") Then
                sb.Append(item)
            End If
        Next
        Return sb.ToString
    End Function

    Private Sub btnEmail_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnEmail.Click
        Try
            Dim strTo As String = "support@aspectguide.example"
            Dim strSubject As String = String.Format("Error in {0}", txtProgram.Text)
            Dim strBody As String = String.Format("{0} ver. {1}%0D%0ATime: {2}%0D%0AOS: {3}%0D%0A%0D%0A{4}", txtProgram.Text, txtVersion.Text, txtTime.Text, txtOS.Text, txtError.Text.Replace(ControlChars.Lf, "%0D%0A"))
            Process.Start(String.Format("mailto:{0}?subject={1}&body={2}", strTo, strSubject, strBody))
        Catch ex As Exception
            System.Windows.MessageBox.Show("Unable to create email")
        Finally
            Close()
        End Try
    End Sub

#End Region

End Class
