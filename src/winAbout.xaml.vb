Public Class winAbout

#Region " Windows code "

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    Private Sub hlink_RequestNavigate(ByVal sender As System.Object, ByVal e As System.Windows.Navigation.RequestNavigateEventArgs) Handles hlink.RequestNavigate
        Try
            ' A Hyperlink outside a navigation host does not open the page itself, so the URI is
            ' handed to the shell and the event marked handled.
            System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo(e.Uri.AbsoluteUri))
            e.Handled = True
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub winAbout_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Try
            ' The build date shown is the assembly file's last write time, so copying or
            ' reinstalling the file changes it.
            Dim fi As New System.IO.FileInfo(System.Reflection.Assembly.GetExecutingAssembly().Location)
            Dim dtBuild As DateTime = fi.LastWriteTime
            Me.txtProgram.Text = My.Application.Info.ProductName

            Dim ver As Version = My.Application.Info.Version
            Me.txtVersion.Text = String.Format("Version {0}.{1}.{2} {3}", ver.Major, ver.Minor, ver.Build, dtBuild.ToShortDateString)
            ver = Nothing

            Me.txtCopyright.Text = My.Application.Info.Copyright
            ' An empty result is treated as up to date; any other text is shown as the version
            ' that is available.
            Dim VerText As String = clsUpdate.CheckUpdate()
            If VerText = String.Empty Then
                Me.brdCurrent.Visibility = Windows.Visibility.Visible
            Else
                Me.brdNewVersion.Visibility = Windows.Visibility.Visible
                Me.txtNewVer.Text = String.Format("Version {0} is available.", VerText)
            End If
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

#End Region

End Class
