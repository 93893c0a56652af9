Imports System.IO
Imports System.Net
Imports System.Threading.Tasks
Imports Pack.Baseline.Services
Imports TIC.Main.Plugins

''' <summary>
''' Starts the stand-in web server (stubs/StubServer, sample pictures) as the proxy for the
''' services, and initialises the baseline pack with a host object, as the program does.
''' </summary>
Public NotInheritable Class BaselineServicesFixture
    Implements IDisposable

    Public ReadOnly Server As StubServer.Server
    Public ReadOnly Host As New TicSystem
    Public ReadOnly BaselinePack As New Global.Pack.Baseline.Services.IPack
    Private ReadOnly _data As String = Path.Combine(Path.GetTempPath, "tic-services-" & Guid.NewGuid.ToString("N"))
    ''' <summary>
    ''' Read when the fixture is constructed, before the proxy is replaced, so Dispose can put the
    ''' process-wide proxy back.
    ''' </summary>
    Private ReadOnly _oldProxy As IWebProxy = WebRequest.DefaultWebProxy

    Public Sub New()
        ' Uses a port from LocalServer, so it does not clash with the tests' own listeners.
        Server = New StubServer.Server(LocalServer.FreePort(), Nothing, Nothing, _data)
        Server.Start()
        ' Other tests' servers on 127.0.0.1 are not proxied.
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & Server.Port & "/", True)
        ' The services' settings files (none yet) are looked for in the temporary folder.
        Dim plugins As String = TIC.Main.Common.Locations.Path.ApplicationDataPlugins
        TIC.Main.Common.Locations.Path.ApplicationDataPlugins = _data
        ' The pack is initialised first, then each listed service in list order, all with the same
        ' host.
        BaselinePack.Initialize(Host, Nothing)
        For Each service As IService In Host.Services.List
            service.Initialize(Host, Nothing)
        Next
        ' Restored right after initialisation, so only these Initialize calls see the temporary
        ' folder.
        TIC.Main.Common.Locations.Path.ApplicationDataPlugins = plugins
    End Sub

    Public Function Service(Of T As IService)() As T
        ' Single throws if the list holds no T or more than one, so each test gets exactly one
        ' service.
        Return Host.Services.List.OfType(Of T).Single
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Undoes the constructor: the pack, then the server, then the proxy, then the temporary
        ' folder.
        BaselinePack.Dispose()
        Server.Stop()
        WebRequest.DefaultWebProxy = _oldProxy
        Directory.Delete(_data, True)
    End Sub

End Class

