Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' A small HttpListener on 127.0.0.1 and a free port, answering each request with the
''' handler the test gives. Stops when disposed.
''' </summary>
Public NotInheritable Class LocalServer
    Implements IDisposable

    Private ReadOnly _listener As New HttpListener()
    Private ReadOnly _handler As Action(Of HttpListenerContext)
    Public ReadOnly Property Url As String

    Public Sub New(handler As Action(Of HttpListenerContext),
                   Optional scheme As AuthenticationSchemes = AuthenticationSchemes.Anonymous)
        _handler = handler
        ' FreePort stops its probe before returning, so this prefix names a port the system has
        ' just handed out. HttpListener requires the trailing slash on every prefix.
        Url = "http://127.0.0.1:" & FreePort() & "/"
        _listener.Prefixes.Add(Url)
        ' Set before Start. With Basic, HttpListener answers requests that carry no credentials
        ' itself, and the handler reads the name and password that were sent from context.User.
        _listener.AuthenticationSchemes = scheme
        _listener.Start()
        ' A background thread, so the test process can still exit if a server is never disposed.
        Dim worker As New Thread(AddressOf Serve) With {.IsBackground = True}
        worker.Start()
    End Sub

    ''' <summary>
    ''' Binding port 0 makes the system pick a free loopback port. The probe is stopped before
    ''' returning, so the same call also gives a port that nothing listens on, as the refused
    ''' TouchUrl case needs.
    ''' </summary>
    Public Shared Function FreePort() As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return port
    End Function

    Private Sub Serve()
        While _listener.IsListening
            Dim context As HttpListenerContext
            Try
                ' GetContext blocks until a request arrives. Dispose closes the listener, which
                ' makes the pending call throw, and the catch then ends the loop.
                context = _listener.GetContext()
            Catch ex As Exception
                Exit While
            End Try
            Try
                _handler(context)
            Finally
                Try
                    ' Closing in Finally sends whatever the handler wrote, even if the handler
                    ' threw. A failed close is swallowed so the loop keeps serving.
                    context.Response.Close()
                Catch ex As Exception
                End Try
            End Try
        End While
    End Sub

    ''' <summary>
    ''' Status and type must be set before the first write, because headers go out with the body. An
    ''' empty array gives a zero-length answer, which the empty-download test relies on.
    ''' </summary>
    Public Shared Sub Reply(context As HttpListenerContext, body As Byte(),
                            Optional contentType As String = "text/plain", Optional status As Integer = 200)
        context.Response.StatusCode = status
        context.Response.ContentType = contentType
        context.Response.ContentLength64 = body.Length
        context.Response.OutputStream.Write(body, 0, body.Length)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Close()
    End Sub

End Class
