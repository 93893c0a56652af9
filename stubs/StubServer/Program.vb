' Stand-in for the outside hosts of The Image Collector (no internet here): the eight image sites that
' Pack.Baseline's services read (imgur, 4chan, picasa, flickr, funnyjunk, hubblesite, deviantart, 9gag),
' the update and news server (updates.example, software.example), the Pique crash report server
' (pique.*) and the reverse image search upload (www.google.com/searchbyimage).
' The program reaches it as its HTTP proxy (http_proxy=http://127.0.0.1:PORT): requests arrive as
' "GET http://i.imgur.com/x.jpg HTTP/1.1" and are routed on their host; https requests come as
' "CONNECT updates.example:443", which Front answers (Front.vb) before they reach the HttpListener.
'
' Usage: mono StubServer.exe [--port 8080] [--images <folder>] [--updates <folder>] [--data <folder>]
'   --images   pictures (jpg, png, gif; webm for 4chan) from which every site's pages are built.
'              Without it, sample pictures are generated into <data>/samples.
'   --updates  update files (name_1.2.3.4.t7z, documentation_*.t7z, icons_*.t7z, TheImageCollector_*.exe;
'              a "<file>.guid" beside a plugin file holds its PluginGuid; news.txt; notice.txt = text, url).
'   --data     where crash reports (reports/) and uploads (uploads/) are stored. Default ./stub-data.

Module Program

    Sub Main(args As String())
        Dim port As Integer = 8080
        Dim images As String = Nothing, updates As String = Nothing, data As String = "stub-data"
        For i As Integer = 0 To args.Length - 2
            Select Case args(i)
                Case "--port" : port = CInt(args(i + 1))
                Case "--images" : images = args(i + 1)
                Case "--updates" : updates = args(i + 1)
                Case "--data" : data = args(i + 1)
            End Select
        Next
        Dim server As New Server(port, images, updates, data)
        server.Start()
        Console.WriteLine("Stand-in server on 127.0.0.1:" & port & " (images: " & server.Sites.ImagesFolder & ", data: " & server.DataFolder & ")")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module