''' <summary>
''' Runs alone: the fixture changes the process-wide proxy.
''' </summary>
<CollectionDefinition("BaselineServices", DisableParallelization:=True)>
Public Class BaselineServicesCollection
End Class

''' <summary>
''' The eight services of Pack.Baseline, each reading its site's pages from the stand-in.
''' </summary>
<Collection("BaselineServices")>
Public Class BaselineServicesTests
    Implements IClassFixture(Of BaselineServicesFixture)

    ' The stand-in draws 7 sample pictures and one .webm (4chan only).
    Private Const Stills As Integer = 7
    ''' <summary>
    ''' xUnit gives every test in the class the same fixture. A test that changes a service's
    ''' settings therefore restores them in its Finally.
    ''' </summary>
    Private ReadOnly _f As BaselineServicesFixture

    Public Sub New(fixture As BaselineServicesFixture)
        _f = fixture
    End Sub

    ''' <summary>
    ''' GetItems on a worker, bounded, so that an error box can never hold the run.
    ''' </summary>
    Private Shared Function Items(service As IService) As List(Of Item)
        ' Task.Run keeps GetItems off the test thread. Wait gives up after a minute and fails the
        ' assertion, and an exception inside GetItems comes out of Wait as an AggregateException.
        Dim work = Task.Run(Function() service.GetItems())
        Assert.True(work.Wait(60000), "GetItems did not finish")
        Return work.Result
    End Function

    Private Shared Sub Pick(service As IService, text As String)
        ' Clicks the menu item whose caption matches exactly. First throws if there is none.
        service.Options.OfType(Of ToolStripMenuItem).First(Function(m) m.Text = text).PerformClick()
    End Sub

    <Fact>
    Public Sub PackRegistersTheEightServicesAndHandsOnTheHost()
        Dim info = _f.BaselinePack.Information
        Assert.Equal("8BB8F70E-F606-4485-9AD9-B9099193A462", info.Guid)
        Assert.False(info.IsPremium)
        Assert.Equal({"Imgur", "4Chan", "Picasa", "Flickr", "Funny Junk", "HubbleSite", "deviantART", "9Gag"},
                     _f.Host.Services.List.Select(Function(s) s.Information.Name).ToArray)
        ' The Utility reached through the pack's shared TicSystem is the host's own object.
        Assert.Same(_f.Host.Utility, Global.Pack.Baseline.Services.IPack.TicSystem.Utility)
    End Sub

    <Fact>
    Public Sub ImgurFullPictureDropsTheThumbnailB()
        Dim result = Items(_f.Service(Of Imgur))
        Assert.Equal(Stills, result.Count)
        Assert.Equal("http://i.imgur.com/tic000b.jpg", result(0).ThumbUrl)
        ' The full URL is the thumbnail with the b before the extension dropped: tic000b.jpg
        ' becomes tic000.jpg.
        Assert.Equal("http://i.imgur.com/tic000.jpg", result(0).FullUrl)
        Assert.Equal("B416CF42-4F67-482B-B2E5-AA9A3532A154", result(0).OwnerPluginGuid)
        ' The logo ("images") and the counter pixel ("quant") are ignored.
        Assert.DoesNotContain(result, Function(i) i.ThumbUrl.Contains("images") OrElse i.ThumbUrl.Contains("quant"))
    End Sub

    <Fact>
    Public Sub FourChanReadsTheBoardRootAndPageTwo()
        Dim service = _f.Service(Of FourChan)
        Dim result = Items(service)
        ' TotalPages 2: the root and page "2", 8 posts each; sticky and deleted-file icons are
        ' ignored.
        Assert.Equal(16, result.Count)
        Assert.All(result, Sub(i) Assert.Matches("^http://0\.thumbs\.4chan\.org/a/thumb/140000000[02]\d{3}s\.jpg$", i.ThumbUrl))
        Assert.All(result, Sub(i) Assert.StartsWith("http://images.4chan.org/a/src/", i.FullUrl))
        Assert.Contains(result, Function(i) i.FullUrl.EndsWith(".webm"))
    End Sub

    <Fact>
    Public Sub FourChanBoardOptionSwitchesTheBoard()
        Dim service = _f.Service(Of FourChan)
        Try
            Pick(service, "Weapons")
            ' One page means only the root is read: 8 items.
            CType(service.Settings, FourChan.ServiceSettings).TotalPages = 1
            Dim result = Items(service)
            Assert.Equal(8, result.Count)
            Assert.All(result, Sub(i) Assert.StartsWith("http://images.4chan.org/k/src/", i.FullUrl))
            ' Exactly one board option ends up checked, and it is the one picked.
            Assert.True(service.Options.OfType(Of ToolStripMenuItem).Single(Function(m) m.Checked).Text = "Weapons")
        Finally
            ' In a menu caption, && shows as a single ampersand. This restores the board that the
            ' root-and-page-two test expects.
            Pick(service, "Anime && Manga")
            CType(service.Settings, FourChan.ServiceSettings).TotalPages = 2
        End Try
    End Sub

    <Fact>
    Public Sub FourChanClampsTotalPages()
        Dim service = _f.Service(Of FourChan)
        Dim settings = CType(service.Settings, FourChan.ServiceSettings)
        Try
            settings.TotalPages = 40
            ' 40 is over the limit, so the service reads 11 pages of 8 posts, 88 items, and writes
            ' 11 back into the settings.
            Assert.Equal(11 * 8, Items(service).Count)
            Assert.Equal(11, settings.TotalPages)
        Finally
            settings.TotalPages = 2
        End Try
    End Sub

    <Fact>
    Public Sub PicasaFeedGivesMediaThumbnailAndContent()
        Dim service = _f.Service(Of Picasa)
        Dim result = Items(service)
        Assert.Equal(Stills, result.Count)
        Assert.Equal("http://lh3.ggpht.com/tic/p000/s144/sample_01_sunset.jpg", result(0).ThumbUrl)
        ' The thumbnail and full URLs differ only in the size folder of the path.
        Assert.Equal("http://lh3.ggpht.com/tic/p000/s1600/sample_01_sunset.jpg", result(0).FullUrl)
        Dim settings = CType(service.Settings, Picasa.ServiceSettings)
        Try
            ' MaximumImages caps the list, here at 3. Finally puts back 100.
            settings.MaximumImages = 3
            Assert.Equal(3, Items(service).Count)
        Finally
            settings.MaximumImages = 100
        End Try
    End Sub

    <Fact>
    Public Sub FlickrReadsDeferredSourcesOnly()
        Dim result = Items(_f.Service(Of Flickr))
        Assert.Equal(Stills, result.Count)
        ' Each full URL is its thumbnail with _b inserted before .jpg.
        Assert.All(result, Sub(i) Assert.Equal(i.ThumbUrl.Replace(".jpg", "_b.jpg"), i.FullUrl))
        Assert.DoesNotContain(result, Function(i) i.ThumbUrl.Contains("spaceball"))
    End Sub

    <Fact>
    Public Sub FunnyJunkResolvesThePicturePageInGetItem()
        Dim service = _f.Service(Of FunnyJunk)
        ' This flag means the list holds picture pages, which GetItem resolves to images.
        Assert.True(service.SupportedFeatures.GetItemViaPlugin)
        Dim result = Items(service)
        Assert.Equal(Stills, result.Count)
        ' Before GetItem, FullUrl is the picture's page, not the image.
        Assert.Equal("http://www.funnyjunk.com/funny_pictures/4000/sample_01_sunset/", result(0).FullUrl)

        Dim item = service.GetItem(result(0))
        Assert.Equal("http://static.fjcdn.com/pictures/sample_01_sunset_000.jpg", item.FullUrl)
        Assert.True(item.ProcessedViaServiceGetItem)
        ' A second call does not load the page again.
        Assert.Same(item, service.GetItem(item))
    End Sub

    <Fact>
    Public Sub FunnyJunkCountsOnlyListedPicturesTowardsTotalItems()
        Dim service = _f.Service(Of FunnyJunk)
        Dim settings = CType(service.Settings, FunnyJunk.ServiceSettings)
        Try
            ' TotalItems caps the listed pictures at 3.
            settings.TotalItems = 3
            ' The transparent pixel comes first and is ignored, and not counted.
            Assert.Equal(3, Items(service).Count)
        Finally
            settings.TotalItems = 100
        End Try
    End Sub

    <Fact>
    Public Sub HubbleSiteQualityPicksTheFullPicture()
        Dim service = _f.Service(Of HubbleSite)
        Dim result = Items(service)
        Assert.Equal(Stills, result.Count)
        Assert.Equal("http://imgsrc.hubblesite.org/hu/db/images/hs-2013-000-a-large_web.jpg", result(0).FullUrl)
        Dim settings = CType(service.Settings, HubbleSite.ServiceSettings)
        Try
            settings.Quality = HubbleSite.ServiceSettings.Qualities.Full
            ' Full quality changes the file-name ending from large_web to full_jpg.
            Assert.Equal("http://imgsrc.hubblesite.org/hu/db/images/hs-2013-000-a-full_jpg.jpg", Items(service)(0).FullUrl)
        Finally
            settings.Quality = HubbleSite.ServiceSettings.Qualities.Large
        End Try
    End Sub

    <Fact>
    Public Sub DeviantArtCategoryOptionAndFullPicture()
        Dim service = _f.Service(Of DeviantArt)
        Dim recent = Items(service)
        Assert.Equal(Stills, recent.Count)
        ' The full URL is the thumbnail with the 150/ size folder removed.
        Assert.All(recent, Sub(i) Assert.Equal(i.ThumbUrl.Replace("150/", ""), i.FullUrl))
        Assert.DoesNotContain(recent, Function(i) i.ThumbUrl.Contains("logo.png") OrElse i.ThumbUrl.Contains("avatars/"))
        Try
            Pick(service, "Fractal Art")
            ' The category page lists the same pictures from another starting point.
            Dim fractals = Items(service)
            ' With seven pictures, 10 Mod Stills is 3, so the category's first item must be the
            ' fourth item of the recent list.
            Assert.Equal(recent(10 Mod Stills).FullUrl, fractals(0).FullUrl)
        Finally
            Pick(service, "Most Recent")
        End Try
    End Sub

    <Fact>
    Public Sub NineGagHotAndTrending()
        Dim service = _f.Service(Of NineGag)
        Dim hot = Items(service)
        Assert.Equal(Stills, hot.Count)
        Assert.Equal("http://img-9gag-fun.9cache.com/photo/a0000_460s.jpg", hot(0).ThumbUrl)
        ' The thumbnail ends in 460s and the full picture in 700b, with the same name stem.
        Assert.Equal("http://img-9gag-fun.9cache.com/photo/a0000_700b.jpg", hot(0).FullUrl)
        Try
            Pick(service, "Trending")
            ' Trending only has to differ from Hot in its first picture.
            Assert.NotEqual(hot(0).FullUrl, Items(service)(0).FullUrl)
        Finally
            Pick(service, "Hot")
        End Try
    End Sub

    <Fact>
    Public Sub UpdateInformationComesOverHttpsThroughTheStandIn()
        ' As Update.vb fetches it: https through the proxy's CONNECT, with Mono's own certificate
        ' check against its trust store (the stand-in's certificate is made trusted by cert-sync).
        Dim file As String = Path.GetTempFileName
        Try
            ' Download returns True on success and overwrites the temporary file, which Finally
            ' deletes.
            Assert.True(New VellaZa.Suite.Network.HTTP.Downloader("https://updates.example/downloads/updates/TheImageCollector/information.jso", file).Download)
            Assert.StartsWith("{""News"":""News from the stand-in update server.""", IO.File.ReadAllText(file))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

End Class
