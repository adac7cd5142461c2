Imports System.Net
Imports System.Net.Sockets

' A small HTTP server on 127.0.0.1 for the tests; Handle answers each request on its own thread.
Public Class Server
    Implements IDisposable
    Private ReadOnly _listener As New HttpListener
    Public ReadOnly Url As String

    Public Sub New(handle As Action(Of HttpListenerContext))
        ' HttpListener prefixes must end in "/", and Url keeps that slash.
        Url = "http://127.0.0.1:" & FreePort() & "/"
        _listener.Prefixes.Add(Url)
        _listener.Start()
        Dim loopThread As New Threading.Thread(
            Sub()
                ' GetContext throws once Dispose closes the listener, and the empty Catch ends the
                ' loop quietly.
                Try
                    Do
                        Dim context = _listener.GetContext()
                        ' Each request runs on a pool thread, so a handler that blocks, as the
                        ' download one does, does not stop later requests.
                        Threading.ThreadPool.QueueUserWorkItem(Sub() handle(context))
                    Loop
                Catch ex As Exception
                End Try
            End Sub)
        ' A background thread does not keep the test process alive.
        loopThread.IsBackground = True
        loopThread.Start()
    End Sub

    Public Shared Function FreePort() As Integer
        ' Port 0 lets the OS pick a free loopback port; it is read back and released, so nothing
        ' listens on it when returned, as the failing-request test needs.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Close()
    End Sub
End Class