''' <summary>
''' The HttpListener that answers for all the stood-in hosts.
''' </summary>
Public Class Server

    Public ReadOnly Property Port As Integer
    Public ReadOnly Property DataFolder As String
    Public ReadOnly Property UpdatesFolder As String
    Public ReadOnly Property Sites As Sites
    Private _listener As HttpListener
    Private _front As Front

    Public Sub New(port As Integer, imagesFolder As String, updatesFolder As String, dataFolder As String)
        Me.Port = port
        Me.DataFolder = Path.GetFullPath(dataFolder)
        Me.UpdatesFolder = updatesFolder
        Directory.CreateDirectory(Me.DataFolder)
        If String.IsNullOrEmpty(imagesFolder) Then imagesFolder = Samples.Generate(Path.Combine(Me.DataFolder, "samples"))
        Sites = New Sites(imagesFolder)
    End Sub

    Public Sub Start()
        _listener = New HttpListener
        ' "*" takes any host name, as proxied requests carry the site's own host. Only loopback
        ' clients are answered (Handle). The public port is Front's, which passes requests on.
        Dim innerPort As Integer = Front.FreePort
        _listener.Prefixes.Add("http://*:" & innerPort & "/")
        _listener.Start()
        _listener.BeginGetContext(AddressOf OnContext, Nothing)
        _front = New Front(Port, innerPort)
        _front.Start()
    End Sub

    Public Sub [Stop]()
        _front.Stop()
        _listener.Close()
    End Sub

    Private Sub OnContext(ar As IAsyncResult)
        Dim ctx As HttpListenerContext
        Try
            ctx = _listener.EndGetContext(ar)
            _listener.BeginGetContext(AddressOf OnContext, Nothing)
        Catch
            Return
        End Try
        Dim status As Integer
        Try
            If IPAddress.IsLoopback(ctx.Request.RemoteEndPoint.Address) Then
                status = Route(ctx.Request, ctx.Response)
            Else
                status = Send(ctx.Response, 403, "text/plain", "Forbidden")
            End If
        Catch ex As Exception
            status = 500
            Try
                Send(ctx.Response, 500, "text/plain", ex.Message)
            Catch
            End Try
        End Try
        Console.WriteLine(ctx.Request.HttpMethod & " " & ctx.Request.RawUrl & " " & status)
    End Sub

    Private Function Route(req As HttpListenerRequest, res As HttpListenerResponse) As Integer
        Dim host As String = req.Url.Host.ToLowerInvariant
        Dim urlPath As String = Sites.NormalisePath(req.Url.AbsolutePath)
        If req.HttpMethod = "POST" AndAlso host.Contains("pique") Then Return StoreReport(req, res)
        If req.HttpMethod = "POST" AndAlso host.Contains("google") Then Return StoreUpload(req, res)
        If host.Contains("google") AndAlso urlPath = "/search" Then
            Return Send(res, 200, "text/html", "<html><head><title>Search by image</title></head><body><h1>Search by image</h1><p>Results for " & WebUtility.HtmlEncode(req.Url.Query) & "</p></body></html>")
        End If
        If host = "updates.example" OrElse host = "software.example" Then Return ServeUpdate(urlPath, res)
        Dim body As Byte() = Nothing, type As String = Nothing
        If Sites.TryGet(host & urlPath, body, type) Then Return Send(res, 200, type, body)
        Return Send(res, 404, "text/plain", "Not found: " & req.Url.ToString)
    End Function

    Private Shared Function Send(res As HttpListenerResponse, status As Integer, type As String, text As String) As Integer
        Return Send(res, status, type & "; charset=utf-8", Encoding.UTF8.GetBytes(text))
    End Function

    Private Shared Function Send(res As HttpListenerResponse, status As Integer, type As String, body As Byte()) As Integer
        res.StatusCode = status
        res.ContentType = type
        res.ContentLength64 = body.Length
        res.OutputStream.Write(body, 0, body.Length)
        res.Close()
        Return status
    End Function

    Private Shared Function ReadBody(req As HttpListenerRequest) As Byte()
        Using ms As New MemoryStream
            req.InputStream.CopyTo(ms)
            Return ms.ToArray
        End Using
    End Function

    ''' <summary>
    ''' Pique posts its report as form fields; each is written as "name: value" to reports/.
    ''' </summary>
    Private Function StoreReport(req As HttpListenerRequest, res As HttpListenerResponse) As Integer
        Dim body As String = Encoding.UTF8.GetString(ReadBody(req))
        Dim fields = Web.HttpUtility.ParseQueryString(body)
        Dim text As New StringBuilder
        For Each key As String In fields.AllKeys
            text.AppendLine(key & ": " & fields(key))
        Next
        Dim folder As String = Path.Combine(DataFolder, "reports")
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "report-" & DateTime.Now.ToString("yyyyMMdd-HHmmss-fff") & ".txt"), text.ToString)
        Return Send(res, 200, "text/plain", "OK")
    End Function

    ''' <summary>
    ''' Stores the uploaded picture (the file part of a multipart form, else the whole body) under
    ''' its MD5 in uploads/, and redirects to the result page, whose address carries that MD5.
    ''' </summary>
    Private Function StoreUpload(req As HttpListenerRequest, res As HttpListenerResponse) As Integer
        Dim fileName As String = "upload"
        Dim data As Byte() = FilePart(ReadBody(req), req.ContentType, fileName)
        Dim md5 As String
        Using hasher = Security.Cryptography.MD5.Create
            md5 = BitConverter.ToString(hasher.ComputeHash(data)).Replace("-", "").ToLowerInvariant
        End Using
        Dim folder As String = Path.Combine(DataFolder, "uploads")
        Directory.CreateDirectory(folder)
        File.WriteAllBytes(Path.Combine(folder, md5 & Path.GetExtension(fileName)), data)
        Dim result As String = "http://www.google.com/search?tbs=sbi:" & md5
        res.RedirectLocation = result
        Return Send(res, 302, "text/html", "<html><body><a href=""" & result & """>" & result & "</a></body></html>")
    End Function

    Private Shared Function FilePart(body As Byte(), contentType As String, ByRef fileName As String) As Byte()
        Dim boundary = RegularExpressions.Regex.Match(If(contentType, ""), "boundary=""?([^"";]+)")
        If Not boundary.Success Then Return body
        ' Latin-1 maps each byte to one character, so the file bytes survive the round trip.
        Dim latin1 As Encoding = Encoding.GetEncoding(28591)
        For Each part As String In latin1.GetString(body).Split({"--" & boundary.Groups(1).Value}, StringSplitOptions.None)
            Dim headEnd As Integer = part.IndexOf(vbCrLf & vbCrLf)
            If headEnd < 0 Then Continue For
            Dim name = RegularExpressions.Regex.Match(part.Substring(0, headEnd), "filename=""([^""]*)""")
            If Not name.Success Then Continue For
            fileName = name.Groups(1).Value
            Dim content As String = part.Substring(headEnd + 4)
            If content.EndsWith(vbCrLf) Then content = content.Substring(0, content.Length - 2)
            Return latin1.GetBytes(content)
        Next
        Return body
    End Function

    ''' <summary>
    ''' information.jso (Updates.UpdateInformation as JSON) computed from the update folder, or one
    ''' of its files.
    ''' </summary>
    Private Function ServeUpdate(urlPath As String, res As HttpListenerResponse) As Integer
        If urlPath.EndsWith("/information.jso") Then Return Send(res, 200, "application/json", UpdateInformation())
        Dim name As String = Path.GetFileName(Uri.UnescapeDataString(urlPath))
        If Not String.IsNullOrEmpty(UpdatesFolder) AndAlso name.Length > 0 AndAlso File.Exists(Path.Combine(UpdatesFolder, name)) Then
            Return Send(res, 200, "application/octet-stream", File.ReadAllBytes(Path.Combine(UpdatesFolder, name)))
        End If
        Return Send(res, 404, "text/plain", "Not found: " & urlPath)
    End Function

    Public Function UpdateInformation() As String
        Dim news As String = "News from the stand-in update server."
        Dim notice As String = "", noticeUrl As String = ""
        Dim items As New List(Of String)
        If Not String.IsNullOrEmpty(UpdatesFolder) AndAlso Directory.Exists(UpdatesFolder) Then
            If File.Exists(Path.Combine(UpdatesFolder, "news.txt")) Then news = File.ReadAllText(Path.Combine(UpdatesFolder, "news.txt")).Trim
            If File.Exists(Path.Combine(UpdatesFolder, "notice.txt")) Then
                Dim lines As String() = File.ReadAllLines(Path.Combine(UpdatesFolder, "notice.txt"))
                If lines.Length > 0 Then notice = lines(0)
                If lines.Length > 1 Then noticeUrl = lines(1)
            End If
            Dim files As New List(Of String)(Directory.GetFiles(UpdatesFolder))
            files.Sort()
            For Each f As String In files
                Dim fileName As String = Path.GetFileName(f)
                If fileName = "news.txt" OrElse fileName = "notice.txt" OrElse fileName.EndsWith(".guid") Then Continue For
                Dim item As String = UpdateItem(f)
                ' The program takes Items(0) as the application update.
                If fileName.StartsWith("TheImageCollector", StringComparison.OrdinalIgnoreCase) OrElse fileName.EndsWith(".exe") Then items.Insert(0, item) Else items.Add(item)
            Next
        End If
        Return "{""News"":" & Json(news) & ",""Notice"":" & Json(notice) & ",""NoticeUrl"":" & Json(noticeUrl) & ",""Items"":[" & String.Join(",", items) & "]}"
    End Function

    ''' <summary>
    ''' "Name_1.2.3.4.ext" gives Name and version 1.2.3.4 (1.0.0.0 when the name has none). The
    ''' group follows the name: TheImageCollector*/.exe is the application, documentation*,
    ''' icons*/data* (listed in the Icons group), anything else a plugin.
    ''' </summary>
    Private Shared Function UpdateItem(file As String) As String
        Dim fileName As String = Path.GetFileName(file)
        Dim m = RegularExpressions.Regex.Match(fileName, "^(.+?)[_-](\d+(\.\d+){1,3})\.[^.]+$")
        Dim name As String = If(m.Success, m.Groups(1).Value, Path.GetFileNameWithoutExtension(fileName))
        Dim version As String = If(m.Success, m.Groups(2).Value, "1.0.0.0")
        Dim lower As String = fileName.ToLowerInvariant
        Dim isApp As Boolean = lower.StartsWith("theimagecollector") OrElse lower.EndsWith(".exe")
        Dim group As String = If(isApp, "Application", If(lower.StartsWith("documentation"), "Documentation", If(lower.StartsWith("icons") OrElse lower.StartsWith("data"), "Icons", "Plugins")))
        Dim isPlugin As Boolean = group = "Plugins"
        Dim guid As String = If(IO.File.Exists(file & ".guid"), IO.File.ReadAllText(file & ".guid").Trim, "")
        Dim md5 As String
        Using hasher = Security.Cryptography.MD5.Create, stream = IO.File.OpenRead(file)
            md5 = BitConverter.ToString(hasher.ComputeHash(stream)).Replace("-", "").ToLowerInvariant
        End Using
        Return "{""Name"":" & Json(name) & ",""PluginGuid"":" & Json(guid) & ",""OldVersion"":null,""NewVersion"":" & Json(version) &
               ",""Group"":" & Json(group) & ",""IsApplicationUpdate"":" & isApp.ToString.ToLower & ",""IsPlugin"":" & isPlugin.ToString.ToLower &
               ",""RequiresPrevious"":false,""RequiresMinAppVersion"":null,""RequiresRestart"":true,""File"":" & Json(fileName) &
               ",""RealFilename"":"""",""Filesize"":" & New FileInfo(file).Length & ",""Md5"":" & Json(md5) & "}"
    End Function

    Private Shared Function Json(text As String) As String
        Return """" & Web.HttpUtility.JavaScriptStringEncode(text) & """"
    End Function

End Class
