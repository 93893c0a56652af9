Imports VellaZa.Suite.Network

''' <summary>
''' Runs each job of VellaZa.Suite.Network once and prints one line per job with its result.
''' Argument: a base address (e.g. http://host:port/) of a server that answers the paths below.
''' Without one, the example starts its own small HttpListener on 127.0.0.1 and a free port:
''' hello (a line of text), file.png (a 20000-byte file), echo (returns a POST's body), private (asks Basic credentials
''' user / secret) and searchbyimage/upload (answers with a 302 to a result page).
''' </summary>
Module Program

    ''' <summary>
    ''' The credentials that the example's own server expects for /private and that the client
    ''' sends.
    ''' </summary>
    Private Const UserName As String = "user", Password As String = "secret"

    Sub Main(args As String())
        Dim listener As HttpListener = Nothing
        Dim baseUrl As String
        If args.Length > 0 Then
            baseUrl = args(0).TrimEnd("/"c) & "/"
        Else
            ' FreePort releases the port it found before the listener binds to it.
            baseUrl = "http://127.0.0.1:" & FreePort() & "/"
            listener = StartServer(baseUrl)
        End If
        Console.WriteLine("Base address: " & baseUrl & If(listener Is Nothing, "", " (the example's own server)"))
        Dim folder As String = Path.Combine(Path.GetTempPath(), "NetworkExample")
        Directory.CreateDirectory(folder)

        ' SendRequest: a url-encoded POST; the reply body comes back with the raw response.
        Dim reply = HTTP.SendRequest(baseUrl & "echo", "greeting=hello%20world&n=1")
        ' Prints 200 and, from the example server, "you sent greeting=hello%20world&n=1", since
        ' the echo handler returns the raw body without decoding it.
        Console.WriteLine($"SendRequest: {CInt(reply.WebResponse.StatusCode)} ""{reply.TextResponse}""")

        Dim file1 As String = Path.Combine(folder, "download.png")
        ' From the example server this writes the 20000-byte test file.
        Dim ok As Boolean = HTTP.DownloadFile(baseUrl & "file.png", file1)
        Console.WriteLine($"DownloadFile: {ok}, {New FileInfo(file1).Length} bytes in {file1}")

        ' DownloadFileWithProgress: a DownloadFileInfo raises the events while the file comes in.
        Dim info As New HTTP.DownloadFileInfo With {.Url = baseUrl & "file.png"}
        ' The lambdas must match the DownloadFileInfo delegates, including the ByRef first
        ' parameter.
        AddHandler info.DownloadStarting, Sub(ByRef i As HTTP.DownloadFileInfo, name As String, response As WebResponse) Console.WriteLine($"  starting: {response.ContentLength} bytes")
        AddHandler info.DownloadPercentage, Sub(ByRef i As HTTP.DownloadFileInfo, name As String, response As WebResponse, read As Long) Console.WriteLine($"  progress: {read} bytes, {i.Progress:0}%")
        AddHandler info.DownloadFinishing, Sub(ByRef i As HTTP.DownloadFileInfo, name As String, response As WebResponse) Console.WriteLine($"  finishing: error {If(i.LastError, "(none)")}")
        Dim file2 As String = Path.Combine(folder, "progress.png")
        ok = HTTP.DownloadFileWithProgress(New Uri(info.Url), file2, info, New HTTP.DownloadFileFlags(10000, "", "NetworkExample", True))
        Console.WriteLine($"DownloadFileWithProgress: {ok}, {New FileInfo(file2).Length} bytes")

        ' TouchUrl returns the body ("" when the address is dead).
        Console.WriteLine($"TouchUrl: ""{HTTP.TouchUrl(baseUrl & "hello")}""; dead address: ""{HTTP.TouchUrl("http://127.0.0.1:" & FreePort() & "/")}""")

        ' TouchUrlUsingCredentials returns "" on success, else the error text.
        Dim good As String = HTTP.TouchUrlUsingCredentials(baseUrl & "private", UserName, Password)
        ' The wrong password makes the server answer 401, so the call returns error text.
        Dim bad As String = HTTP.TouchUrlUsingCredentials(baseUrl & "private", UserName, "wrong")
        ' Only the first non-empty line of the error text is printed.
        Console.WriteLine($"TouchUrlUsingCredentials: right password ""{good}""; wrong password ""{bad.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)(0)}""")

        ' HTTP.Downloader: a reusable downloader with its own events.
        Dim downloader As New HTTP.Downloader(baseUrl & "file.png", Path.Combine(folder, "downloader.png"))
        ' Captured by the progress lambda, which counts every event.
        Dim progressEvents As Integer
        AddHandler downloader.DownloadStarting, Sub(s, e) Console.WriteLine($"  Downloader.DownloadStarting: {e.Downloader.Url} ({e.WebResponse.ContentLength} bytes)")
        AddHandler downloader.DownloadProgress, Sub(s, e)
                                                    progressEvents += 1
                                                    ' Prints only once the download reaches 100%, giving
                                                    ' one summary line with the total number of events.
                                                    If e.TotalPercentage >= 100 Then Console.WriteLine($"  Downloader.DownloadProgress: {progressEvents} events, last {e.TotalRead} bytes, {e.TotalPercentage:0}%")
                                                End Sub
        AddHandler downloader.DownloadFinished, Sub(s, e) Console.WriteLine($"  Downloader.DownloadFinished: {e.Downloader.LocalFileName}")
        ' Uses the Url and LocalFileName given to the constructor.
        ok = downloader.Download()
        ' Download overwrites Url and LocalFileName; the server answers 404, so the result is
        ' False and WebException holds the failure.
        Dim missing As Boolean = downloader.Download(baseUrl & "missing.png", Path.Combine(folder, "missing.png"))
        ' ?. because WebException is Nothing after a successful Download.
        Console.WriteLine($"Downloader: {ok}; missing file: {missing}, {downloader.WebException?.Message}")

        ' GoogleReverseImageSearch uploads the image and returns where the search redirects to.
        HTTP.ReverseImageSearchUploadUrl = baseUrl & "searchbyimage/upload"
        ' The server's redirect contains ContentLength64, which counts the whole multipart body
        ' (the head, the 20000 image bytes and the tail), not only the image.
        Console.WriteLine($"GoogleReverseImageSearch: {HTTP.GoogleReverseImageSearch(file1)}")

        ' Closing the listener makes the worker's GetContext throw, which ends its loop; the
        ' worker is a background thread in any case.
        If listener IsNot Nothing Then listener.Close()
    End Sub

    Private Function FreePort() As Integer
        ' Port 0 lets the system choose a free port; Stop releases it so the caller can bind to
        ' it.
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return port
    End Function

    Private Function StartServer(prefix As String) As HttpListener
        Dim listener As New HttpListener()
        listener.Prefixes.Add(prefix)
        listener.Start()
        Dim fileData(19999) As Byte
        ' i Mod 251 keeps every byte between 0 and 250, so CByte never overflows.
        For i = 0 To fileData.Length - 1 : fileData(i) = CByte(i Mod 251) : Next
        Dim worker As New Threading.Thread(
            Sub()
                While listener.IsListening
                    Dim context As HttpListenerContext
                    Try
                        ' GetContext blocks until a request arrives, and throws once the listener
                        ' is closed.
                        context = listener.GetContext()
                    Catch ex As Exception
                        Exit While
                    End Try
                    Dim request = context.Request, response = context.Response
                    Select Case request.Url.AbsolutePath
                        Case "/file.png"
                            Reply(response, fileData, "image/png")
                        Case "/hello"
                            Reply(response, Encoding.UTF8.GetBytes("NetworkExample server is alive"))
                        Case "/echo"
                            ' Reads the whole request body as text and sends it back after "you
                            ' sent ".
                            Using reader As New StreamReader(request.InputStream)
                                Reply(response, Encoding.UTF8.GetBytes("you sent " & reader.ReadToEnd()))
                            End Using
                        Case "/private"
                            ' Basic authentication sends "Basic " followed by the Base64 of
                            ' "name:password", so a plain string comparison is enough here.
                            Dim expected As String = "Basic " & Convert.ToBase64String(Encoding.ASCII.GetBytes(UserName & ":" & Password))
                            If request.Headers("Authorization") = expected Then
                                Reply(response, Encoding.UTF8.GetBytes("welcome"))
                            Else
                                ' The challenge header tells a client that holds credentials to
                                ' send the request again with Authorization.
                                response.AddHeader("WWW-Authenticate", "Basic realm=""NetworkExample""")
                                Reply(response, Encoding.UTF8.GetBytes("credentials needed"), status:=401)
                            End If
                        Case "/searchbyimage/upload"
                            Dim length As Long = request.ContentLength64
                            ' Reads the upload to the end before answering, so the client can
                            ' finish sending its body.
                            request.InputStream.CopyTo(Stream.Null)
                            ' Redirect sets the 302 status and the Location header that
                            ' GoogleReverseImageSearch returns.
                            response.Redirect(prefix & "search?tbs=sbi:uploaded-" & length & "-bytes")
                            response.Close()
                        Case Else
                            Reply(response, Encoding.UTF8.GetBytes("not found"), status:=404)
                    End Select
                End While
            End Sub) With {.IsBackground = True}
        worker.Start()
        Return listener
    End Function

    ''' <summary>
    ''' Status, type and length are set before the first write, because the headers go out with the
    ''' body; Close completes the response.
    ''' </summary>
    Private Sub Reply(response As HttpListenerResponse, body As Byte(), Optional contentType As String = "text/plain", Optional status As Integer = 200)
        response.StatusCode = status
        response.ContentType = contentType
        response.ContentLength64 = body.Length
        response.OutputStream.Write(body, 0, body.Length)
        response.Close()
    End Sub

End Module
