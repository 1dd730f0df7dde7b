' Classifies the disc in the optical drive by its top-level folders and returns "BD" for BDMV,
' "DVD" for VIDEO_TS, and "?" for anything else or when more than one optical drive exists. It
' returns an empty string when there is no ready optical drive, or after an error has been shown.
Imports System.IO

Public Class clsFindDisc

    Public Shared Function GetDiscType() As String
        Dim DiscType As String = String.Empty

        Try
            Dim drives() As DriveInfo = DriveInfo.GetDrives()     ' Find all drives
            Dim cntDrive As Integer = 0
            For Each drive As DriveInfo In drives
                If drive.DriveType = DriveType.CDRom Then
                    cntDrive += 1
                    If drive.IsReady Then
                        ' GetDirectories returns full paths such as "D:\BDMV", so drive.Name,
                        ' which ends in a backslash, is prefixed before comparing.
                        Dim dirs() As String = Directory.GetDirectories(drive.Name)
                        If dirs.Contains(String.Format("{0}BDMV", drive.Name)) Then
                            DiscType = "BD"
                        ElseIf dirs.Contains(String.Format("{0}VIDEO_TS", drive.Name)) Then
                            DiscType = "DVD"
                        Else
                            DiscType = "?"
                        End If
                    End If
                End If
            Next
            ' With two or more CD-ROM drives the result is ambiguous, so it becomes "?" even if
            ' one of them held a recognised disc.
            If cntDrive > 1 Then DiscType = "?"
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try

        Return DiscType
    End Function

End Class
