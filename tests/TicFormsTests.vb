Imports System.IO
Imports TIC.Main
Imports TIC.Main.Plugins

''' <summary>
''' The TIC windows written for the missing forms, each driven through its own code: the Viewer,
''' Log, Options, service settings, Plugin Manager, Dupe Checker and Premium Pack dialogs.
''' Settings and data files go to a temporary folder.
''' </summary>
<Collection("TICMain")>
Public Class TicFormsTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so the Guid (the "N" format has no hyphens) gives
    ''' every test its own empty folder, which Dispose deletes.
    ''' </summary>
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath, "tic-forms-" & Guid.NewGuid.ToString("N"))

    ' What the tests replace, put back afterwards for the other test classes.
    Private ReadOnly _settings As Types.Settings = Common.Settings.Main
    ''' <summary>
    ''' Field initialisers run before the constructor body, so these capture the real paths before
    ''' the constructor points them into the temporary folder; Dispose restores them in this order,
    ''' by index.
    ''' </summary>
    Private ReadOnly _files As String() = {Common.Locations.File.SettingsJson, Common.Locations.File.PluginMetadataJson, Common.Locations.File.PluginMetadataXml}
    Private ReadOnly _categories As List(Of Category) = Core.Categories.List
    Private ReadOnly _main As Forms.Main = Common.Forms.Main

    ''' <summary>
    ''' Runs before every test and gives each one fresh default settings whose files all go to the
    ''' temporary folder.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(_folder)
        Common.Settings.Main = New Types.Settings
        ' Saving stays on so that OK in the Options and service settings dialogs really writes the
        ' JSON files that the tests read back.
        Common.Settings.DoNotSave = False
        Common.Locations.File.SettingsJson = Path.Combine(_folder, "Settings.json")
        Common.Locations.File.PluginMetadataJson = Path.Combine(_folder, "Plugins.json")
        Common.Locations.File.PluginMetadataXml = Path.Combine(_folder, "Plugins.xml")
        ' The log is created only if none exists, so entries from other test classes stay; the Log
        ' test compares against the whole log, not just its own entries.
        If Common.Logging.Log Is Nothing Then Common.Logging.Initialise()
    End Sub

    ''' <summary>
    ''' Restores every shared value the tests replace; the categories and main window are swapped
    ''' out by the Dupe Checker and Options tests.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Common.Settings.Main = _settings
        Common.Locations.File.SettingsJson = _files(0)
        Common.Locations.File.PluginMetadataJson = _files(1)
        Common.Locations.File.PluginMetadataXml = _files(2)
        Core.Categories.List = _categories
        Common.Forms.Main = _main
        Directory.Delete(_folder, True)
    End Sub

    ''' <summary>A pack as the Handler lists it, with the given name and premium flag.</summary>
    Private Class TestPack
        Implements IPack
        ''' <summary>
        ''' Each pack gets a new Guid, so two packs added in one test never share a Guid.
        ''' </summary>
        Private ReadOnly _information As PackInformation
        Public Sub New(name As String, isPremium As Boolean)
            _information = New PackInformation With {.Name = name, .Guid = Guid.NewGuid.ToString, .IsPremium = isPremium}
        End Sub
        Public Sub Initialize(system As TicSystem, settings As Types.Settings) Implements IPack.Initialize
        End Sub
        Public Sub Dispose() Implements IPack.Dispose
        End Sub
        Public Function Information() As PackInformation Implements IPack.Information
            Return _information
        End Function
    End Class

    ''' <summary>
    ''' Puts the pack straight into the shared Handler list without a scan; every caller removes it
    ''' in a Finally so later tests don't see it. Version 1.2 is what the Plugin Manager shows as
    ''' "1.2".
    ''' </summary>
    Private Function AddPack(name As String, isPremium As Boolean) As Container
        Dim pack As New TestPack(name, isPremium)
        Dim container As New Container With {.IPack = pack, .Guid = pack.Information.Guid, .FileName = "Pack." & name & ".dll", .Version = New Version(1, 2)}
        Handler.List.Add(container)
        Return container
    End Function

    <Fact>
    Public Sub Viewer_ShowsTheItemsFullImageAndClears()
        ' The item's FullImage is shown, not its thumbnail or full address.
        Using viewer As New Forms.Viewer
            Dim image As New Bitmap(20, 10)
            viewer.Item = New Item("http://host/a_th.png", "http://host/a.png", "") With {.FullImage = image}
            Assert.Same(image, viewer.picViewer.Image)
            Assert.Equal(VellaZa.Suite.Controls.PictureBoxEx.ImagePositionFlags.FitToViewRatio, viewer.picViewer.ImagePosition)
            ' Nothing (View menu) keeps what is shown; Clear removes it.
            viewer.Item = Nothing
            Assert.Same(image, viewer.picViewer.Image)
            viewer.Clear()
            Assert.Null(viewer.picViewer.Image)
            Assert.Null(viewer.Item)
        End Using
    End Sub

    <Fact>
    Public Sub Viewer_ClosingResetsTheSharedViewerAndKeepsItsBounds()
        ' Not in a Using, since closing a shown non-modal form disposes it.
        Dim viewer As New Forms.Viewer
        Common.Forms.Viewer = viewer
        viewer.Show()
        ' The bounds are set after Show so that closing records them; only the 300 by 200 size is
        ' checked, not the position.
        viewer.Bounds = New Rectangle(30, 40, 300, 200)
        viewer.Close()
        Assert.Null(Common.Forms.Viewer)
        Assert.Equal(New Size(300, 200), Common.Settings.Main.Metrics.Viewer.Size)
    End Sub

    <Fact>
    Public Sub Log_ShowsExistingEntriesThenNewOnes()
        ' This entry is logged before the window exists, so the window must load earlier entries
        ' when it opens.
        Common.Logging.Add("before the window", Common.Logging.LogEntry.LogEntryType.Warning)
        Common.Forms.ShowLog()
        Dim log As Forms.Log = Common.Forms.Log
        Try
            Dim count As Integer = log.lvwLog.Items.Count
            Assert.Equal(Common.Logging.Log.Count, count)
            ' Column 2 of a row holds the message and column 1 the type name; the newest entry is
            ' the last row.
            Assert.Equal("before the window", log.lvwLog.Items(count - 1).SubItems(2).Text)
            ' Image 1 is the one used for a Warning entry.
            Assert.Equal(1, log.lvwLog.Items(count - 1).ImageIndex)
            Common.Logging.Add("while open", Common.Logging.LogEntry.LogEntryType.Error)
            ' Index count is one past the rows loaded at opening, so this row must be appended
            ' live while the window is open.
            Assert.Equal("while open", log.lvwLog.Items(count).SubItems(2).Text)
            Assert.Equal("Error", log.lvwLog.Items(count).SubItems(1).Text)
            Assert.True(Common.Settings.Main.Metrics.LogOpen)
        Finally
            ' The second call toggles the window closed.
            Common.Forms.ShowLog()
        End Try
        Assert.Null(Common.Forms.Log)
        Assert.False(Common.Settings.Main.Metrics.LogOpen)
    End Sub

    <Fact>
    Public Sub Options_OkSavesAndAppliesTheSettings()
        ' OK applies the settings to the main window, so a fresh one is needed; Dispose puts back
        ' the one from before.
        Common.Forms.Main = New Forms.Main
        Using options As New Forms.Options
            options.Show()
            ' The grid edits the live Startup object itself, so the next two assignments stand for
            ' edits made in the grid.
            Assert.Same(Common.Settings.Main.Startup, options.pgdSettings.SelectedObject)
            Common.Settings.Main.Gui.ShowBossButton = False
            Common.Settings.Main.Startup.CheckForUpdatesDayFrequency = 3
            ' Button2 is OK; it saves to Settings.json and applies the boss button setting to the
            ' menu.
            options.graFooter.Button2.PerformClick()
            Assert.Equal(DialogResult.OK, options.DialogResult)
        End Using
        Assert.False(Common.Forms.Main.mnuBoss.Available)
        Dim saved As String = File.ReadAllText(Common.Locations.File.SettingsJson)
        ' The pattern allows spaces around the colon, so indented JSON also matches.
        Assert.Matches("""CheckForUpdatesDayFrequency""\s*:\s*3", saved)
        Assert.Equal(3, Common.Settings.Main.Startup.CheckForUpdatesDayFrequency)
    End Sub

    <Fact>
    Public Sub Options_CancelPutsBackTheOpeningValues()
        ' Set before opening, so 7 is the value the dialog records and puts back on cancel.
        Common.Settings.Main.Startup.CheckForUpdatesDayFrequency = 7
        Using options As New Forms.Options
            options.Show()
            Common.Settings.Main.Startup.CheckForUpdatesDayFrequency = 1
            ' Button1 is Cancel.
            options.graFooter.Button1.PerformClick()
        End Using
        Assert.Equal(7, Common.Settings.Main.Startup.CheckForUpdatesDayFrequency)
        ' The folder starts empty, so no file means the cancel saved nothing.
        Assert.False(File.Exists(Common.Locations.File.SettingsJson))
    End Sub

    ''' <summary>The settings a service offers for editing.</summary>
    Public Class TestServiceSettings
        Inherits PluginSettings
        ''' <summary>
        ''' The base class keeps the path as SettingsFile, where OK saves the JSON.
        ''' </summary>
        Public Sub New(settingsFile As String)
            MyBase.New(settingsFile)
        End Sub
        ''' <summary>
        ''' Starts at 2, so the saved 5 and the restored 5 can only come from the edits.
        ''' </summary>
        Public Property TotalPages As Integer = 2
    End Class

    ''' <summary>A service with editable settings; only Information and Settings are used.</summary>
    Private Class TestService
        Implements IService
        Public ReadOnly ServiceSettings As TestServiceSettings
        Public Sub New(settingsFile As String)
            ServiceSettings = New TestServiceSettings(settingsFile)
        End Sub
        Public Sub Initialize(system As TicSystem, settings As Types.Settings) Implements IService.Initialize
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
        Public Function Information() As ServiceInformation Implements IService.Information
            Return New ServiceInformation With {.Name = "Test Service", .Guid = "test"}
        End Function
        Public Function SupportedFeatures() As ServiceFeatures Implements IService.SupportedFeatures
            Return Nothing
        End Function
        Public Function Options() As List(Of ToolStripItem) Implements IService.Options
            Return Nothing
        End Function
        Public Function Settings() As PluginSettings Implements IService.Settings
            Return ServiceSettings
        End Function
        Public Function GetItems() As List(Of Item) Implements IService.GetItems
            Return Nothing
        End Function
        Public Function GetItem(item As Item) As Item Implements IService.GetItem
            Return item
        End Function
    End Class

    <Fact>
    Public Sub PluginSettings_OkSavesToTheServiceSettingsFile_CancelRestores()
        Dim service As New TestService(Path.Combine(_folder, "test.jso"))
        Using dialog As New Forms.PluginSettings(service)
            dialog.Show()
            Assert.Same(service.ServiceSettings, dialog.pgdSettings.SelectedObject)
            service.ServiceSettings.TotalPages = 5
            dialog.graFooter.Button2.PerformClick()
        End Using
        ' OK wrote the edited value into the service's own settings file.
        Assert.Matches("""TotalPages""\s*:\s*5", File.ReadAllText(service.ServiceSettings.SettingsFile))

        Using dialog As New Forms.PluginSettings(service)
            dialog.Show()
            service.ServiceSettings.TotalPages = 9
            ' Closing without either button acts as a cancel, so 9 is dropped and 5 comes back.
            dialog.Close()
        End Using
        Assert.Equal(5, service.ServiceSettings.TotalPages)
    End Sub

    <Fact>
    Public Sub PluginManager_ListsPacksAndMarksOneForRemoval()
        ' The pack is removed in Finally even if an assertion fails, because Handler.List is
        ' shared.
        Dim container As Container = AddPack("Forms Test", True)
        Try
            Using manager As New Forms.PluginManager
                manager.Show()
                ' The row is found by its Tag; Single fails if the pack is listed twice or not at
                ' all.
                Dim row As ListViewItem = manager.lvwPacks.Items.Cast(Of ListViewItem).Single(Function(i) i.Tag Is container)
                ' The columns are name, version, premium flag as "Yes" and status.
                Assert.Equal({"Forms Test", "1.2", "Yes", "Installed"}, row.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
            End Using
            Forms.PluginManager.MarkForRemoval(container)
            Assert.True(container.IsMarkedForRemoval)
            ' The mark is in Plugins.json, which ClearUninstalled reads at the next start.
            container.IsMarkedForRemoval = False
            ' The flag is cleared in memory first, so finding it set again proves it was read back
            ' from Plugins.json in the temporary folder.
            Handler.LoadMetadata()
            Assert.True(container.IsMarkedForRemoval)
        Finally
            Handler.List.Remove(container)
        End Try
    End Sub

    <Fact>
    Public Sub PremiumPack_ListsThePremiumPacksOnly()
        Dim premium As Container = AddPack("Forms Premium", True)
        Dim free As Container = AddPack("Forms Free", False)
        Try
            ' The names come from the Handler list, filtered by each pack's IsPremium.
            Dim names As List(Of String) = Forms.PremiumPack.PremiumPackNames()
            Assert.Contains("Forms Premium", names)
            Assert.DoesNotContain("Forms Free", names)
        Finally
            Handler.List.Remove(premium)
            Handler.List.Remove(free)
        End Try
    End Sub

    <Fact>
    Public Sub DupeChecker_FindsFilesWithTheSameContentInEnabledCategories()
        Dim one As String = Directory.CreateDirectory(Path.Combine(_folder, "one")).FullName
        Dim two As String = Directory.CreateDirectory(Path.Combine(_folder, "two")).FullName
        Dim off As String = Directory.CreateDirectory(Path.Combine(_folder, "off")).FullName
        File.WriteAllText(Path.Combine(one, "a.png"), "same content")
        File.WriteAllText(Path.Combine(two, "b.png"), "same content")
        ' This file has the same 12-character length as "same content" but different bytes, so
        ' matching on size alone is not enough to pass.
        File.WriteAllText(Path.Combine(two, "c.png"), "same length!")
        File.WriteAllText(Path.Combine(two, "d.png"), "other")
        File.WriteAllText(Path.Combine(off, "e.png"), "same content")
        ' "Two again" names the folder of "Two" with a trailing separator, "Off" is disabled and
        ' "Missing" has no folder on disk; all three must drop out of the folder list.
        Core.Categories.List = New List(Of Category) From {
            New Category("One") With {.Directory = one},
            New Category("Two") With {.Directory = two},
            New Category("Two again") With {.Directory = two & Path.DirectorySeparatorChar},
            New Category("Off") With {.Directory = off, .IsEnabled = False},
            New Category("Missing") With {.Directory = Path.Combine(_folder, "missing")}}

        Dim folders As List(Of String) = Forms.DupeChecker.CategoryFolders()
        ' Only the enabled folders that exist remain, each once and in category order.
        Assert.Equal({one, two}, folders)
        Dim duplicates As List(Of List(Of String)) = Forms.DupeChecker.FindDuplicates(folders)
        ' Only a.png and b.png share content; e.png matches too but sits in the disabled folder,
        ' so exactly one group is expected.
        Dim dupeSet As List(Of String) = Assert.Single(duplicates)
        ' The order inside a group is not fixed, so the paths are sorted before comparing.
        Assert.Equal({Path.Combine(one, "a.png"), Path.Combine(two, "b.png")}, dupeSet.OrderBy(Function(f) f))
    End Sub

End Class
