Imports System.IO
Imports System.Net
Imports TIC.Main
Imports TIC.Main.Plugins

''' <summary>
''' A service whose items the test sets. Like Funny Junk it lists page links ("page-x/"),
''' which GetItem turns into the picture ("x.png").
''' </summary>
Public Class ItemsTestService
    Implements IService

    Public Property Result As List(Of Item)

    Public Sub Initialize(system As TicSystem, settings As Types.Settings) Implements IService.Initialize
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

    Public Function Information() As ServiceInformation Implements IService.Information
        Return New ServiceInformation("Items Test", Nothing, "7E1C2A55-0000-4000-8000-000000000003", Rating.Safe, "http://127.0.0.1/", "", "", "")
    End Function

    Public Function SupportedFeatures() As ServiceFeatures Implements IService.SupportedFeatures
        Return New ServiceFeatures(True, False, False) With {.GetItemViaPlugin = True}
    End Function

    Public Function Options() As List(Of ToolStripItem) Implements IService.Options
        Return Nothing
    End Function

    Public Function Settings() As PluginSettings Implements IService.Settings
        Return Nothing
    End Function

    Public Function GetItems() As List(Of Item) Implements IService.GetItems
        Return New List(Of Item)(Result)
    End Function

    Public Function GetItem(item As Item) As Item Implements IService.GetItem
        If item.FullUrl.EndsWith("/") Then item.FullUrl = item.FullUrl.Replace("page-", "").TrimEnd("/"c) & ".png"
        Return item
    End Function
End Class

