Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' Test helper: a minimal SMTP server on the loopback address that keeps every message it receives.
''' </summary>
Public Class SmtpSink
    Implements IDisposable

    ''' <summary>
    ''' Port 0 lets the operating system pick a free loopback port; Port reads the chosen one back
    ''' from LocalEndpoint after Start.
    ''' </summary>
    Private ReadOnly m_Listener As New TcpListener(IPAddress.Loopback, 0)
    ''' <summary>
    ''' Filled from the server thread while tests read it; writers and readers lock the list itself.
    ''' </summary>
    Public ReadOnly Messages As New List(Of String)

    Public Sub New()
        m_Listener.Start()
        ' A background thread does not keep the test process alive after the tests end.
        Dim worker As New Thread(AddressOf Serve) With {.IsBackground = True}
        worker.Start()
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(m_Listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Private Sub Serve()
        ' Stopping the listener in Dispose makes AcceptTcpClient throw; the empty Catch turns that
        ' into the thread's normal end.
        Try
            Do
                Using client As TcpClient = m_Listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                    ' Clients are served one at a time, and each reply is flushed at once with
                    ' CRLF line ends, as SMTP expects.
                    Dim reader As New StreamReader(stream), writer As New StreamWriter(stream) With {.AutoFlush = True, .NewLine = vbCrLf}
                    writer.WriteLine("220 sink")
                    Do
                        Dim line As String = reader.ReadLine()
                        If line Is Nothing Then Exit Do
                        ' Only the first word decides the reply, compared in upper case; any other
                        ' command gets a plain 250.
                        Dim verb As String = line.Split(" "c)(0).ToUpperInvariant()
                        If verb = "DATA" Then
                            writer.WriteLine("354 go on")
                            Dim text As New Text.StringBuilder
                            Do
                                line = reader.ReadLine()
                                ' The body ends at a line holding a single dot or at end of
                                ' stream; every line before it, headers included, is stored as one
                                ' message.
                                If line Is Nothing OrElse line = "." Then Exit Do
                                text.AppendLine(line)
                            Loop
                            SyncLock Messages
                                Messages.Add(text.ToString)
                            End SyncLock
                            writer.WriteLine("250 kept")
                        ElseIf verb = "QUIT" Then
                            writer.WriteLine("221 bye")
                            Exit Do
                        Else
                            writer.WriteLine("250 ok")
                        End If
                    Loop
                End Using
            Loop
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Listener.Stop()
    End Sub
End Class
