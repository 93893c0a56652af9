Imports System.IO
Imports System.Net
Imports System.Text
Imports VellaZa.Suite.Network

Public Class NetworkTests

    ''' <summary>
    ''' Reads the whole request body as text, with StreamReader's default UTF-8.
    ''' </summary>
    Private Shared Function Body(context As HttpListenerContext) As String
        Using reader As New StreamReader(context.Request.InputStream)
            Return reader.ReadToEnd()
        End Using
    End Function

    <Fact>
    Public Sub SendRequestPostsTheFormAndReturnsTheAnswer()
        ' The handler echoes method, user agent and body joined by spaces, so one string checks
        ' all three.
        Using server As New LocalServer(Sub(c) LocalServer.Reply(c, Encoding.UTF8.GetBytes(
                                            c.Request.HttpMethod & " " & c.Request.UserAgent & " " & Body(c))))
            Dim answer = HTTP.SendRequest(server.Url, "a=1&b=two")
            ' The expected text shows SendRequest used POST, set its own user agent and sent the
            ' form text unchanged.
            Assert.Equal("POST VellaZa.Suite.Network a=1&b=two", answer.TextResponse)
            Assert.Equal(HttpStatusCode.OK, answer.WebResponse.StatusCode)
        End Using
    End Sub

    <Fact>
    Public Sub DownloadFileWithProgressWritesTheFileAndRaisesItsEvents()
        ' The bound is 10000, so the array holds 10001 bytes. i Mod 251 keeps each value inside
        ' Byte's range while still varying it.
        Dim data(10000) As Byte
        For i = 0 To data.Length - 1
            data(i) = CByte(i Mod 251)
        Next
        ' GetTempFileName creates an empty file, which the download overwrites.
        Dim target = Path.GetTempFileName()
        Dim info As New HTTP.DownloadFileInfo()
        ' finishedError starts as a non-Nothing marker, so if DownloadFinishing is never raised
        ' the later Assert.Null fails.
        Dim started = 0, lastRead As Long = 0, finishedError As String = "not raised"
        AddHandler info.DownloadStarting, Sub(ByRef d As HTTP.DownloadFileInfo, f As String, r As WebResponse) started += 1
        AddHandler info.DownloadPercentage, Sub(ByRef d As HTTP.DownloadFileInfo, f As String, r As WebResponse, n As Long) lastRead = n
        AddHandler info.DownloadFinishing, Sub(ByRef d As HTTP.DownloadFileInfo, f As String, r As WebResponse) finishedError = d.LastError
        Using server As New LocalServer(Sub(c) LocalServer.Reply(c, data, "application/octet-stream"))
            Assert.True(HTTP.DownloadFileWithProgress(New Uri(server.Url & "file.bin"), target, info))
        End Using
        Assert.Equal(data, File.ReadAllBytes(target))
        Assert.Equal(1, started)
        ' The last count reported equals the whole length, 10001, and Progress ends at 100.
        Assert.Equal(CLng(data.Length), lastRead)
        Assert.Equal(100.0F, info.Progress)
        Assert.Null(finishedError)

        ' An answer of unknown length (chunked) is downloaded too.
        Using server As New LocalServer(Sub(c)
                                            ' Chunked sending leaves out Content-Length, so the
                                            ' client learns the size only at the end of the
                                            ' stream. The same info object is reused.
                                            c.Response.SendChunked = True
                                            c.Response.OutputStream.Write(data, 0, data.Length)
                                        End Sub)
            Assert.True(HTTP.DownloadFileWithProgress(New Uri(server.Url & "file.bin"), target, info))
        End Using
        Assert.Equal(data, File.ReadAllBytes(target))
        File.Delete(target)
    End Sub

    <Fact>
    Public Sub DownloadFailsOnMissingFileAndOnEmptyAnswer()
        ' A fresh name that does not exist yet, so the final File.Exists shows that failed
        ' downloads leave no file.
        Dim target = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".bin")
        Using server As New LocalServer(Sub(c)
                                            If c.Request.Url.AbsolutePath = "/empty" Then
                                                LocalServer.Reply(c, New Byte() {})
                                            Else
                                                LocalServer.Reply(c, Encoding.UTF8.GetBytes("gone"), status:=404)
                                            End If
                                        End Sub)
            Dim info As New HTTP.DownloadFileInfo()
            Assert.False(HTTP.DownloadFileWithProgress(New Uri(server.Url & "missing"), target, info))
            ' The 404 error text carries the status code. An empty answer gets its own message
            ' instead of producing an empty file.
            Assert.Contains("404", info.LastError)
            Assert.False(HTTP.DownloadFileWithProgress(New Uri(server.Url & "empty"), target, info))
            Assert.Equal("The server returned an object with a zero-byte length.", info.LastError)
            Assert.False(HTTP.DownloadFile(server.Url & "missing", target))
        End Using
        Assert.False(File.Exists(target))
        ' An empty target path throws ArgumentException rather than returning False.
        Assert.Throws(Of ArgumentException)(Function() HTTP.DownloadFile("http://127.0.0.1/", ""))
    End Sub

    <Fact>
    Public Sub TouchUrlReturnsTheBodyOrNothingWhenRefused()
        Using server As New LocalServer(Sub(c) LocalServer.Reply(c, Encoding.UTF8.GetBytes("alive")))
            Assert.Equal("alive", HTTP.TouchUrl(server.Url))
        End Using
        ' Nothing listens on a fresh free port, so the connection is refused. TouchUrl then
        ' answers an empty string rather than throwing, and so does the ftp URL.
        Assert.Equal("", HTTP.TouchUrl("http://127.0.0.1:" & LocalServer.FreePort() & "/"))
        Assert.Equal("", HTTP.TouchUrl("ftp://127.0.0.1/file"))
    End Sub

    <Fact>
    Public Sub TouchUrlUsingCredentialsAnswersEmptyOnlyForTheRightPassword()
        Using server As New LocalServer(Sub(c)
                                            ' With Basic on the listener, User holds the name and
                                            ' password the client sent.
                                            Dim user = CType(c.User.Identity, HttpListenerBasicIdentity)
                                            If user.Password = "secret" Then
                                                LocalServer.Reply(c, Encoding.UTF8.GetBytes("in"))
                                            Else
                                                c.Response.AddHeader("WWW-Authenticate", "Basic realm=""router""")
                                                ' Answering 401 with a Basic challenge is how a
                                                ' wrong password reaches the client as a refusal.
                                                LocalServer.Reply(c, New Byte() {}, status:=401)
                                            End If
                                        End Sub, AuthenticationSchemes.Basic)
            ' Success answers an empty string, not the body "in". A refusal answers with a
            ' message.
            Assert.Equal("", HTTP.TouchUrlUsingCredentials(server.Url, "admin", "secret"))
            Dim refused = HTTP.TouchUrlUsingCredentials(server.Url, "admin", "wrong")
            Assert.Contains("Make sure your username and password are correct.", refused)
        End Using
        ' An address that cannot form a URL gives this message instead of an exception.
        Assert.StartsWith("The router's IP address does not appear to be valid: ",
                          HTTP.TouchUrlUsingCredentials("not an address", "a", "b"))
    End Sub

End Class
