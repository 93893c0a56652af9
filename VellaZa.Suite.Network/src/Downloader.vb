Imports System.Net
Imports System.IO
Imports System.Text

Partial Public Class HTTP

    ''' <summary>
    ''' A reusable download object. It runs DownloadFileWithProgress and passes the events of its
    ''' DownloadFileInfo on with the downloader as the sender.
    ''' </summary>
    Public Class Downloader

        Public Property Url As String = ""
        Public Property LocalFileName As String = ""

        Private _webException As WebException

        ''' <summary>
        ''' The error of the last Download, or Nothing when it succeeded.
        ''' </summary>
        Public ReadOnly Property WebException As WebException
            Get
                Return _webException
            End Get
        End Property

        Public Event DownloadStarting(sender As Object, e As DownloadStartedEventArgs)
        Public Event DownloadProgress(sender As Object, e As DownloadProgressEventArgs)
        Public Event DownloadFinished(sender As Object, e As DownloadFinishedEventArgs)

        Public Sub New()

        End Sub

        Public Sub New(url As String, localFileName As String)
            Me.Url = url
            Me.LocalFileName = localFileName
        End Sub

        ''' <summary>
        ''' Downloads Url to LocalFileName.
        ''' </summary>
        Public Function Download() As Boolean
            Return Download(Url, LocalFileName)
        End Function

        ''' <summary>
        ''' Downloads url to localFileName, raising the events on the calling thread.
        ''' </summary>
        ''' <returns>Returns True if the file was downloaded successfully.</returns>
        Public Function Download(url As String, localFileName As String) As Boolean
            Me.Url = url
            Me.LocalFileName = localFileName
            _webException = Nothing

            Dim info As New DownloadFileInfo With {.Url = url}
            AddHandler info.DownloadStarting, AddressOf Info_DownloadStarting
            AddHandler info.DownloadPercentage, AddressOf Info_DownloadPercentage
            AddHandler info.DownloadFinishing, AddressOf Info_DownloadFinishing

            Return DownloadFileWithProgress(New Uri(url), localFileName, info)
        End Function

        Private Sub Info_DownloadStarting(ByRef downloadFileInfo As DownloadFileInfo, localFileName As String,
                                          webResponse As WebResponse)
            RaiseEvent DownloadStarting(Me, New DownloadStartedEventArgs(Me, webResponse))
        End Sub

        Private Sub Info_DownloadPercentage(ByRef downloadFileInfo As DownloadFileInfo, localFileName As String,
                                            webResponse As WebResponse, bytesRead As Long)
            RaiseEvent DownloadProgress(Me, New DownloadProgressEventArgs(downloadFileInfo.Progress, bytesRead, webResponse))
        End Sub

        Private Sub Info_DownloadFinishing(ByRef downloadFileInfo As DownloadFileInfo, localFileName As String,
                                           webResponse As WebResponse)
            ' LastError is Nothing on success, else the message of the failure (for an error
            ' status, the WebException's message, such as "... (404) Not Found.").
            If downloadFileInfo.LastError IsNot Nothing Then _webException = New WebException(downloadFileInfo.LastError)
            RaiseEvent DownloadFinished(Me, New DownloadFinishedEventArgs(Me))
        End Sub

        Public Class DownloadStartedEventArgs : Inherits EventArgs
            Public ReadOnly Property Downloader As Downloader
            Public ReadOnly Property WebResponse As WebResponse

            Public Sub New(downloader As Downloader, webResponse As WebResponse)
                Me.Downloader = downloader
                Me.WebResponse = webResponse
            End Sub
        End Class

        Public Class DownloadProgressEventArgs : Inherits EventArgs
            ''' <summary>
            ''' 0 to 100.
            ''' </summary>
            Public ReadOnly Property TotalPercentage As Single
            ''' <summary>
            ''' The bytes read so far.
            ''' </summary>
            Public ReadOnly Property TotalRead As Long
            Public ReadOnly Property WebResponse As WebResponse

            Public Sub New(totalPercentage As Single, totalRead As Long, webResponse As WebResponse)
                Me.TotalPercentage = totalPercentage
                Me.TotalRead = totalRead
                Me.WebResponse = webResponse
            End Sub
        End Class

        Public Class DownloadFinishedEventArgs : Inherits EventArgs
            Public ReadOnly Property Downloader As Downloader

            Public Sub New(downloader As Downloader)
                Me.Downloader = downloader
            End Sub
        End Class

    End Class

    ''' <summary>
    ''' The upload address of the reverse image search. Plain http, so a proxy set in http_proxy
    ''' sees the request as it is.
    ''' </summary>
    Public Shared Property ReverseImageSearchUploadUrl As String = "http://www.google.com/searchbyimage/upload"

    ''' <summary>
    ''' Uploads a local image to the reverse image search.
    ''' </summary>
    ''' <param name="localFileName">The image file to search for.</param>
    ''' <returns>The address of the result page (where the search redirects to), or "" on failure.</returns>
    Public Shared Function GoogleReverseImageSearch(localFileName As String) As String
        Try
            Dim boundary As String = "----VellaZaSuiteNetwork" & DateTime.Now.Ticks.ToString("x")
            Dim head As String = "--" & boundary & vbCrLf &
                "Content-Disposition: form-data; name=""encoded_image""; filename=""" & Path.GetFileName(localFileName) & """" & vbCrLf &
                "Content-Type: application/octet-stream" & vbCrLf & vbCrLf
            Dim tail As String = vbCrLf & "--" & boundary & "--" & vbCrLf

            Dim body As New MemoryStream
            Dim bytes() As Byte = Encoding.UTF8.GetBytes(head)
            body.Write(bytes, 0, bytes.Length)
            bytes = IO.File.ReadAllBytes(localFileName)
            body.Write(bytes, 0, bytes.Length)
            bytes = Encoding.UTF8.GetBytes(tail)
            body.Write(bytes, 0, bytes.Length)

            Dim request As HttpWebRequest = DirectCast(WebRequest.Create(ReverseImageSearchUploadUrl), HttpWebRequest)
            request.Method = "POST"
            request.ContentType = "multipart/form-data; boundary=" & boundary
            ' The answer is a redirect to the result page; its address is what the caller opens.
            request.AllowAutoRedirect = False
            request.ContentLength = body.Length
            Using s As Stream = request.GetRequestStream()
                body.WriteTo(s)
            End Using

            Using response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
                Dim location As String = response.Headers(HttpResponseHeader.Location)
                If location Is Nothing Then Return ""
                Return location
            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Class
