' Stand-in for the pages and pictures of the eight image sites that Pack.Baseline's services read:
' each page is built from the given pictures in the shape that service's parser reads (the XPath or
' RSS in Pack.Baseline.Services), with a few items each parser's ignore list drops, and every
' thumbnail and full picture address on the pages is served (scaled and re-encoded to fit its name).

Imports System.Collections.Concurrent
Imports System.Drawing.Imaging
Imports System.Text.RegularExpressions

''' <summary>
''' Serves every image site from one local picture folder. The constructor sorts the folder's files
''' and records which indexes are still pictures and which are webm, failing when there are no
''' stills. It then builds every site's pages up front, storing each under the lower-case host plus
''' normalised path and registering each picture address with a file index and a largest side.
''' TryGet answers a page as UTF-8 text, RSS when the page starts with an XML declaration; a picture
''' is rendered on its first request and its bytes are cached, so later requests get the same bytes.
''' Render passes a full-size file through unchanged when its extension matches the one asked for,
''' or when it is a webm. Otherwise it scales the longer side down to MaxSide, drawing webm files as
''' a generated placeholder, and re-encodes to the format the requested extension names.
''' </summary>
Public Class Sites

    Private Structure Picture
        Public Index As Integer
        Public MaxSide As Integer   ' 0 = full size
    End Structure

    Public ReadOnly Property ImagesFolder As String
    Private ReadOnly _files As New List(Of String)
    Private ReadOnly _stills As New List(Of Integer)
    Private ReadOnly _all As New List(Of Integer)
    Private ReadOnly _pages As New Dictionary(Of String, String)
    Private ReadOnly _pictures As New Dictionary(Of String, Picture)
    Private ReadOnly _cache As New ConcurrentDictionary(Of String, Byte())

    Private Shared ReadOnly Boards As String() = {"a", "w", "ic", "co", "cgl", "ck", "int", "m", "mu", "jp", "p", "sp", "g", "tv", "v", "wg", "k"}
    Private Shared ReadOnly Categories As String() = {"anthro", "digitalart", "photography", "traditional", "artisan", "gameart", "designs", "cartoons", "customization", "fractals", "film", "manga", "resources", "fanart", "scraps", "contests", "darelated"}

    Public Sub New(imagesFolder As String)
        Me.ImagesFolder = Path.GetFullPath(imagesFolder)
        Dim files As New List(Of String)(Directory.GetFiles(Me.ImagesFolder))
        files.Sort()
        For Each f As String In files
            Select Case Path.GetExtension(f).ToLowerInvariant
                Case ".jpg", ".jpeg", ".png", ".gif"
                    _stills.Add(_files.Count) : _all.Add(_files.Count) : _files.Add(f)
                Case ".webm"
                    _all.Add(_files.Count) : _files.Add(f)
            End Select
        Next
        If _stills.Count = 0 Then Throw New ArgumentException("No jpg, png or gif pictures in " & Me.ImagesFolder)
        ' The pages are built once here and stay fixed while the server runs, unlike the real
        ' sites, whose listings change as posts are added and removed.
        BuildImgur()
        BuildFourChan()
        BuildPicasa()
        BuildFlickr()
        BuildFunnyJunk()
        BuildHubbleSite()
        BuildDeviantArt()
        BuildNineGag()
    End Sub

    ''' <summary>
    ''' Collapses doubled slashes and drops a trailing one, so ".../hot/" and ".../hot" are one page.
    ''' </summary>
    Public Shared Function NormalisePath(urlPath As String) As String
        urlPath = Regex.Replace(urlPath, "/{2,}", "/")
        If urlPath.Length > 1 AndAlso urlPath.EndsWith("/") Then urlPath = urlPath.TrimEnd("/"c)
        Return urlPath
    End Function

    Private Shared Function Key(url As String) As String
        Dim u As New Uri(If(url.StartsWith("//"), "http:" & url, url))
        Return u.Host.ToLowerInvariant & NormalisePath(u.AbsolutePath)
    End Function

    Public Function TryGet(pageKey As String, ByRef body As Byte(), ByRef type As String) As Boolean
        Dim page As String = Nothing
        If _pages.TryGetValue(pageKey, page) Then
            body = Encoding.UTF8.GetBytes(page)
            type = If(page.StartsWith("<?xml"), "application/rss+xml; charset=utf-8", "text/html; charset=utf-8")
            Return True
        End If
        Dim pic As Picture
        If Not _pictures.TryGetValue(pageKey, pic) Then Return False
        Dim ext As String = Path.GetExtension(pageKey).ToLowerInvariant
        body = _cache.GetOrAdd(pageKey, Function(k) Render(pic, ext))
        type = If(ext = ".webm", "video/webm", If(ext = ".png", "image/png", If(ext = ".gif", "image/gif", "image/jpeg")))
        Return True
    End Function

    Private Function Render(pic As Picture, ext As String) As Byte()
        Dim file As String = _files(pic.Index)
        Dim fileExt As String = Path.GetExtension(file).ToLowerInvariant.Replace(".jpeg", ".jpg")
        If pic.MaxSide = 0 AndAlso (fileExt = ext.Replace(".jpeg", ".jpg") OrElse fileExt = ".webm") Then Return IO.File.ReadAllBytes(file)
        Using source As Image = If(fileExt = ".webm", Samples.Picture(320, 240, Path.GetFileName(file), Color.Black, Color.DarkSlateBlue), Image.FromFile(file))
            Dim scale As Double = If(pic.MaxSide = 0, 1.0, Math.Min(1.0, pic.MaxSide / Math.Max(source.Width, source.Height)))
            Using out As New Bitmap(Math.Max(1, CInt(source.Width * scale)), Math.Max(1, CInt(source.Height * scale)))
                Using g As Graphics = Graphics.FromImage(out)
                    g.DrawImage(source, 0, 0, out.Width, out.Height)
                End Using
                Using ms As New MemoryStream
                    out.Save(ms, If(ext = ".png", ImageFormat.Png, If(ext = ".gif", ImageFormat.Gif, ImageFormat.Jpeg)))
                    Return ms.ToArray
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Makes url serve picture index at up to maxSide pixels (0 = full size) and returns it.
    ''' </summary>
    Private Function Pic(url As String, index As Integer, maxSide As Integer) As String
        _pictures(Key(url)) = New Picture With {.Index = index, .MaxSide = maxSide}
        Return url
    End Function

    Private Sub Page(url As String, html As StringBuilder)
        _pages(Key(url)) = html.ToString & "</body></html>"
    End Sub

    Private Shared Function Head(title As String) As StringBuilder
        Return New StringBuilder("<!DOCTYPE html><html><head><meta charset=""utf-8""><title>" & title & "</title></head><body>" & vbLf)
    End Function

    Private Function Ext(index As Integer) As String
        Return Path.GetExtension(_files(index)).ToLowerInvariant.Replace(".jpeg", ".jpg")
    End Function

    Private Function Slug(index As Integer) As String
        Dim s As String = Regex.Replace(Path.GetFileNameWithoutExtension(_files(index)), "[^A-Za-z0-9]+", "_").Trim("_"c).ToLowerInvariant
        Return If(s.Length = 0, "image", s)
    End Function

    ''' <summary>
    ''' count entries of list from offset on, wrapping round.
    ''' </summary>
    Private Shared Function Take(list As List(Of Integer), offset As Integer, count As Integer) As List(Of Integer)
        Dim result As New List(Of Integer)
        For j As Integer = 0 To count - 1
            result.Add(list((offset + j) Mod list.Count))
        Next
        Return result
    End Function

    ' Imgur: //img[@src]; the thumbnail "//i.imgur.com/IDb.ext" loses its "b." for the full picture.
    Private Sub BuildImgur()
        For Each section As String In {"", "gallery", "gallery/hot", "gallery/new", "gallery/top/week", "gallery/top/month", "gallery/top/all"}
            Dim html As StringBuilder = Head("Imgur")
            html.AppendLine("<img src=""//s.imgur.com/images/imgur-logo.png"" alt=""Imgur"">")
            For Each i As Integer In Take(_stills, If(section = "gallery/new", _stills.Count \ 2, 0), _stills.Count)
                Dim id As String = "tic" & i.ToString("000")
                Pic("http://i.imgur.com/" & id & Ext(i), i, 0)
                html.AppendLine("<div class=""post""><a href=""/gallery/" & id & """><img src=""" & Pic("//i.imgur.com/" & id & "b" & Ext(i), i, 160) & """ alt=""" & Slug(i) & """></a></div>")
            Next
            html.AppendLine("<img src=""//pixel.quantserve.com/pixel/p-imgur.gif"" alt="""">")
            Page("http://imgur.com/" & section, html)
        Next
    End Sub

    ' 4chan: //img whose src holds "s.", full picture in the parent's href; 17 boards, pages root and
    ' 1..12 (the service asks for root & "2" up to root & "11").
    Private Sub BuildFourChan()
        Dim perPage As Integer = Math.Min(10, _all.Count)
        For b As Integer = 0 To Boards.Length - 1
            For pageNumber As Integer = 0 To 12
                Dim html As StringBuilder = Head("/" & Boards(b) & "/ - 4chan")
                html.AppendLine("<div class=""boardBanner""><img src=""//static.4chan.org/image/title/banner.png"" alt=""4chan""></div>")
                html.AppendLine("<div class=""thread""><img src=""//s.4cdn.org/image/sticky.gif"" alt=""Sticky""> <span class=""subject"">Rules</span></div>")
                Dim j As Integer = 0
                For Each i As Integer In Take(_all, pageNumber * perPage + b, perPage)
                    Dim tim As String = (1400000000000L + b * 100000L + pageNumber * 1000L + j).ToString
                    j += 1
                    Dim full As String = Pic("//images.4chan.org/" & Boards(b) & "/src/" & tim & Ext(i), i, 0)
                    Dim thumb As String = Pic("//0.thumbs.4chan.org/" & Boards(b) & "/thumb/" & tim & "s.jpg", i, 250)
                    html.AppendLine("<div class=""thread""><div class=""file""><a class=""fileThumb"" href=""" & full & """ target=""_blank""><img src=""" & thumb & """ alt=""" & Slug(i) & """></a></div><blockquote>" & Slug(i) & "</blockquote></div>")
                Next
                html.AppendLine("<div class=""thread""><img src=""//s.4cdn.org/image/filedeleted-res.gif"" alt=""File deleted.""></div>")
                Page("http://boards.4chan.org/" & Boards(b) & "/" & If(pageNumber > 0, pageNumber.ToString, ""), html)
            Next
        Next
    End Sub

    ' Picasa: RSS whose items carry media:group with media:thumbnail and media:content.
    Private Sub BuildPicasa()
        Dim rss As New StringBuilder("<?xml version=""1.0"" encoding=""utf-8""?>" & vbLf &
            "<rss version=""2.0"" xmlns:media=""http://search.yahoo.com/mrss/""><channel><title>Featured photos</title><link>http://picasaweb.google.com/</link><description>Featured photos</description>" & vbLf)
        For Each i As Integer In _stills
            Dim id As String = "p" & i.ToString("000")
            rss.AppendLine("<item><title>" & Slug(i) & "</title><link>http://picasaweb.google.com/lh/photo/" & id & "</link><description>" & Slug(i) & "</description>" &
                           "<media:group><media:content url=""" & Pic("http://lh3.ggpht.com/tic/" & id & "/s1600/" & Slug(i) & Ext(i), i, 0) & """ medium=""image""/>" &
                           "<media:thumbnail url=""" & Pic("http://lh3.ggpht.com/tic/" & id & "/s144/" & Slug(i) & Ext(i), i, 144) & """/><media:title>" & Slug(i) & "</media:title></media:group></item>")
        Next
        _pages(Key("http://picasaweb.google.com/data/feed/base/featured")) = rss.ToString & "</channel></rss>"
    End Sub

    ' Flickr: //img with data-defer-src; the full picture is the source with ".jpg" made "_b.jpg".
    Private Sub BuildFlickr()
        Dim html As StringBuilder = Head("Explore | Flickr")
        html.AppendLine("<img src=""http://l.yimg.com/g/images/flickr-logo.png"" alt=""Flickr"">")
        html.AppendLine("<img src=""http://l.yimg.com/g/images/spaceball.gif"" data-defer-src=""http://l.yimg.com/g/images/spaceball.gif"" alt="""">")
        For Each i As Integer In _stills
            Dim photo As String = "http://farm4.staticflickr.com/4001/" & (8000000000L + i).ToString & "_5eed" & i.ToString("000")
            Pic(photo & "_b.jpg", i, 0)
            html.AppendLine("<span class=""photo_container""><a href=""/photos/sample/" & (8000000000L + i).ToString & "/""><img src=""http://l.yimg.com/g/images/spaceball.gif"" data-defer-src=""" & Pic(photo & ".jpg", i, 240) & """ alt=""" & Slug(i) & """></a></span>")
        Next
        Page("http://www.flickr.com/explore", html)
    End Sub

    ' Funny Junk: //img[@original] inside a link to the picture's page, which names the picture in
    ' <link rel="image_src">.
    Private Sub BuildFunnyJunk()
        Dim html As StringBuilder = Head("Funny Junk")
        html.AppendLine("<a href=""""><img original=""http://static.fjcdn.com/site/transparent_pixel.gif"" src=""http://static.fjcdn.com/site/transparent_pixel.gif""></a>")
        For Each i As Integer In _stills
            Dim pagePath As String = "funny_pictures/" & (4000 + i).ToString & "/" & Slug(i) & "/"
            Dim picture As String = Slug(i) & "_" & i.ToString("000") & Ext(i)
            Dim full As String = Pic("http://static.fjcdn.com/pictures/" & picture, i, 0)
            Dim itemPage As StringBuilder = New StringBuilder("<!DOCTYPE html><html><head><title>" & Slug(i) & " - Funny Junk</title><link rel=""image_src"" href=""" & full & """></head><body>" & vbLf)
            itemPage.AppendLine("<img src=""" & full & """ alt=""" & Slug(i) & """>")
            Page("http://www.funnyjunk.com/" & pagePath, itemPage)
            html.AppendLine("<a href=""" & pagePath & """><img original=""" & Pic("http://static.fjcdn.com/thumbnails/pictures/" & picture, i, 200) & """ src=""http://static.fjcdn.com/site/transparent_pixel.gif"" alt=""" & Slug(i) & """></a>")
        Next
        Page("http://www.funnyjunk.com/", html)
    End Sub

    ' HubbleSite: //img whose src holds "-thumb"; full pictures "-large_web" and "-full_jpg".
    Private Sub BuildHubbleSite()
        Dim html As StringBuilder = Head("HubbleSite - Gallery - Entire Collection")
        html.AppendLine("<img src=""http://hubblesite.org/images/hubblesite-logo.png"" alt=""HubbleSite""><img alt=""spacer"">")
        html.AppendLine("<img src=""http://hubblesite.org/gallery/images/arrow-thumb.gif"" alt="""">")
        For Each i As Integer In _stills
            Dim photo As String = "http://imgsrc.hubblesite.org/hu/db/images/hs-2013-" & i.ToString("000") & "-a"
            Pic(photo & "-large_web.jpg", i, 1280)
            Pic(photo & "-full_jpg.jpg", i, 0)
            html.AppendLine("<a href=""/gallery/album/entire/pr2013" & i.ToString("000") & "a/npp/128/""><img src=""" & Pic(photo & "-thumb.jpg", i, 128) & """ alt=""" & Slug(i) & """></a>")
        Next
        Page("http://hubblesite.org/gallery/album/entire/npp/128/", html)
    End Sub

    ' deviantART: //img src; the full picture is the thumbnail without "150/". Most Recent and 17 categories.
    Private Sub BuildDeviantArt()
        For c As Integer = -1 To Categories.Length - 1
            Dim html As StringBuilder = Head("deviantART")
            html.AppendLine("<img src=""http://st.deviantart.net/minish/main/logo.png"" alt=""deviantART"">")
            html.AppendLine("<img src=""http://a.deviantart.net/avatars/s/a/sample_artist.gif"" alt="""">")
            For Each i As Integer In Take(_stills, c + 1, _stills.Count)
                Dim picture As String = "/i/2013/a/b/" & Slug(i) & "_by_sample_artist-d" & i.ToString("0000") & Ext(i)
                Pic("http://th01.deviantart.net/fs70" & picture, i, 0)
                html.AppendLine("<a href=""http://sample-artist.deviantart.com/art/" & Slug(i) & "-" & i.ToString & """><img src=""" & Pic("http://th01.deviantart.net/fs70/150" & picture, i, 150) & """ alt=""" & Slug(i) & """></a>")
            Next
            Page(If(c < 0, "http://www.deviantart.com/", "http://browse.deviantart.com/" & Categories(c) & "/"), html)
        Next
    End Sub

    ' 9GAG: //img src; the full picture is the source with "460s" made "700b". Hot and Trending.
    Private Sub BuildNineGag()
        For Each section As String In {"hot", "trending"}
            Dim html As StringBuilder = Head("9GAG")
            html.AppendLine("<img src=""http://d24w6bsrhbeh9d.cloudfront.net/img/loading.gif"" alt=""""><img src=""http://d24w6bsrhbeh9d.cloudfront.net/img/nsfw-mask.jpg"" alt="""">")
            For Each i As Integer In Take(_stills, If(section = "hot", 0, _stills.Count \ 2), _stills.Count)
                Dim photo As String = "http://img-9gag-fun.9cache.com/photo/a" & i.ToString("0000")
                Pic(photo & "_700b" & Ext(i), i, 0)
                html.AppendLine("<article><a href=""/gag/a" & i.ToString("0000") & """><img src=""" & Pic(photo & "_460s" & Ext(i), i, 460) & """ alt=""" & Slug(i) & """></a></article>")
            Next
            html.AppendLine("<img src=""http://pixel.quantserve.com/pixel/p-9gag.gif"" alt=""""><img src=""http://9gag.com/img/Landing-banner.png"" alt="""">")
            Page("http://9gag.com/" & section, html)
        Next
    End Sub

End Class
