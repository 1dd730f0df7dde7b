' Stand-in for the online version list server that clsUpdate reads (http://updates.example/Versions.txt),
' which can't be had here. It listens on this machine's loopback address at a free port and answers
' every request, whatever its path, with the "name version" lines that it was given. Point the
' default proxy at Address (WebRequest.DefaultWebProxy = New WebProxy(server.Address)) and the
' request for the list reaches it.
Imports System.Net
Imports System.Net.Sockets
Imports System.IO
Imports System.Text
Imports System.Threading

Public Class VersionListServer
    Implements IDisposable

    Private ReadOnly m_Listener As New TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly m_Body() As Byte

    Public Sub New(Lines As String)
        m_Body = Encoding.UTF8.GetBytes(Lines)
        m_Listener.Start()
        Dim t As New Thread(AddressOf Serve) With {.IsBackground = True}
        t.Start()
    End Sub

    Public ReadOnly Property Address As String
        Get
            Return String.Format("http://{0}/", m_Listener.LocalEndpoint)
        End Get
    End Property

    Private Sub Serve()
        Try
            Do
                Using client As TcpClient = m_Listener.AcceptTcpClient()
                    Dim stream As NetworkStream = client.GetStream()
                    Dim reader As New StreamReader(stream, Encoding.ASCII)
                    ' The request's head ends with an empty line; a GET has no body.
                    Do While Not String.IsNullOrEmpty(reader.ReadLine())
                    Loop
                    Dim head() As Byte = Encoding.ASCII.GetBytes(String.Format("HTTP/1.1 200 OK{0}Content-Type: text/plain{0}Content-Length: {1}{0}{0}", vbCrLf, m_Body.Length))
                    stream.Write(head, 0, head.Length)
                    stream.Write(m_Body, 0, m_Body.Length)
                End Using
            Loop
        Catch ex As SocketException
            ' Dispose stopped the listener.
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Listener.Stop()
    End Sub

End Class
