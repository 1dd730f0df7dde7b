' Settings dialog that holds slider values in fields and writes them to clsSettings only when OK
' is clicked, so Cancel leaves the settings unchanged.
Imports System.Windows
Imports System.Windows.Controls

Class winSettings

    Dim m_BigStep As Integer
    Dim m_BlackLevel As Integer

    Private Sub btnCancel_Click(sender As Object, e As RoutedEventArgs) Handles btnCancel.Click
        Me.DialogResult = False
    End Sub

    Private Sub btnOk_Click(sender As Object, e As RoutedEventArgs) Handles btnOk.Click
        ' The dialog result tells the opener whether the values were accepted.
        clsSettings.BigStep = m_BigStep
        clsSettings.BlackLevel = m_BlackLevel
        Me.DialogResult = True
    End Sub

    Private Sub sldBigStep_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles sldBigStep.ValueChanged
        ' Assigning the slider's Double to an Integer rounds it to the nearest whole number.
        m_BigStep = sldBigStep.Value
        txtBigStep.Text = m_BigStep.ToString
    End Sub

    Private Sub sldBlackLevel_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles sldBlackLevel.ValueChanged
        m_BlackLevel = sldBlackLevel.Value
        txtBlackLevel.Text = m_BlackLevel.ToString
    End Sub

    ''' <summary>
    ''' Setting the sliders raises ValueChanged, which fills the fields and text boxes from the
    ''' stored settings.
    ''' </summary>
    Private Sub winSettings_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        sldBigStep.Value = clsSettings.BigStep
        sldBlackLevel.Value = clsSettings.BlackLevel
    End Sub
End Class
