Imports System.IO
Imports System.Net
Imports System.Text
Imports VellaZa.Suite.Network
Imports VellaZa.Pique

''' <summary>
''' HTTP.Downloader and HTTP.GoogleReverseImageSearch (VellaZa.Suite.Network), PiqueExceptionHandler (VellaZa.Pique), each
''' against a LocalServer on 127.0.0.1.
''' </summary>
Public Class DownloaderAndPiqueTests

    ''' <summary>
    ''' What the local server was sent, kept before it answers.
    ''' </summary>
    Private Class Received
        ''' <summary>
        ''' Keep fills these three from the request. The tests read them only after the server is
        ''' disposed. Body starts empty, so Field can split it even when no request ever arrived.
        ''' </summary>
        Public Method As String
        Public ContentType As String
        Public Body As String = ""

        ''' <summary>
        ''' Each test's handler calls Keep before it replies, so the request has been fully recorded
        ''' by the time the client sees the redirect or the OK.
        ''' </summary>
        Public Sub Keep(context As HttpListenerContext)
            Using reader As New StreamReader(context.Request.InputStream, Encoding.UTF8)
                Body = reader.ReadToEnd()
            End Using
            ContentType = context.Request.ContentType
            Method = context.Request.HttpMethod
        End Sub

        ''' <summary>
        ''' Reads a form-encoded body by splitting it on "&amp;" and then splitting each pair at its
        ''' first "=" only, so a value that contains "=" stays whole. "+" becomes a space before
        ''' percent-decoding, so "Bad+state+%26+more" gives "Bad state &amp; more". The first pair
        ''' with the name wins, and the result is Nothing when no pair has that name.
        ''' </summary>
        Public Function Field(name As String) As String
            For Each pair In Body.Split("&"c)
                Dim kv = pair.Split({"="c}, 2)
                If kv(0) = name Then Return Uri.UnescapeDataString(kv(1).Replace("+", " "))
            Next
            Return Nothing
        End Function
    End Class

    <Fact>
    Public Sub Downloader_DownloadsFileAndRaisesEvents()
        ' 10000 bytes (indices 0 to 9999) cycling through 0 to 250, so a short, padded or shifted
        ' copy fails the byte comparison.
        Dim data(9999) As Byte
        For i = 0 To data.Length - 1 : data(i) = CByte(i Mod 251) : Next
        Dim file As String = Path.GetTempFileName()
        Dim started As New List(Of HTTP.Downloader.DownloadStartedEventArgs)
        Dim progress As New List(Of HTTP.Downloader.DownloadProgressEventArgs)
        Dim finished As New List(Of HTTP.Downloader.DownloadFinishedEventArgs)
        Try
            ' Every request gets the same 10000-byte body, sent as image/png.
            Using server As New LocalServer(Sub(c) LocalServer.Reply(c, data, "image/png"))
                ' The update check's shape: URL and file given to the constructor.
                Dim downloader As New HTTP.Downloader(server.Url & "image.png", file)
                AddHandler downloader.DownloadStarting, Sub(s, e) started.Add(e)
                AddHandler downloader.DownloadProgress, Sub(s, e) progress.Add(e)
                AddHandler downloader.DownloadFinished, Sub(s, e) finished.Add(e)

                ' The handlers are added before Download, so every event it raises is recorded. On
                ' success it returns True and leaves WebException as Nothing.
                Assert.True(downloader.Download())
                Assert.Null(downloader.WebException)
            End Using
            ' The file is read back after the server is gone, so the whole payload must already be
            ' on disk.
            Assert.Equal(data, IO.File.ReadAllBytes(file))
            Assert.Single(started)
            Assert.Equal(file, started(0).Downloader.LocalFileName)
            ' The starting event carries the server's response, whose length is the 10000 bytes
            ' sent.
            Assert.Equal(10000L, started(0).WebResponse.ContentLength)
            Assert.NotEmpty(progress)
            ' Progress may fire many times, so only the last event is checked: 10000 read of 10000
            ' gives 100 percent.
            Assert.Equal(10000L, progress.Last().TotalRead)
            Assert.Equal(100.0F, progress.Last().TotalPercentage)
            Assert.Single(finished)
        Finally
            ' GetTempFileName created the file, so it is removed whether the asserts passed or
            ' not.
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub Downloader_NotFound_FailsWith404WebException()
        ' A name that does not exist yet, so the final File.Exists shows that the failed download
        ' created nothing.
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".png")
        Dim startedCount As Integer
        Using server As New LocalServer(Sub(c) LocalServer.Reply(c, Encoding.ASCII.GetBytes("missing"), status:=404))
            ' The bot's shape: one downloader, URL and file given to Download.
            Dim downloader As New HTTP.Downloader()
            AddHandler downloader.DownloadStarting, Sub(s, e) startedCount += 1

            ' Here the URL and the target file go to Download rather than to the constructor. A
            ' 404 makes it return False instead of throwing.
            Assert.False(downloader.Download(server.Url & "gone.jpg", file))
            Assert.NotNull(downloader.WebException)
            ' The failure is kept on the downloader, and its message carries the 404 status.
            Assert.Contains("404", downloader.WebException.Message)
        End Using
        ' The counter is checked outside the server block: a rejected request never raises
        ' DownloadStarting.
        Assert.Equal(0, startedCount)
        Assert.False(IO.File.Exists(file))
    End Sub

    <Fact>
    Public Sub GoogleReverseImageSearch_UploadsImageAndReturnsRedirectAddress()
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllText(file, "PNG-IMAGE-BYTES")
        ' ReverseImageSearchUploadUrl is shared by all callers, so it is saved here and put back
        ' in Finally for later tests.
        Dim defaultUrl As String = HTTP.ReverseImageSearchUploadUrl
        Dim got As New Received
        Try
            ' The handler records the upload and answers with a redirect. The test expects the
            ' redirect's target back, not the page behind it.
            Using server As New LocalServer(Sub(c)
                                                got.Keep(c)
                                                c.Response.Redirect("http://www.google.com/search?tbs=sbi:result1")
                                            End Sub)
                HTTP.ReverseImageSearchUploadUrl = server.Url & "searchbyimage/upload"

                ' The return value is the Location of the redirect.
                Assert.Equal("http://www.google.com/search?tbs=sbi:result1", HTTP.GoogleReverseImageSearch(file))
            End Using
            Assert.Equal("POST", got.Method)
            ' The upload is multipart: a boundary in the content type, a part named encoded_image
            ' carrying the file's name, and the file's bytes in the body.
            Assert.StartsWith("multipart/form-data; boundary=", got.ContentType)
            Assert.Contains("name=""encoded_image""; filename=""" & Path.GetFileName(file) & """", got.Body)
            Assert.Contains("PNG-IMAGE-BYTES", got.Body)
        Finally
            HTTP.ReverseImageSearchUploadUrl = defaultUrl
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub GoogleReverseImageSearch_ServerError_ReturnsEmpty()
        Dim file As String = Path.GetTempFileName()
        Dim defaultUrl As String = HTTP.ReverseImageSearchUploadUrl
        Try
            ' A 500 reply with no redirect.
            Using server As New LocalServer(Sub(c) LocalServer.Reply(c, Encoding.ASCII.GetBytes("error"), status:=500))
                HTTP.ReverseImageSearchUploadUrl = server.Url
                ' A failed upload yields an empty string rather than an exception.
                Assert.Equal("", HTTP.GoogleReverseImageSearch(file))
            End Using
        Finally
            HTTP.ReverseImageSearchUploadUrl = defaultUrl
            IO.File.Delete(file)
        End Try
    End Sub

    ''' <summary>
    ''' The handler's identity values come back as the application, version and company form fields
    ''' that Pique_Submit_PostsReport checks.
    ''' </summary>
    Private Shared Function NewHandler(url As String) As PiqueExceptionHandler
        Return New PiqueExceptionHandler With {.SubmissionUrl = url, .CompanyName = "vendor.example",
                                               .ApplicationName = "The Image Collector", .ApplicationVersion = "1.2.3.4"}
    End Function

    <Fact>
    Public Sub Pique_Submit_PostsReport()
        Dim got As New Received
        Dim thrown As Exception = Nothing
        ' The exception is thrown and caught so that it carries a stack trace naming this test
        ' method, which the details field must contain.
        Try
            Throw New InvalidOperationException("Bad state & more")
        Catch ex As Exception
            thrown = ex
        End Try
        Using server As New LocalServer(Sub(c)
                                            got.Keep(c)
                                            LocalServer.Reply(c, Encoding.ASCII.GetBytes("OK"))
                                        End Sub)
            ' A 200 reply makes Submit return True.
            Assert.True(NewHandler(server.Url & "submit.php").Submit(thrown))
        End Using
        Assert.Equal("POST", got.Method)
        Assert.Equal("The Image Collector", got.Field("application"))
        Assert.Equal("1.2.3.4", got.Field("version"))
        Assert.Equal("vendor.example", got.Field("company"))
        Assert.Equal("System.InvalidOperationException", got.Field("exception"))
        ' Field splits the body on "&", so this value matches only if Submit encoded the "&" in
        ' the message.
        Assert.Equal("Bad state & more", got.Field("message"))
        Assert.Contains(NameOf(Pique_Submit_PostsReport), got.Field("details"))
    End Sub

    <Fact>
    Public Sub Pique_Submit_ServerError_ReturnsFalse()
        Using server As New LocalServer(Sub(c) LocalServer.Reply(c, Encoding.ASCII.GetBytes("error"), status:=500))
            ' A 500 reply makes Submit return False.
            Assert.False(NewHandler(server.Url).Submit(New Exception("x")))
        End Using
    End Sub

    ''' <summary>
    ''' The event path: the dialog shows the error, the user's choice decides whether a report is
    ''' posted, and the handler returns (the program goes on).
    ''' </summary>
    <Theory>
    <InlineData("Send report", True)>
    <InlineData("Don't send", False)>
    Public Sub Pique_OnThreadException_ShowsDialogAndPostsOnlyWhenAgreed(buttonText As String, posted As Boolean)
        ' Method stays Nothing unless a request arrives, so the last assertion tells posted and
        ' not-posted apart.
        Dim got As New Received
        Dim dialogText As String = ""
        Using server As New LocalServer(Sub(c)
                                            got.Keep(c)
                                            LocalServer.Reply(c, Encoding.ASCII.GetBytes("OK"))
                                        End Sub)
            ' OnThreadException does not return until the dialog is answered. This Windows Forms
            ' timer ticks on the same thread every 200 ms while the dialog's message loop runs. It
            ' finds the form titled "…Error Report", reads its texts and clicks the chosen button
            ' as a user would.
            Using timer As New Timer With {.Interval = 200}
                AddHandler timer.Tick, Sub()
                                           For Each form As Form In Application.OpenForms
                                               If Not form.Text.EndsWith("Error Report") Then Continue For
                                               ' Stopped before clicking, so a later tick cannot
                                               ' act on the dialog again.
                                               timer.Stop()
                                               ' Every nested control's text is joined, so the
                                               ' asserts find the message and the exception type
                                               ' wherever the dialog shows them.
                                               dialogText = String.Join("|", AllTexts(form))
                                               FindButton(form, buttonText).PerformClick()
                                               Exit For
                                           Next
                                       End Sub
                timer.Start()
                ' The sender is Nothing, and the exception is wrapped as the
                ' Application.ThreadException event passes it.
                NewHandler(server.Url).OnThreadException(Nothing, New Threading.ThreadExceptionEventArgs(New ApplicationException("Crash here")))
            End Using
        End Using
        Assert.Contains("Crash here", dialogText)
        Assert.Contains("System.ApplicationException", dialogText)
        ' A POST reaches the server only when "Send report" was clicked.
        Assert.Equal(posted, got.Method = "POST")
    End Sub

    ''' <summary>
    ''' Walks depth first, yielding each child's text before the texts of its own descendants.
    ''' </summary>
    Private Shared Iterator Function AllTexts(parent As Control) As IEnumerable(Of String)
        For Each child As Control In parent.Controls
            Yield child.Text
            For Each inner In AllTexts(child) : Yield inner : Next
        Next
    End Function

    ''' <summary>
    ''' A depth-first search in control order: the first button with the caption wins, and Nothing
    ''' comes back when none matches.
    ''' </summary>
    Private Shared Function FindButton(parent As Control, caption As String) As Button
        For Each child As Control In parent.Controls
            If TypeOf child Is Button AndAlso child.Text = caption Then Return child
            Dim found = FindButton(child, caption)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

End Class
