' The classes keep shared state (clsSettings, clsUpdate and the default proxy), so the tests run
' one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' These tests read and write the real settings key under the current user's registry hive.
''' </summary>
Public Class SettingsTests

    Private Const MainKey As String = "Software\Solnovia Ixvaza\AspectGuide"

    <Fact>
    Public Sub SaveThenLoadBringsBackTheSavedValues()
        clsSettings.BlackLevel = 33
        clsSettings.BigStep = 7
        clsSettings.Save()
        ' The values change after saving, so the asserts pass only if Load reads them back from
        ' the registry.
        clsSettings.BlackLevel = 1
        clsSettings.BigStep = 2

        clsSettings.Load()

        Assert.Equal(33, clsSettings.BlackLevel)
        Assert.Equal(7, clsSettings.BigStep)
    End Sub

    <Fact>
    Public Sub LoadWithoutKeyLeavesTheValues()
        ' Passing False means no exception is thrown if the key is already gone.
        Registry.CurrentUser.DeleteSubKeyTree(MainKey, False)
        clsSettings.BlackLevel = 12
        clsSettings.BigStep = 34

        clsSettings.Load()

        Assert.Equal(12, clsSettings.BlackLevel)
        Assert.Equal(34, clsSettings.BigStep)
    End Sub

End Class

Public Class DiscTests

    <Fact>
    Public Sub NoOpticalDriveGivesEmptyString()
        ' Expects a machine with no optical drive, where GetDiscType returns an empty string.
        Assert.Equal(String.Empty, clsFindDisc.GetDiscType())
    End Sub

End Class
