''' <summary>
''' Shows the size and aspect ratio of the picture on screen and the type of disc in the drive, and
''' opens the settings, help and about dialogs. Settings are loaded once when the window loads.
''' Measure asks m_Size for the picture's edges, which come back through the FoundSize handler, and
''' then asks clsFindDisc for the disc type. Each handler catches its own exceptions and passes them
''' to clsError.ShowError, so one failed action leaves the window usable.
''' </summary>
Class MainWindow

    ''' <summary>
    ''' Reads the screen size when the window is created; GetSize reports through FoundSize.
    ''' </summary>
    Private WithEvents m_Size As New clsSize

#Region " Windows code "

    Private Sub MainWindow_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Try
            ' If loading fails, the error is shown and the settings keep whatever values they held
            ' before.
            clsSettings.Load()
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub btnMeasure_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnMeasure.Click
        Try
            m_Size.GetSize()

            Dim DiscType As String = clsFindDisc.GetDiscType()
            ' An empty string from GetDiscType is taken to mean no disc was found.
            If DiscType = String.Empty Then
                Me.txtDisc.Text = "Disc: none"
            Else
                Me.txtDisc.Text = String.Format("Disc: {0}", DiscType)
            End If
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub m_Size_FoundSize(ImgTop As Integer, ImgBottom As Integer, ImgLeft As Integer, ImgRight As Integer) Handles m_Size.FoundSize
        Try
            ' The four values are the first dark pixels outside the picture; all zero means none
            ' was found.
            If ImgTop = 0 AndAlso ImgBottom = 0 AndAlso ImgLeft = 0 AndAlso ImgRight = 0 Then
                Me.txtSize.Text = "No picture found."
                Me.txtRatio.Text = String.Empty
            Else
                ' The edges lie one pixel outside the picture, so the picture runs from ImgLeft +
                ' 1 to ImgRight - 1; for example, left 10 and right 1931 give a width of 1920.
                Dim ImgWidth As Integer = ImgRight - ImgLeft - 1
                ' For example, top 5 and bottom 1086 give a height of 1080.
                Dim ImgHeight As Integer = ImgBottom - ImgTop - 1
                Me.txtSize.Text = String.Format("Size: {0} x {1}", ImgWidth, ImgHeight)
                ' Dividing with / gives a Double rather than a whole number, so 1920 / 1080 prints
                ' as "1.78:1".
                Me.txtRatio.Text = String.Format("Aspect ratio: {0:0.00}:1", ImgWidth / ImgHeight)
            End If
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub btnSettings_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnSettings.Click
        Try
            ' winSettings sets clsSettings only on OK, and only Save keeps the new values.
            Dim w As New winSettings With {.Owner = Me}
            ' ShowDialog returns a nullable Boolean, so the test is true only when the dialog
            ' closed with OK; Cancel or closing the window saves nothing.
            If w.ShowDialog() = True Then clsSettings.Save()
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnHelp.Click
        Try
            ' Setting Owner keeps the dialog above the main window and minimizes it along with the
            ' main window.
            Dim w As New winHelp With {.Owner = Me}
            w.ShowDialog()
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub btnAbout_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnAbout.Click
        Try
            Dim w As New winAbout With {.Owner = Me}
            w.ShowDialog()
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

#End Region

End Class
