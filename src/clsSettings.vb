' Keeps two integer settings in shared fields with defaults of 10 and 20, and reads and writes
' them under one key in the current user's registry. Load leaves the values unchanged when the key
' is missing. Save creates the key if needed. Both report failures through the error dialog
' instead of throwing.
Option Strict On
Option Explicit On

Imports Microsoft.Win32

Public Class clsSettings

    Private Const cBlackLevel As Integer = 10
    Private Const cBigStep As Integer = 20
    Private Const cMainKey As String = "Software\Solnovia Ixvaza\AspectGuide"

    Private Shared m_BlackLevel As Integer = cBlackLevel
    Private Shared m_BigStep As Integer = cBigStep

    Public Shared Property BlackLevel() As Integer
        Get
            Return m_BlackLevel
        End Get
        Set(ByVal Value As Integer)
            m_BlackLevel = Value
        End Set
    End Property

    Public Shared Property BigStep() As Integer
        Get
            Return m_BigStep
        End Get
        Set(ByVal Value As Integer)
            m_BigStep = Value
        End Set
    End Property

    Public Shared Sub Load()
        Try
            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(cMainKey)
                If Not key Is Nothing Then
                    ' GetValue falls back to the default when the value is absent, and CInt throws
                    ' for non-numeric data, which the Catch below reports after any earlier field
                    ' has already been set.
                    m_BlackLevel = CInt(key.GetValue("BlackLevel", cBlackLevel))
                    m_BigStep = CInt(key.GetValue("BigStep", cBigStep))
                End If
            End Using
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Public Shared Sub Save()
        Try
            Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(cMainKey)
                ' DWord stores a 32-bit integer that matches Integer, so Load's CInt reads it back
                ' unchanged.
                key.SetValue("BlackLevel", m_BlackLevel, RegistryValueKind.DWord)
                key.SetValue("BigStep", m_BigStep, RegistryValueKind.DWord)
            End Using
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

End Class