''' <summary>
''' Fetching, previewing and downloading through the program's own code: the active service's items, their thumbnails fetched by
''' the Executive's bots, the preview into the cache and the Viewer, and downloads into a
''' category or a chosen folder. The pictures come from a LocalServer; a missing one is a 404.
''' </summary>
<Collection("TICMain")>
Public Class ItemsTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath, "tic-items-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly _server As LocalServer
    Private ReadOnly _main As Forms.Main
    Private ReadOnly _service As New ItemsTestService
    ' What the tests replace, put back afterwards for the other test classes.
    Private ReadOnly _settings As Types.Settings = Common.Settings.Main
    Private ReadOnly _temporary As String = Common.Locations.Path.TemporaryDownloads
    Private ReadOnly _categories As List(Of Category) = Core.Categories.List
    Private ReadOnly _oldMain As Forms.Main = Common.Forms.Main

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(_folder, "Temp"))
        _server = New LocalServer(AddressOf Serve)
        Common.Settings.Main = New Types.Settings
        Common.Locations.Path.TemporaryDownloads = Path.Combine(_folder, "Temp")
        If Common.Logging.Log Is Nothing Then Common.Logging.Initialise()
        ' As Startup.Main does; with it Mono's list view lays out its groups.
        Application.EnableVisualStyles()
        _main = New Forms.Main
        Common.Forms.Main = _main
        ' The window handles, so that the bots' threads post their results to this thread (and
        ' Mono's list view reports its selection).
        Assert.NotEqual(IntPtr.Zero, _main.Handle)
        Assert.NotEqual(IntPtr.Zero, _main.lvwItems.Handle)
        Core.Items.ThumbnailsImageList = New ImageList With {.ColorDepth = ColorDepth.Depth32Bit, .ImageSize = New Size(100, 100)}
        _main.lvwItems.LargeImageList = Core.Items.ThumbnailsImageList
        Core.PluginSystem.Initialize()
        Core.PluginSystem.TIC.Services.Register(Nothing, _service)
        Core.Executive.Initialize()
        Core.Services.Active = _service
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Core.Services.Active = Nothing
        Core.Executive.Dispose()
        If Common.Forms.Viewer IsNot Nothing Then Common.Forms.Viewer.Close()
        _main.Dispose()
        _server.Dispose()
        Common.Forms.Main = _oldMain
        Common.Settings.Main = _settings
        Common.Locations.Path.TemporaryDownloads = _temporary
        Core.Categories.List = _categories
        Directory.Delete(_folder, True)
    End Sub

    ''' <summary>Pictures drawn on request: *.png, *.gif; anything named missing* is a 404.</summary>
    Private Shared Sub Serve(context As HttpListenerContext)
        Dim name = context.Request.Url.AbsolutePath
        If name.StartsWith("/missing") Then
            LocalServer.Reply(context, New Byte() {}, status:=404)
            Return
        End If
        Using picture As New Bitmap(40, 30), stream As New MemoryStream
            picture.Save(stream, If(name.EndsWith(".gif"), Imaging.ImageFormat.Gif, Imaging.ImageFormat.Png))
            LocalServer.Reply(context, stream.ToArray, "image/png")
        End Using
    End Sub

    Private Function NewItem(name As String) As Item
        Return New Item(_server.Url & "th/" & name, _server.Url & name, "7E1C2A55-0000-4000-8000-000000000003")
    End Function

    ''' <summary>Runs the window's messages until the condition holds (at most 20 seconds).</summary>
    Private Sub WaitFor(condition As Func(Of Boolean))
        Dim watch = Stopwatch.StartNew
        While Not condition()
            Assert.True(watch.ElapsedMilliseconds < 20000, "timed out; status: " & _main.tssGeneral.Text)
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>Lists items as the thumbnails arrive and selects the first, as a click does.</summary>
    Private Sub ListAndSelect(ParamArray names As String())
        _service.Result = names.Select(Function(n) NewItem(n)).ToList
        Assert.True(Core.Items.GetItemsForActiveService())
        WaitFor(Function() _main.lvwItems.Items.Count = names.Length)
        _main.lvwItems.Items(0).Selected = True
        Core.Items.SelectedItem = CType(_main.lvwItems.Items(0).Tag, Item)
    End Sub

    ' The items are queued for the bots; each thumbnail is fetched, sized to the settings and
    ' listed under the group of its full picture's format. A second fetch replaces the list.
    <Fact>
    Public Sub Fetch_ThumbnailsListedByFormat()
        ListAndSelect("a.png", "b.gif", "c.webm")
        _service.Result = {"d.png", "e.gif", "x.png|y.png"}.Select(Function(n) NewItem(n)).ToList

        Assert.True(Core.Items.GetItemsForActiveService())

        WaitFor(Function() _main.lvwItems.Items.Count = 2 AndAlso _main.tssGeneral.Text = "Downloaded 2 thumbnails.")
        Dim rows = _main.lvwItems.Items.Cast(Of ListViewItem).OrderBy(Function(r) r.Text).ToList
        Assert.Equal({"d.png", "e.gif"}, rows.Select(Function(r) r.Text).ToArray)
        Assert.Equal({"Still Images", "Animated Images"}, rows.Select(Function(r) r.Group.Header).ToArray)
        Assert.Equal(New Size(100, 100), Core.Items.ThumbnailsImageList.Images(rows(0).ImageKey).Size)
        Assert.True(File.Exists(Path.Combine(Common.Locations.Path.TemporaryDownloads, "d_th.png")))

        ' A service that throws lists nothing, not its previous items again.
        _service.Result = Nothing
        Assert.False(Core.Items.GetItemsForActiveService())
        Assert.Empty(Core.Items.List)
    End Sub

    ' Preview Selected downloads the full picture into the cache and shows it in the Viewer,
    ' whatever the left button does.
    <Fact>
    Public Sub Preview_FullPictureCachedAndShown()
        Common.Settings.Main.Items.ItemMouseClickLeftAction = Plugins.Item.ItemAction.OpenInBrowser
        ListAndSelect("a.png")
        Dim item = Core.Items.SelectedItem

        _main.ctxItems_PreviewSelected.PerformClick()

        WaitFor(Function() Common.Forms.Viewer IsNot Nothing AndAlso Common.Forms.Viewer.Item Is item)
        Assert.Equal(New Size(40, 30), Common.Forms.Viewer.picViewer.Image.Size)
        Assert.Equal(Common.Locations.Path.TemporaryDownloads, Path.GetDirectoryName(item.LocalFileName))
        Assert.EndsWith("-a.png", item.LocalFileName)
        Assert.True(File.Exists(item.LocalFileName))
    End Sub

    ' Error path: a picture the server doesn't have is reported in the status bar.
    <Fact>
    Public Sub Preview_NotFoundShownInStatus()
        ListAndSelect("missing.png")

        _main.ctxItems_PreviewSelected.PerformClick()

        WaitFor(Function() _main.tssGeneral.Text.Contains("not found on the service's server"))
        Assert.Null(Common.Forms.Viewer)
    End Sub

    ' Download All files every listed item, resolved by its service, into the active category
    ' and updates its count; a chosen folder (a category of its own, not listed) gets its file, the count stays.
    <Fact>
    Public Sub Download_ToCategoryAndToChosenFolder()
        Dim wallpapers As New Category("Wallpapers") With {.Directory = Directory.CreateDirectory(Path.Combine(_folder, "Wallpapers")).FullName, .Group = "Pictures"}
        Dim chosen = Directory.CreateDirectory(Path.Combine(_folder, "Chosen")).FullName
        Core.Categories.List = New List(Of Category) From {wallpapers}
        Core.Categories.Display(_main.lvwCategories)
        Core.Categories.Active = wallpapers
        ListAndSelect("page-a/", "b.gif")

        _main.ctxItems_Download_All.PerformClick()

        WaitFor(Function() _main.lvwCategories.Items(0).Text = "Wallpapers (2)")
        Assert.Equal({"-a.png", "-b.gif"}, Directory.GetFiles(wallpapers.Directory).Select(Function(f) f.Substring(f.LastIndexOf("-"c))).OrderBy(Function(f) f).ToArray)

        Dim item = Core.Items.SelectedItem
        item.DownloadCategory = New Category("the selected folder") With {.Directory = chosen}
        Core.Executive.Add(item)

        WaitFor(Function() Directory.GetFiles(chosen).Length = 1)
        Assert.Equal("Wallpapers (2)", _main.lvwCategories.Items(0).Text)
    End Sub

End Class
