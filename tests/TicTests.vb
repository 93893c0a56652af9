Imports System.IO
Imports TIC.Main
Imports TIC.Main.Plugins

''' <summary>
''' A pack as the host finds it in the Plugins folder (this test assembly, copied there as a
''' Pack.*.dll). It registers one service, the way a real pack does.
''' </summary>
Public Class TicTestPack
    Implements IPack

    Public Shared Property IsPremium As Boolean
    Public Shared ReadOnly Service As New TicTestService

    Public Sub Initialize(system As TicSystem, settings As TIC.Main.Types.Settings) Implements IPack.Initialize
        system.Services.Register(Me, Service)
    End Sub

    Public Sub Dispose() Implements IPack.Dispose
    End Sub

    Public Function Information() As PackInformation Implements IPack.Information
        Return New PackInformation() With {.Name = "Test Pack", .Guid = "7E1C2A55-0000-4000-8000-000000000001", .IsPremium = IsPremium}
    End Function
End Class

Public Class TicTestService
    Implements IService

    Public Sub Initialize(system As TicSystem, settings As TIC.Main.Types.Settings) Implements IService.Initialize
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

    Public Function Information() As ServiceInformation Implements IService.Information
        Return New ServiceInformation("Test Service", New Bitmap(16, 16), "7E1C2A55-0000-4000-8000-000000000002", Rating.Safe, "http://127.0.0.1/", "", "", "")
    End Function

    Public Function SupportedFeatures() As ServiceFeatures Implements IService.SupportedFeatures
        Return New ServiceFeatures(True, False, False)
    End Function

    Public Function Options() As List(Of ToolStripItem) Implements IService.Options
        Return Nothing
    End Function

    Public Function Settings() As PluginSettings Implements IService.Settings
        Return Nothing
    End Function

    Public Function GetItems() As List(Of Item) Implements IService.GetItems
        Return New List(Of Item)
    End Function

    Public Function GetItem(item As Item) As Item Implements IService.GetItem
        Return item
    End Function
End Class

''' <summary>
''' The Image Collector's own code (TIC.Main) for start-up, packs, categories, bots, log, options, dupe
''' checker, premium packs and exit. Each test runs on a portable program folder of its own.
''' </summary>
<Collection("TICMain")>
Public Class TicMainTests
    Implements IDisposable

    Private ReadOnly _program As String = Path.Combine(Path.GetTempPath(), "tic-tests-" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' A program folder with its Icons, Plugins and Documentation, in portable mode, so the data
    ''' folder is the program folder's Settings.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Path.Combine(_program, "Icons", "General"))
        Directory.CreateDirectory(Path.Combine(_program, "Plugins"))
        Directory.CreateDirectory(Path.Combine(_program, "Documentation"))
        File.WriteAllBytes(Path.Combine(_program, "Icons", "General", "star.png"), New Byte() {0})
        File.WriteAllText(Path.Combine(_program, "Documentation", "version.txt"), "1.0.0")
        File.WriteAllText(Path.Combine(_program, "portable_mode.txt"), "")
        File.Copy(GetType(TicTestPack).Assembly.Location, Path.Combine(_program, "Plugins", "Pack.Baseline.dll"))

        Common.Locations.Path.Application = _program
        Common.Locations.Path.PortableDirectory = Path.Combine(_program, "Settings")
        Common.Locations.Path.ApplicationIcons = Path.Combine(_program, "Icons")
        Common.Locations.Path.ApplicationPlugins = Path.Combine(_program, "Plugins")
        Common.Locations.Path.ApplicationDocumentation = Path.Combine(_program, "Documentation")
        Common.Locations.File.PortableFile = Path.Combine(_program, "portable_mode.txt")
        Common.Locations.TicDrive = Path.GetPathRoot(_program)
        Common.Logging.Initialise()
        Common.Locations.CheckPortableMode()
        Common.Locations.InitialiseApplicationData()
        Common.Settings.DoNotSave = False
        Common.Settings.Main = Nothing
        Core.PluginSystem.Initialize()
        TicTestPack.IsPremium = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Plugins.Handler.Dispose()
        If Directory.Exists(_program) Then Directory.Delete(_program, True)
    End Sub

    Private ReadOnly Property Data As String
        Get
            Return Path.Combine(_program, "Settings")
        End Get
    End Property

    ' Portable mode puts the data folder beside the program and first-run seeding copies the
    ' program's Icons, Plugins and Documentation there.
    <Fact>
    Public Sub StartUp_PortableModeSeedsDataFolder()
        Assert.True(Common.Locations.PortableMode)
        Assert.Equal(Data, Common.Locations.Path.ApplicationData)
        Assert.True(File.Exists(Path.Combine(Data, "Icons", "General", "star.png")))
        Assert.True(File.Exists(Path.Combine(Data, "Plugins", "Pack.Baseline.dll")))
        Assert.True(File.Exists(Path.Combine(Data, "Documentation", "version.txt")))
        Assert.StartsWith("The Image Collector v", Common.Logging.Log(0).Text)
    End Sub

    ' The pack DLL that went missing from the data folder is copied again at the next start.
    <Fact>
    Public Sub StartUp_BaselinePackIsEnsured()
        File.Delete(Path.Combine(Data, "Plugins", "Pack.Baseline.dll"))
        Common.Locations.InitialiseApplicationData()
        Assert.True(File.Exists(Path.Combine(Data, "Plugins", "Pack.Baseline.dll")))
    End Sub

    ' With no settings file the defaults are used; a legacy Settings.xml is read, kept as a
    ' backup and saved as Settings.json.
    <Fact>
    Public Sub StartUp_LegacySettingsXmlIsMigrated()
        Common.Settings.Load()
        Assert.Equal(5, Common.Settings.Main.Network.DownloadThreads)
        Common.Settings.Main.Network.DownloadThreads = 3
        Dim serializer As New Xml.Serialization.XmlSerializer(GetType(Types.Settings))
        Using stream = File.Create(Common.Locations.File.SettingsXml)
            serializer.Serialize(stream, Common.Settings.Main)
        End Using
        Common.Settings.Main = Nothing

        Common.Settings.Load()

        Assert.Equal(3, Common.Settings.Main.Network.DownloadThreads)
        Assert.False(File.Exists(Common.Locations.File.SettingsXml))
        Assert.True(File.Exists(Common.Locations.File.SettingsXml & ".backup"))
        Assert.True(File.Exists(Common.Locations.File.SettingsJson))
    End Sub

    ' The pack in Plugins is found, initialised with the host object, and its service is
    ' registered and can be looked up by Guid.
    <Fact>
    Public Sub Packs_ScanInitialiseAndLookUpService()
        Common.Settings.Load()
        Plugins.Handler.Scan()
        Plugins.Handler.LoadMetadata()
        Plugins.Handler.Initialise()

        Dim container = Assert.Single(Plugins.Handler.List)
        Assert.Equal("7E1C2A55-0000-4000-8000-000000000001", container.Guid)
        Assert.Equal("Pack.Baseline.dll", container.FileName)
        Assert.Same(TicTestPack.Service, Plugins.Handler.GetServiceByGuid("7E1C2A55-0000-4000-8000-000000000002"))
        Assert.Null(Plugins.Handler.GetServiceByGuid("no such guid"))
    End Sub

    ' A second DLL holding a pack whose Guid is already loaded adds no second pack.
    <Fact>
    Public Sub Packs_SameGuidLoadedOnce()
        File.Copy(Path.Combine(Data, "Plugins", "Pack.Baseline.dll"), Path.Combine(Data, "Plugins", "Pack.Copy.dll"))
        File.WriteAllText(Path.Combine(Data, "Plugins", "Readme.dll"), "not a pack")
        Plugins.Handler.Scan()
        Assert.Single(Plugins.Handler.List)
    End Sub

    ' A pack marked for removal is kept in Plugins.json and deleted at the next start.
    <Fact>
    Public Sub Packs_MarkedForRemovalIsDeletedAtNextStart()
        Plugins.Handler.Scan()
        Plugins.Handler.List(0).IsMarkedForRemoval = True
        Plugins.Handler.SaveMetadata()
        Plugins.Handler.Dispose()

        Plugins.Handler.ClearUninstalled()
        Plugins.Handler.Scan()

        Assert.False(File.Exists(Path.Combine(Data, "Plugins", "Pack.Baseline.dll")))
        Assert.Empty(Plugins.Handler.List)
    End Sub

    ' Legacy Plugins.xml metadata is read and moved to Plugins.json.
    <Fact>
    Public Sub Packs_LegacyMetadataXmlIsMigrated()
        Dim serializer As New Xml.Serialization.XmlSerializer(GetType(List(Of Container)))
        Using stream = File.Create(Common.Locations.File.PluginMetadataXml)
            serializer.Serialize(stream, New List(Of Container) From {New Container With {.Guid = "7E1C2A55-0000-4000-8000-000000000001", .IsMarkedForRemoval = True}})
        End Using
        Plugins.Handler.Scan()

        Plugins.Handler.LoadMetadata()

        Assert.True(Plugins.Handler.List(0).IsMarkedForRemoval)
        Assert.True(File.Exists(Common.Locations.File.PluginMetadataJson))
        Assert.False(File.Exists(Common.Locations.File.PluginMetadataXml))
    End Sub

    ' A category folder with %TICDRIVE% is expanded; with item counts on (the default), the
    ' label counts the folder's files.
    <Fact>
    Public Sub Categories_FolderCodeAndItemCount()
        Common.Settings.Load()
        Dim folder = Path.Combine(_program, "Wallpapers")
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "a.jpg"), "a")
        File.WriteAllText(Path.Combine(folder, "b.jpg"), "b")
        Dim category As New Category("Wallpapers") With {.Directory = "%TICDRIVE%" & folder.Substring(Common.Locations.TicDrive.Length)}

        Assert.Equal(folder, category.RealDirectory)
        Assert.True(category.DirectoryExists)
        Assert.Equal("Wallpapers (2)", category.ToString)
        Common.Settings.Main.Categories.ShowItemCounts = False
        Assert.Equal("Wallpapers", category.ToString)
        Assert.False(New Category("Missing") With {.Directory = Path.Combine(_program, "none")}.DirectoryExists)
    End Sub

    ' Legacy Categories.xml is migrated to Categories.json and the list is sorted by group,
    ' then name; a save and load keeps the categories.
    <Fact>
    Public Sub Categories_LoadMigratesXmlAndSorts()
        Dim legacy As New List(Of Category) From {
            New Category("Zebra") With {.Group = "Animals"},
            New Category("Cars") With {.Group = "Vehicles", .IsDefault = True},
            New Category("Ants") With {.Group = "Animals", .IsEnabled = False}}
        Dim serializer As New Xml.Serialization.XmlSerializer(GetType(List(Of Category)))
        Using stream = File.Create(Common.Locations.File.CategoriesXml)
            serializer.Serialize(stream, legacy)
        End Using

        Core.Categories.Load()

        Assert.Equal({"Ants", "Zebra", "Cars"}, Core.Categories.List.Select(Function(c) c.Name).ToArray)
        Assert.False(Core.Categories.List(0).IsEnabled)
        Assert.True(File.Exists(Common.Locations.File.CategoriesJson))
        Core.Categories.List.RemoveAt(0)
        Core.Categories.Save()
        Core.Categories.Load()
        Assert.Equal({"Zebra", "Cars"}, Core.Categories.List.Select(Function(c) c.Name).ToArray)
        Assert.True(Core.Categories.List(1).IsDefault)
    End Sub

    ' The executive makes one bot per download thread.
    <Fact>
    Public Sub Bots_OnePerDownloadThread()
        Common.Settings.Load()
        Common.Settings.Main.Network.DownloadThreads = 3
        Core.Executive.Initialize()
        Assert.Equal({"Bot #1 (Idle)", "Bot #2 (Idle)", "Bot #3 (Idle)"}, Core.Executive.Bots.Select(Function(b) b.ToString).ToArray)
        Core.Executive.Dispose()
    End Sub

    ' An item already waiting in the queue (same addresses) is not queued twice.
    <Fact>
    Public Sub Bots_QueueTakesAnItemOnce()
        Common.Settings.Load()
        Common.Settings.Main.Network.DownloadThreads = 0
        Core.Executive.Initialize()
        Core.Executive.ItemQueue.Clear()

        Core.Executive.Add(New Item("http://127.0.0.1/a_th.jpg", "http://127.0.0.1/a.jpg", "g"))
        Core.Executive.Add(New Item("http://127.0.0.1/a_th.jpg", "http://127.0.0.1/a.jpg", "g"))
        Core.Executive.Add(New Item("http://127.0.0.1/b_th.jpg", "http://127.0.0.1/b.jpg", "g"))

        Assert.Equal(2, Core.Executive.ItemQueue.Count)
        Core.Executive.ItemQueue.Clear()
    End Sub

    ' The rule used by the services: empty addresses and those containing an ignore entry are skipped.
    <Fact>
    Public Sub Services_IgnoredItems()
        Dim utility As New Plugins.TicSystemBackend.Utility
        Assert.True(utility.IsIgnoredItem("", {"x"}))
        Assert.True(utility.IsIgnoredItem("http://host/Images/BANNER.gif", {"banner"}))
        Assert.False(utility.IsIgnoredItem("http://host/images/cat.jpg", {"banner", "logo"}))
    End Sub

    ' Log entries are written to Log.txt on exit, one tab-separated line each.
    <Fact>
    Public Sub Log_SavedToLogFile()
        Common.Logging.Add("Something went wrong.", Common.Logging.LogEntry.LogEntryType.Error)
        Common.Logging.Save()
        Dim lines = File.ReadAllLines(Common.Locations.File.Log)
        Assert.StartsWith("The Image Collector v", lines(0))
        Assert.EndsWith(vbTab & "Error" & vbTab & "Something went wrong.", lines.Last)
    End Sub

    ' Options saved to Settings.json are there at the next load; a restore (DoNotSave)
    ' keeps the file as it is.
    <Fact>
    Public Sub Options_SavedAndLoaded()
        Common.Settings.Load()
        Common.Settings.Main.Network.DownloadThreads = 8
        Common.Settings.Main.Gui.AlwaysOnTop = True
        Common.Settings.Save()
        Common.Settings.Main.Network.DownloadThreads = 2
        Common.Settings.DoNotSave = True
        Common.Settings.Save()
        Common.Settings.DoNotSave = False

        Common.Settings.Load()

        Assert.Equal(8, Common.Settings.Main.Network.DownloadThreads)
        Assert.True(Common.Settings.Main.Gui.AlwaysOnTop)
    End Sub

    ' Files with the same content among the enabled categories' folders are found.
    <Fact>
    Public Sub DupeChecker_FindsSameContent()
        Dim a = Directory.CreateDirectory(Path.Combine(_program, "A")).FullName
        Dim b = Directory.CreateDirectory(Path.Combine(_program, "B")).FullName
        Dim c = Directory.CreateDirectory(Path.Combine(_program, "C")).FullName
        File.WriteAllText(Path.Combine(a, "1.jpg"), "same")
        File.WriteAllText(Path.Combine(b, "2.jpg"), "same")
        File.WriteAllText(Path.Combine(b, "3.jpg"), "other")
        File.WriteAllText(Path.Combine(c, "4.jpg"), "same")
        Core.Categories.List = New List(Of Category) From {
            New Category("A") With {.Directory = a}, New Category("B") With {.Directory = b},
            New Category("C") With {.Directory = c, .IsEnabled = False}}

        Dim groups = Forms.DupeChecker.FindDuplicates(Forms.DupeChecker.CategoryFolders())

        Dim group = Assert.Single(groups)
        Assert.Equal({"1.jpg", "2.jpg"}, group.Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray)
    End Sub

    ' Premium features show only when an installed pack is premium.
    <Fact>
    Public Sub PremiumPack_InstalledOnlyWithPremiumPack()
        Plugins.Handler.Scan()
        Assert.False(Core.Services.PremiumPackInstalled())
        TicTestPack.IsPremium = True
        Assert.True(Core.Services.PremiumPackInstalled())
    End Sub

    ''' <summary>
    ''' The main window shown as Startup.Main runs it, on saved settings that ask nothing at start
    ''' and that change gives; closed (File > Exit) by the caller.
    ''' </summary>
    Private Shared Function ShowMain(change As Action(Of Types.Settings)) As Forms.Main
        Common.Settings.Load()
        Common.Settings.Main.Startup.FirstTimeRun = False
        Common.Settings.Main.Notifications.FirstTimeUpdateCheck = True
        Common.Settings.Main.Startup.CheckForUpdatesDayFrequency = 0
        change(Common.Settings.Main)
        Common.Forms.Main = New Forms.Main
        Common.Forms.Main.Show()
        Application.DoEvents()
        Return Common.Forms.Main
    End Function

    ' The window opens with the saved splitter distances, also that of a hidden categories
    ' list, and with both tool strip rows.
    <Fact>
    Public Sub MainWindow_SavedLayoutComesBack()
        Dim main = ShowMain(Sub(settings)
                                settings.Gui.ShowCategoriesList = False
                                settings.Metrics.Splitter1Distance = 230
                                settings.Metrics.Splitter2Distance = 300
                            End Sub)
        main.mnuView_Categories.PerformClick()
        Assert.Equal(230, main.SplitContainer1.SplitterDistance)
        Assert.Equal(300, main.splitMenus.SplitterDistance)
        Assert.True(main.ToolStripContainer.TopToolStripPanel.ClientRectangle.Contains(main.tbrService.Bounds))
        main.mnuFile_Exit.PerformClick()
    End Sub

    ' Boss mode hides the lists and brings them back; the no-items placeholder stays off the
    ' listed items.
    <Fact>
    Public Sub BossMode_TwiceBringsTheItemsBack()
        Dim main = ShowMain(Sub(settings) settings.Gui.ShowBossButton = True)
        main.lvwItems.Items.Add("listed")
        main.mnuBoss.PerformClick()
        Assert.False(main.lvwItems.Visible)
        main.mnuBoss.PerformClick()
        Assert.True(main.lvwItems.Visible)
        Assert.False(Common.Gui.GraNoItemsVisible)
        main.mnuFile_Exit.PerformClick()
    End Sub

    ' On exit the pack metadata is written and the temporary downloads are removed.
    <Fact>
    Public Sub Exit_SavesMetadataAndCleansUp()
        Plugins.Handler.Scan()
        File.WriteAllText(Path.Combine(Common.Locations.Path.TemporaryDownloads, "x_th.jpg"), "x")
        File.WriteAllText(Common.Locations.File.UpdateInformation, "{}")

        Plugins.Handler.SaveMetadata()
        Common.Locations.Cleanup()

        Assert.Contains("7E1C2A55-0000-4000-8000-000000000001", File.ReadAllText(Common.Locations.File.PluginMetadataJson))
        Assert.False(Directory.Exists(Common.Locations.Path.TemporaryDownloads))
        Assert.False(File.Exists(Common.Locations.File.UpdateInformation))
    End Sub

End Class
