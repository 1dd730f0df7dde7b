Imports System.Net

''' <summary>
''' xUnit makes a new instance for each test, so every test gets its own VersionListServer and its
''' own proxy change, and both are undone in Dispose.
''' </summary>
Public Class UpdateTests
    Implements IDisposable

    Private ReadOnly m_OldProxy As IWebProxy = WebRequest.DefaultWebProxy
    Private ReadOnly m_Server As VersionListServer
    ' A version one build newer than AspectGuide's own, listed under its name.
    Private ReadOnly m_OwnNext As String

    Public Sub New()
        Dim ver As Version = GetType(clsUpdate).Assembly.GetName().Version
        ' Adds one to the build number, so an assembly version of 1.2.3 lists "1.2.4", which is
        ' always newer than the assembly's own version.
        m_OwnNext = String.Format("{0}.{1}.{2}", ver.Major, ver.Minor, ver.Build + 1)
        m_Server = New VersionListServer(String.Join(vbLf, {
            "Newer 2.1.0",
            "Numbers 1.10.0",
            "Skipped 3.0.0 extra",
            "Lonely",
            "AspectGuide " & m_OwnNext}))
        ' Every web request made through the default proxy now goes to the local server, whatever
        ' host it names.
        WebRequest.DefaultWebProxy = New WebProxy(m_Server.Address)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Server.Dispose()
        ' Puts the old proxy back so that later tests reach the network as before.
        WebRequest.DefaultWebProxy = m_OldProxy
    End Sub

    ' Several checks in a row, as a user who opens About again and again.
    <Fact>
    Public Sub CheckUpdateGivesOnlyANewerListedVersion()
        Assert.Equal("2.1.0", clsUpdate.CheckUpdate("Newer", "2.0.9"))
        Assert.Equal(String.Empty, clsUpdate.CheckUpdate("Newer", "2.1.0"))
        Assert.Equal(String.Empty, clsUpdate.CheckUpdate("Newer", "2.2.0"))
        Assert.Equal(String.Empty, clsUpdate.CheckUpdate("Unlisted", "1.0.0"))
        ' As strings, "1.10.0" would sort before "1.9.0", so this result shows that each part of
        ' the version is compared as a number.
        Assert.Equal("1.10.0", clsUpdate.CheckUpdate("Numbers", "1.9.0"))
    End Sub

    <Fact>
    Public Sub LinesThatAreNotTwoFieldsAreSkipped()
        ' "Skipped 3.0.0 extra" has three fields and "Lonely" has one, so neither line yields a
        ' version.
        Assert.Equal(String.Empty, clsUpdate.CheckUpdate("Skipped", "1.0.0"))
        Assert.Equal(String.Empty, clsUpdate.CheckUpdate("Lonely", "1.0.0"))
    End Sub

    <Fact>
    Public Sub CheckUpdateReadsTheAssemblysNameAndVersion()
        Assert.Equal(m_OwnNext, clsUpdate.CheckUpdate(GetType(clsUpdate).Assembly))
    End Sub

    <Fact>
    Public Sub NothingListeningGivesEmptyString()
        ' Stopping the listener makes the request fail, and CheckUpdate must then return an empty
        ' string instead of throwing.
        m_Server.Dispose()
        Assert.Equal(String.Empty, clsUpdate.CheckUpdate("Newer", "2.0.9"))
    End Sub

End Class
