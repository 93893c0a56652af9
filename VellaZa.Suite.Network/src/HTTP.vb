Imports System.Net
Imports System.IO
Imports System.Text

Partial Public Class HTTP

    ''' <summary>
    ''' Type of HTTP request
    ''' </summary>
    Public Enum RequestType
        ''' <summary>
        ''' Send HTTP POST
        ''' </summary>
        [Post]
    End Enum

    ''' <summary>
    ''' Send an HTTP Request using POST
    ''' </summary>
    ''' <param name="methodType">The request type</param>
    ''' <param name="referrer">Referrer</param>
    ''' <param name="userName">If the request requires credentials, the user name to send</param>
    ''' <param name="password">The password to send with the user name</param>
    Public Shared Function SendRequest(server As String,
                                              request As String,
                                              Optional methodType As RequestType = RequestType.Post,
                                              Optional referrer As String = "VellaZa.Suite.Network",
                                              Optional userName As String = "",
                                              Optional password As String = "") As SendRequestResponse

        Dim responseData As String = ""
        Dim methodName As String = ""

        ' Post is the only member, so this only throws for an integer cast to RequestType.
        Select Case methodType
            Case RequestType.Post : methodName = "POST"
            Case Else
                Throw New ArgumentException("Unknown MethodType specified in SendRequest: " & methodType.ToString(),
                                            "methodType")
        End Select

        ' ASCII encoding replaces any non-ASCII character with '?', so the request must
        ' already be URL-encoded.
        Dim byteArray() As Byte = Encoding.ASCII.GetBytes(request)

        'send the request to the server
        Dim hwrequest As HttpWebRequest = WebRequest.Create(server)
        hwrequest.AllowAutoRedirect = True
        hwrequest.Method = methodName
        hwrequest.Referer = referrer
        hwrequest.ContentType = "application/x-www-form-urlencoded"
        ' ContentLength must equal the number of bytes written to the request stream, or the
        ' request fails when the stream is closed.
        hwrequest.ContentLength = byteArray.Length

        ' The user agent is the referrer string, so both headers carry
        ' "VellaZa.Suite.Network" unless a referrer is passed.
        hwrequest.UserAgent = hwrequest.Referer

        ' An empty userName sends no credentials. userName must not be Nothing, or .Length
        ' throws.
        If userName.Length > 0 Then
            hwrequest.Credentials = New NetworkCredential(userName, password)
        End If

        ' GetRequestStream is outside the Try, so connection failures reach the caller as
        ' exceptions, while a failed write returns Nothing.
        Dim s As Stream = hwrequest.GetRequestStream()
        Try
            s.Write(byteArray, 0, hwrequest.ContentLength)
        Catch ex As Exception
            Return Nothing
        Finally
            If Not s Is Nothing Then s.Close()
        End Try

        'get the response from the server
        Dim hwResponse As HttpWebResponse = Nothing
        Try
            hwResponse = DirectCast(hwrequest.GetResponse(), HttpWebResponse)
        Catch ex As Exception
            ' The original exception, such as a WebException for an error status, is kept as
            ' InnerException, but callers only see the base Exception type.
            Throw New Exception(ex.Message, ex)
        End Try

        Dim reader As StreamReader = New StreamReader(hwResponse.GetResponseStream())

        ' An empty body leaves responseData as "".
        If (reader.Peek() > 0) Then responseData = reader.ReadToEnd()
        If responseData Is Nothing Then responseData = Nothing

        ' Closing the reader also closes the response stream, so the returned WebResponse
        ' still gives status and headers, but its body has already been consumed.
        If Not reader Is Nothing Then
            'Close all local connections
            reader.Close()
            reader.Dispose()
        End If

        'Return the raw response and data as an object.
        Return (New SendRequestResponse(hwResponse, responseData))
    End Function

    ''' <summary>
    ''' Pairs the raw HttpWebResponse with the body read from it.
    ''' </summary>
    Public Class SendRequestResponse

        Private _webResponse As HttpWebResponse
        Private _textResponse As String = ""


        Public ReadOnly Property WebResponse As HttpWebResponse
            Get
                Return _webResponse
            End Get
        End Property
        Public ReadOnly Property TextResponse As String
            Get
                Return _textResponse
            End Get
        End Property


        Public Sub New(webResponse As HttpWebResponse, textResponse As String)
            _webResponse = webResponse
            _textResponse = textResponse
        End Sub
    End Class

    ''' <summary>
    ''' Downloads a URL.
    ''' </summary>
    ''' <param name="uri">The URI to download.</param>
    ''' <param name="localFileName">The local file to save the downloaded file to.</param>
    ''' <returns>Returns True if the file was downloaded successfully.</returns>
    Public Shared Function DownloadFile(uri As Uri, localFileName As String) As Boolean
        Return DownloadFileWithProgress(uri, localFileName, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Downloads a file. This function is just a string-wrapper around DownloadFile(URI As Uri)
    ''' </summary>
    ''' <param name="url">A string containing the URL to download.</param>
    ''' <param name="localFileName">The local file to save the downloaded file to.</param>
    ''' <returns>Returns True if the file was downloaded successfully.</returns>
    Public Shared Function DownloadFile(url As String, localFileName As String) As Boolean
        Return DownloadFileWithProgress(New Uri(url), localFileName, Nothing, Nothing)
    End Function

    Public Shared Function DownloadFileWithProgress(uri As Uri,
                                                    localFileName As String,
                                                    downloadFileInfoCallback As DownloadFileInfo,
                                                    Optional flags As DownloadFileFlags = Nothing) As Boolean
        ' Checked before any network activity, so a bad name never opens a connection.
        If localFileName Is Nothing OrElse localFileName.Length = 0 Then
            Throw New ArgumentException("Local filename is not valid.", "localFileName")
        End If

        ' Dim buffer(4096) gives an upper bound of 4096, so the array holds 4097 bytes, which
        ' is the count passed to Read below.
        Dim buffer(4096) As Byte

        Dim response As WebResponse = Nothing
        Dim inStream As Stream

        Dim wr As Net.WebRequest

        If uri.IsFile Then
            wr = WebRequest.Create(uri)
        Else
            wr = WebRequest.Create(uri)
        End If

        'Check if it's a HTTP Request and modify the request accordingly
        Dim hwr As HttpWebRequest = TryCast(wr, HttpWebRequest)

        ' Only HTTP requests get timeout, user agent, referer and pipelining. FTP and file:
        ' requests keep the WebRequest defaults.
        If Not hwr Is Nothing Then

            If Not flags Is Nothing Then
                wr.Timeout = flags.Timeout
                hwr.UserAgent = flags.UserAgent
                hwr.Pipelined = flags.Pipelined
                ' flags.Referer must not be Nothing. An empty Referer sends no referer header.
                If flags.Referer.Length > 0 Then
                    hwr.Referer = flags.Referer
                End If
            Else
                'Resorts to the defaults if no flags were passed
                hwr.Referer = "http://" & uri.Host & "/"

                ' 10000 ms is 10 seconds, the same as the DownloadFileFlags default. The
                ' default referer above always uses the http scheme, even for https addresses.
                wr.Timeout = 10000
                hwr.Pipelined = True
            End If


        End If

        Dim bytesRead As Integer, totalBytesRead As Integer


        'Try to get a response from the server
        Try
            ' If GetResponse throws, response is still Nothing, so DownloadFinishing receives
            ' Nothing as its webResponse.
            response = wr.GetResponse()
            inStream = response.GetResponseStream()
        Catch ex As Exception
            If Not downloadFileInfoCallback Is Nothing Then
                downloadFileInfoCallback.LastError = ex.Message
                downloadFileInfoCallback.EventDownloadFinishing(localFileName, response, downloadFileInfoCallback)
            End If
            Return False
        End Try


        'Validate that something was returned
        If response.ContentLength <> 0 Then
            If Not downloadFileInfoCallback Is Nothing Then
                downloadFileInfoCallback.EventDownloadStarting(localFileName, response, downloadFileInfoCallback)
            End If
        Else
            inStream.Close()

            If Not downloadFileInfoCallback Is Nothing Then
                downloadFileInfoCallback.LastError = "The server returned an object with a zero-byte length."
                downloadFileInfoCallback.EventDownloadFinishing(localFileName, response, downloadFileInfoCallback)
            End If
            Return False
        End If

        totalBytesRead = 0

        'Delete the local file if it exists.
        Try
            ' A failed delete is ignored. A file that is still locked then fails at
            ' File.Create below.
            If IO.File.Exists(localFileName) Then IO.File.Delete(localFileName)
        Catch ex As Exception

        End Try

        'Create the local file
        Dim outStream As Stream
        Try
            outStream = IO.File.Create(localFileName)
        Catch ex As Exception
            inStream.Close()
            response.Close()
            If Not downloadFileInfoCallback Is Nothing Then
                downloadFileInfoCallback.LastError =
                    "Cannot create LocalFilename as it is being used by another process."
                downloadFileInfoCallback.EventDownloadFinishing(localFileName, response, downloadFileInfoCallback)
            End If
            Return False
        End Try

        'Download the file
        Try
            While True
                bytesRead = inStream.Read(buffer, 0, 4097)
                If bytesRead <= 0 Then Exit While

                ' Write the bytes to the local file
                outStream.Write(buffer, 0, bytesRead)

                ' Update the total amount of bytes read
                totalBytesRead += bytesRead

                If Not downloadFileInfoCallback Is Nothing Then
                    'Update the progress and trigger the event
                    If response.ContentLength > 0 Then
                        downloadFileInfoCallback.Progress = CSng((totalBytesRead / response.ContentLength) * 100)
                    End If
                    ' This fires once per block, and bytesRead is the running total, not the
                    ' block size.
                    downloadFileInfoCallback.EventDownloadPercentage(localFileName, response, totalBytesRead,
                                                                     downloadFileInfoCallback)
                End If

            End While


        Catch ex As Exception
            'Close the file, and make it flush to disk
            inStream.Close()
            outStream.Close()

            ' Read or write failures remove the partly written file, record the error and
            ' raise DownloadFinishing before returning False.
            Try
                IO.File.Delete(localFileName)
            Catch deleteEx As Exception

            End Try
            If Not downloadFileInfoCallback Is Nothing Then
                downloadFileInfoCallback.LastError = ex.Message
                downloadFileInfoCallback.EventDownloadFinishing(localFileName, response, downloadFileInfoCallback)
            End If
            Return False
        End Try

        'Close the file, and make it flush to disk
        Try
            ' Close errors are ignored, and True is still returned.
            inStream.Close()
            outStream.Close()
        Catch ex As Exception

        End Try

        'If we made it all the way to here then we have downloaded successfully, so veriy nothing went wrong.
        If Not downloadFileInfoCallback Is Nothing Then
            ' Nothing marks success for DownloadFinishing handlers. Every failure path that
            ' raises the event sets a message instead.
            downloadFileInfoCallback.LastError = Nothing
            downloadFileInfoCallback.EventDownloadFinishing(localFileName, response, downloadFileInfoCallback)
        End If
        Return True
    End Function

    ''' <summary>
    ''' One instance follows one download. It carries progress and the last error, and raises
    ''' the events.
    ''' </summary>
    Public Class DownloadFileInfo
        Private _Progress As Single
        Private _Url As String = ""
        Private _Tag As Object
        Public LastError As String = ""

        ''' <summary>
        ''' This event fires when the download process begins
        ''' </summary>
        ''' <param name="localFileName">The local path the file will be downloaded to</param>
        ''' <param name="webResponse">An object containing whatever was available at the time of firing, or Nothing if nothing was available yet</param>
        ''' <param name="downloadFileInfo">A reference to this object</param>
        ''' <remarks>This function is fired only when the system has validated the download has begun, before that point, a timeout
        ''' sending the HTTP request could have occured</remarks>
        Public Event DownloadStarting(ByRef downloadFileInfo As DownloadFileInfo, localFileName As String,
                                      webResponse As WebResponse)

        ''' <summary>
        ''' This event is fired each time a block of bytes has been written to the local file
        ''' </summary>
        ''' <param name="localFileName">The local path the file will be downloaded to</param>
        ''' <param name="webResponse">An object containing whatever was available at the time of firing, or Nothing if nothing was available yet</param>
        ''' <param name="bytesRead">The number of bytes read so far</param>
        ''' <param name="downloadFileInfo">A reference to this object</param>
        Public Event DownloadPercentage(ByRef downloadFileInfo As DownloadFileInfo, localFileName As String,
                                        webResponse As WebResponse, bytesRead As Long)

        ''' <summary>
        ''' This event is fired when this function is guaranteed to be finished. This is useful when calling this function asynchronosely
        ''' and checking the state occasionally as an abort of some sort may have occured and we want to know when the function really finishes.
        ''' </summary>
        ''' <param name="localFileName">The local path the file will be downloaded to</param>
        ''' <param name="webResponse">An object containing whatever was available at the time of firing, or Nothing if nothing was available yet</param>
        ''' <param name="downloadFileInfo">A reference to this object</param>
        Public Event DownloadFinishing(ByRef downloadFileInfo As DownloadFileInfo, localFileName As String,
                                       webResponse As WebResponse)

        ''' <summary>
        ''' Raises the DownloadStarting event.
        ''' </summary>
        ''' <param name="localFileName">The local path the file will be downloaded to</param>
        ''' <param name="webResponse">An object containing whatever was available at the time of firing, or Nothing if nothing was available yet</param>
        ''' <param name="downloadFileInfo">A reference to this object</param>
        Public Sub EventDownloadStarting(localFileName As String, webResponse As WebResponse,
                                         downloadFileInfo As DownloadFileInfo)
            ' RaiseEvent runs handlers synchronously on the downloading thread, so slow
            ' handlers slow the download.
            RaiseEvent DownloadStarting(Me, localFileName, webResponse)
        End Sub

        ''' <summary>
        ''' Raises the DownloadPercentage event.
        ''' </summary>
        ''' <param name="localFileName">The local path the file will be downloaded to</param>
        ''' <param name="webResponse">An object containing whatever was available at the time of firing, or Nothing if nothing was available yet</param>
        ''' <param name="bytesRead">The number of bytes read so far</param>
        ''' <param name="downloadFileInfo">A reference to this object</param>
        Public Sub EventDownloadPercentage(localFileName As String, webResponse As WebResponse, bytesRead As Long,
                                           downloadFileInfo As DownloadFileInfo)
            RaiseEvent DownloadPercentage(Me, localFileName, webResponse, bytesRead)
        End Sub

        ''' <summary>
        ''' Raises the DownloadFinishing event.
        ''' </summary>
        ''' <param name="localFileName">The local path the file will be downloaded to</param>
        ''' <param name="webResponse">An object containing whatever was available at the time of firing, or Nothing if nothing was available yet</param>
        ''' <param name="downloadFileInfo">A reference to this object</param>
        Public Sub EventDownloadFinishing(localFileName As String, webResponse As WebResponse,
                                          downloadFileInfo As DownloadFileInfo)
            RaiseEvent DownloadFinishing(Me, localFileName, webResponse)
        End Sub


        Public Property Progress As Single
            Get
                Return _Progress
            End Get
            Set(value As Single)
                _Progress = value
            End Set
        End Property

        Public Property Url As String
            Get
                Return _Url
            End Get
            Set(value As String)
                _Url = value
            End Set
        End Property


        Public Property Tag As Object
            Get
                Return _Tag
            End Get
            Set(value As Object)
                _Tag = value
            End Set
        End Property

    End Class

    Public Class DownloadFileFlags
        'Flags for things like timeout and user-agent

        Public Timeout As Integer = 10000
        Public Referer As String = ""
        Public UserAgent As String = ""
        Public Pipelined As Boolean = True


        Public Sub New()

        End Sub

        Public Sub New(timeOut As Integer, referer As String, userAgent As String, pipelined As Boolean)
            Me.Timeout = timeOut
            Me.Referer = referer
            Me.UserAgent = userAgent
            Me.Pipelined = pipelined
        End Sub
    End Class

    ''' <summary>
    ''' Checks if a URL is alive by pulling it and returning the stream it gets back
    ''' </summary>
    ''' <param name="url">The HTTP URL to query</param>
    Public Shared Function TouchUrl(url As String) As String
        Dim request As HttpWebRequest = Nothing

        Dim response As String = ""

        ' A URL that is not HTTP fails the DirectCast and returns "", the same as a failed or
        ' empty response, so "" cannot tell them apart.
        Try
            request = DirectCast(WebRequest.Create(url), HttpWebRequest)
        Catch ex As Exception
            Return ""
        End Try


        Try

            Dim webResponse As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)

            Dim reader As StreamReader = New StreamReader(webResponse.GetResponseStream())

            ' The reader is only closed when every step succeeds.
            If (reader.Peek() > 0) Then response = reader.ReadToEnd()
            If response Is Nothing Then response = ""

            If Not reader Is Nothing Then
                'Close all local connections
                reader.Close()
                reader.Dispose()
            End If

        Catch ex As Exception
            'Return any errors as not a valid response
        End Try

        Return (response)

    End Function

    ''' <summary>
    ''' Unlike TouchUrl, this returns "" on success and error text on failure.
    ''' </summary>
    Shared Function TouchUrlUsingCredentials(url As String, userName As String, password As String) As String
        Dim request As HttpWebRequest = Nothing

        Try
            request = DirectCast(WebRequest.Create(url), HttpWebRequest)
        Catch ex As Exception
            Return ("The router's IP address does not appear to be valid: " & vbCrLf & ex.Message)
        End Try

        ' The credentials are sent only in answer to an authentication challenge from the
        ' server.
        request.Credentials = New NetworkCredential(userName, password)

        Try
            ' An error status such as 401 makes GetResponse throw, so a wrong password ends up
            ' in the Catch below.
            Dim webResponse As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
            ' Closed without reading the body, because only success matters here and closing
            ' frees the connection.
            webResponse.Close()
            Return ""
        Catch ex As Exception
            Return (ex.Message & vbCrLf & vbCrLf & "Make sure your username and password are correct.")
        End Try

    End Function

End Class
