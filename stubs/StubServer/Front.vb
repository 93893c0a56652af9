' Stand-in for the https side of the stood-in hosts (the update server's https://updates.example/...
' and https://software.example/...): through the proxy the program asks "CONNECT updates.example:443",
' which HttpListener can't answer. The front takes the public port, answers the CONNECT, ends the
' TLS with the stand-in's own certificate, and hands the request(s) inside the tunnel, as it does
' plain proxy requests, unchanged to the HttpListener on an inner port (routing on the Host header).
' The certificate for both names is made once with openssl into ~/.config/tic-stub-tls and
' made trusted for Mono with "cert-sync --user" (no change to the program's certificate checks).

Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports System.Threading

Public Class Front

    Private ReadOnly _listener As TcpListener
    Private ReadOnly _innerPort As Integer
    Private ReadOnly _certificate As X509Certificate2

    Public Sub New(port As Integer, innerPort As Integer)
        ' Bound to loopback: only local clients reach the stand-in.
        _listener = New TcpListener(IPAddress.Loopback, port)
        _innerPort = innerPort
        _certificate = Certificate()
    End Sub

    Public Shared Function FreePort() As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
    End Function

    Public Sub Start()
        _listener.Start()
        Dim worker As New Thread(AddressOf Accept) With {.IsBackground = True}
        worker.Start()
    End Sub

    Public Sub [Stop]()
        _listener.Stop()
    End Sub

    Private Sub Accept()
        Do
            Dim client As TcpClient
            Try
                client = _listener.AcceptTcpClient
            Catch
                Return
            End Try
            Dim worker As New Thread(Sub() Serve(client)) With {.IsBackground = True}
            worker.Start()
        Loop
    End Sub

    Private Sub Serve(client As TcpClient)
        Try
            Using connection As TcpClient = client, inner As New TcpClient("127.0.0.1", _innerPort)
                Dim stream As Stream = client.GetStream
                Dim head As Byte() = ReadHead(stream)
                If Encoding.ASCII.GetString(head).StartsWith("CONNECT ") Then
                    Dim answer As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 200 Connection established" & vbCrLf & vbCrLf)
                    stream.Write(answer, 0, answer.Length)
                    Dim tls As New SslStream(stream)
                    tls.AuthenticateAsServer(_certificate)
                    stream = tls
                    head = {}
                End If
                Dim innerStream As Stream = inner.GetStream
                innerStream.Write(head, 0, head.Length)
                ' Client to HttpListener on a second thread; when the client is done, the inner
                ' connection closes, which ends the copy back.
                Dim up As New Thread(Sub()
                                         Pipe(stream, innerStream)
                                         inner.Close()
                                     End Sub) With {.IsBackground = True}
                up.Start()
                Pipe(innerStream, stream)
            End Using
        Catch ex As Exception
            Console.WriteLine("Front: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The request line and headers, up to the blank line.
    ''' </summary>
    Private Shared Function ReadHead(stream As Stream) As Byte()
        Dim head As New List(Of Byte)
        Do
            Dim b As Integer = stream.ReadByte
            If b < 0 Then Exit Do
            head.Add(CByte(b))
        Loop Until head.Count >= 4 AndAlso head(head.Count - 4) = 13 AndAlso head(head.Count - 3) = 10 AndAlso head(head.Count - 2) = 13 AndAlso head(head.Count - 1) = 10
        Return head.ToArray
    End Function

    Private Shared Sub Pipe(source As Stream, target As Stream)
        Try
            source.CopyTo(target)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The stand-in's certificate (with its key) for its https hosts, made on first use.
    ''' </summary>
    Private Shared Function Certificate() As X509Certificate2
        Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "tic-stub-tls")
        ' Named apart from an earlier certificate for updates.example alone, which Mono may still trust.
        If Not File.Exists(Path.Combine(folder, "hosts.pfx")) Then
            Directory.CreateDirectory(folder)
            Run(folder, "openssl", "req -x509 -newkey rsa:2048 -nodes -days 3650 -subj ""/CN=TIC stand-in hosts"" -addext ""subjectAltName=DNS:updates.example,DNS:software.example"" -keyout hosts.key -out hosts.pem")
            Run(folder, "cert-sync", "--quiet --user hosts.pem")
            ' Mono reads PKCS#12 with the older SHA1/3DES encryption only.
            Run(folder, "openssl", "pkcs12 -export -in hosts.pem -inkey hosts.key -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1 -passout pass: -out hosts.pfx")
        End If
        Return New X509Certificate2(Path.Combine(folder, "hosts.pfx"), "")
    End Function

    Private Shared Sub Run(folder As String, program As String, arguments As String)
        Dim info As New ProcessStartInfo(program, arguments) With {.WorkingDirectory = folder, .UseShellExecute = False}
        Using p As Process = Process.Start(info)
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New InvalidOperationException(program & " " & arguments & " failed (" & p.ExitCode & ")")
        End Using
    End Sub

End Class
