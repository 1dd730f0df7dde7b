' Looks up the newest published version of a program in a downloaded text list and returns it only
' when it is numerically higher than the running version; any other outcome returns an empty
' string. The overloads without a name derive the program name and a "major.minor.build" version
' string, either from an assembly's full name or from the application's own info, and pass them to
' the main CheckUpdate. That method refills the shared dict through BuildDictionary before it
' reads it, and only then calls NewExists, which also reads dict.
Imports System.Net
Imports System.IO
Imports System.Net.NetworkInformation

Public Class clsUpdate
    Private Shared dict As Dictionary(Of String, String)
    Const VersionFile As String = "http://updates.example/Versions.txt"

    Public Shared Function CheckUpdate(ProgName As String, CurrentVersion As String) As String
        Try
            If Not NetworkInterface.GetIsNetworkAvailable Then Return String.Empty
            If Not BuildDictionary() Then Return String.Empty
            If Not dict.ContainsKey(ProgName) Then Return String.Empty
            ' An exact text match means the program is current, so no numeric comparison is
            ' needed.
            If dict(ProgName) = CurrentVersion Then Return String.Empty

            Dim NewVersion As String = dict(ProgName)
            ' Compares numerically, so a listed version lower than the current one yields no
            ' update. For example, 1.4.2 against 1.10.0 compares 4 with 10 and reports an update.
            If Not NewExists(ProgName, CurrentVersion) Then Return String.Empty
            Return NewVersion
        Catch ex As Exception
            clsError.ShowError(ex)
            Return String.Empty
        End Try
    End Function

    Public Shared Function CheckUpdate(assembly As Reflection.Assembly) As String
        Dim tmpStr() As String = assembly.FullName.Split(",")
        Dim progname As String = tmpStr(0)
        Dim versionParts() As String = tmpStr(1).Split("=")(1).Split(".")
        Dim versionNumber As String = String.Join(".", {versionParts(0), versionParts(1), versionParts(2)})
        Return CheckUpdate(progname, versionNumber)
    End Function

    Public Shared Function CheckUpdate() As String
        Dim ver As Version = My.Application.Info.Version
        ' The revision is dropped so the string has the same three-part form as the list entries.
        Dim VersionNumber As String = String.Format("{0}.{1}.{2}", ver.Major, ver.Minor, ver.Build)
        ver = Nothing
        Return CheckUpdate(My.Application.Info.ProductName, VersionNumber)
    End Function

    Private Shared Function BuildDictionary() As Boolean
        Dim retval As Boolean = False

        Try
            ' The list is rebuilt on every call, so entries from an earlier download never linger.
            dict = New Dictionary(Of String, String)
            Using wc As New WebClient
                Dim TextStream As Stream

                Try
                    wc.Headers.Add("User-Agent: Other")
                    TextStream = wc.OpenRead(VersionFile)
                Catch ex As Exception
                    ' A failed download returns False without showing an error.
                    Return False
                End Try

                ' Disposing the reader also closes the response stream, on every path.
                Using StreamReader As New IO.StreamReader(TextStream)

                    Dim programarray() As String
                    Do While StreamReader.Peek() >= 0
                        ' Split() with no arguments splits at whitespace, so only lines of exactly
                        ' two tokens, such as "ProgName 1.2.3", are kept.
                        programarray = StreamReader.ReadLine().Split()
                        If programarray.Count = 2 Then
                            dict.Add(programarray(0), programarray(1))
                            retval = True
                        End If
                    Loop
                End Using
            End Using

        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
        Return retval

    End Function

    ''' <summary>
    ''' Returns True only when the listed version is higher in the first part that differs. It
    ''' returns False when all three parts are equal, and also when a part is missing or not
    ''' numeric, because the exception is caught.
    ''' </summary>
    Private Shared Function NewExists(ProgName As String, CurrentVersion As String) As Boolean
        Try
            Dim CurV() As String = CurrentVersion.Split(".")
            Dim NewV() As String = dict(ProgName).Split(".")

            If CInt(CurV(0)) > CInt(NewV(0)) Then Return False
            If CInt(CurV(0)) < CInt(NewV(0)) Then Return True

            If CInt(CurV(1)) > CInt(NewV(1)) Then Return False
            If CInt(CurV(1)) < CInt(NewV(1)) Then Return True

            If CInt(CurV(2)) > CInt(NewV(2)) Then Return False
            If CInt(CurV(2)) < CInt(NewV(2)) Then Return True

        Catch ex As Exception
            clsError.ShowError(ex)
        End Try

        Return False
    End Function

End Class
