Imports System.IO
Imports System.Net
Imports TIC.Main

''' <summary>
''' The Image Collector's backup and restore, About, Browser window, Help links
''' and crash reporting, each from its menu or dialog through TIC.Main's code, on a portable
''' program folder of its own. Archives go through the 7z stand-in, addresses to the xdg-open
''' stand-in (its log is read) and crash reports to the stand-in web server.
''' </summary>
<Collection("TICMain")>
Public Class AppJobsTests
    Implements IDisposable

    ''' <summary>
    ''' Each test object gets its own temporary program folder, named with a fresh GUID, so tests in
    ''' this class share no files; Dispose deletes the whole folder recursively.
    ''' </summary>
    Private ReadOnly _program As String = Path.Combine(Path.GetTempPath(), "tic-jobs-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The xdg-open program under stubs appends each address to this file once the constructor
    ''' points TIC_OPEN_LOG at it, and Opened polls it.
    ''' </summary>
    Private ReadOnly _opened As String = Path.Combine(_program, "opened.log")
    ''' <summary>
    ''' The archiver path, Forms.Main and PATH are shared process state, so their values are kept
    ''' here and put back in Dispose for the next test in the TICMain collection.
    ''' </summary>
    Private ReadOnly _archiver As String = Common.Locations.Tools.Archiver
    Private ReadOnly _main As Forms.Main = Common.Forms.Main
    Private ReadOnly _path As String = Environment.GetEnvironmentVariable("PATH")
    ''' <summary>
    ''' Four levels up from the test output folder, for example bin/Debug/net48, is where the stubs
    ''' folder sits; the archiver and xdg-open paths below also assume builds under bin/Debug/net48.
    ''' </summary>
    Private Shared ReadOnly Stubs As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs"))

    Public Sub New()
        ' Icons/General/star.png gives the icon backup something to copy; its three bytes are only
        ' file content for the restore test to find again.
        Directory.CreateDirectory(Path.Combine(_program, "Icons", "General"))
        Directory.CreateDirectory(Path.Combine(_program, "Plugins"))
        Directory.CreateDirectory(Path.Combine(_program, "Documentation"))
        File.WriteAllBytes(Path.Combine(_program, "Icons", "General", "star.png"), New Byte() {1, 2, 3})
        File.WriteAllText(Path.Combine(_program, "Documentation", "index.html"), "<html><title>Help</title></html>")
        File.WriteAllText(Path.Combine(_program, "Changelog.txt"), "5.0.0")
        ' The empty portable marker file is written before any location field is set, so it
        ' already exists when CheckPortableMode runs.
        File.WriteAllText(Path.Combine(_program, "portable_mode.txt"), "")
        ' All location fields point into the temporary folder before Logging.Initialise,
        ' CheckPortableMode and InitialiseApplicationData are called.
        Common.Locations.Path.Application = _program
        Common.Locations.Path.PortableDirectory = Path.Combine(_program, "Settings")
        Common.Locations.Path.ApplicationIcons = Path.Combine(_program, "Icons")
        Common.Locations.Path.ApplicationPlugins = Path.Combine(_program, "Plugins")
        Common.Locations.Path.ApplicationDocumentation = Path.Combine(_program, "Documentation")
        Common.Locations.File.PortableFile = Path.Combine(_program, "portable_mode.txt")
        Common.Logging.Initialise()
        Common.Locations.CheckPortableMode()
        Common.Locations.InitialiseApplicationData()
        ' The restore test leaves DoNotSave True. Resetting it here, and clearing Settings.Main
        ' before Load, makes each test start from settings loaded out of this folder.
        Common.Settings.DoNotSave = False
        Common.Settings.Main = Nothing
        Common.Settings.Load()
        Common.Locations.Tools.Archiver = Path.Combine(Stubs, "SevenZip", "bin", "Debug", "net48", "7z.exe")
        Environment.SetEnvironmentVariable("TIC_OPEN_LOG", _opened)
        ' The xdg-open folder goes in front of the saved PATH, so it is found before any other
        ' program of that name.
        Environment.SetEnvironmentVariable("PATH", Path.Combine(Stubs, "XdgOpen", "bin", "Debug", "net48") & Path.PathSeparator & _path)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A test may leave the Browser window open, so it is closed before the shared fields are
        ' restored and the folder is deleted.
        If Common.Forms.Browser IsNot Nothing Then Common.Forms.Browser.Close()
        Common.Forms.Main = _main
        Common.Locations.Tools.Archiver = _archiver
        Common.Settings.DoNotSave = False
        Environment.SetEnvironmentVariable("PATH", _path)
        Environment.SetEnvironmentVariable("TIC_OPEN_LOG", Nothing)
        Directory.Delete(_program, True)
    End Sub

    ''' <summary>
    ''' Answers the message boxes (and other dialogs) that open while the action runs by clicking
    ''' the named button; returns the captions seen.
    ''' </summary>
    Private Shared Function Answering(button As String, action As Action) As List(Of String)
        ' A WinForms timer ticks only while messages are pumped. Its ticks therefore fire inside
        ' the modal loops of the dialogs that action opens.
        Dim captions As New List(Of String)
        Using timer As New Timer With {.Interval = 100}
            ' Each tick clicks at most one button on one form, because of Exit For. Dialogs that
            ' follow one another are answered one per tick, and their captions are collected in
            ' that order.
            AddHandler timer.Tick, Sub()
                                       For Each form As Form In Application.OpenForms
                                           Dim target = FindButton(form, button)
                                           ' Only modal forms are clicked. A window opened with
                                           ' Show, such as the backup form with its own footer
                                           ' buttons, is left alone even when a button's text
                                           ' matches.
                                           If form.Modal AndAlso target IsNot Nothing Then
                                               captions.Add(form.Text)
                                               target.PerformClick()
                                               Exit For
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return captions
    End Function

    Private Shared Function FindButton(parent As Control, caption As String) As Button
        For Each child As Control In parent.Controls
            ' Ampersand mnemonic markers are removed, so a button shown as "&Yes" matches "Yes".
            ' The search is depth-first through nested containers.
            If TypeOf child Is Button AndAlso child.Text.Replace("&", "") = caption Then Return child
            Dim found = FindButton(child, caption)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Private Shared Sub ClickLink(link As LinkLabel)
        ' OnLinkClicked is protected. Invoking it by reflection with the first link raises
        ' LinkClicked as a mouse click would.
        GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
    End Sub

    ''' <summary>The addresses handed to xdg-open so far (each run appends its line).</summary>
    Private Function Opened(count As Integer) As String()
        ' xdg-open runs as a separate process, so the log is polled for up to 20 seconds. At the
        ' deadline it returns whatever lines exist, and a shortfall then fails the assertion
        ' instead of hanging the test.
        Dim deadline = DateTime.Now.AddSeconds(20)
        While DateTime.Now < deadline AndAlso (Not File.Exists(_opened) OrElse File.ReadAllLines(_opened).Length < count)
            Threading.Thread.Sleep(100)
        End While
        Return File.ReadAllLines(_opened)
    End Function

    ' Settings, categories and icons go into a 7z archive; the restore puts them back in the
    ' data folder, stops the settings from being saved and restarts the program (Application.Restart,
    ' which refuses here because the tests run in an application domain of their own).
    <Fact>
    Public Sub BackupRestore_BackupThenRestoreRestarts()
        ' The NotSupportedException expected from the restart depends on there being no entry
        ' assembly, so that precondition is checked first.
        Assert.Null(Reflection.Assembly.GetEntryAssembly())
        ' A thread count and a category are saved to disk so that, after the files are removed,
        ' the restore can be seen to bring them back.
        Common.Settings.Main.Network.DownloadThreads = 7
        Common.Settings.Save()
        Core.Categories.List = New List(Of Plugins.Category) From {New Plugins.Category("Wallpapers")}
        Core.Categories.Save()
        Dim archive = Path.Combine(_program, "backup.tbf")
        Dim icon = Path.Combine(Common.Locations.Path.ApplicationDataIcons, "General", "star.png")

        Using form As New Forms.BackupRestore With {.ShowInTaskbar = False}
            form.Show()
            form.chkBackup_Icons.Checked = True
            form.txtFile_File.Text = archive
            ' Button2 of the footer starts the job. Exactly one message box, captioned "Backup",
            ' is expected and answered with OK.
            Assert.Equal({"Backup"}, Answering("OK", Sub() form.graFooter.Button2.PerformClick()))
        End Using
        Assert.True(File.Exists(archive))
        ' The categories file and the icon are deleted and the settings file is emptied to "{}",
        ' so only the restore can make the later checks pass.
        File.Delete(Common.Locations.File.CategoriesJson)
        File.Delete(icon)
        File.WriteAllText(Common.Locations.File.SettingsJson, "{}")

        ' The form is kept in the shared Common.Forms.BackupRestore field because the IsDisposed
        ' check below reads that field.
        Common.Forms.BackupRestore = New Forms.BackupRestore With {.ShowInTaskbar = False}
        Common.Forms.BackupRestore.Show()
        Common.Forms.BackupRestore.radRestore.Checked = True
        Common.Forms.BackupRestore.txtFile_File.Text = archive
        Dim restart As Exception = Nothing
        ' The outer Answering clicks Yes on the confirmation and the inner one clicks OK.
        ' Record.Exception catches the restart's exception inside the outer action, so the outer
        ' timer is still disposed normally.
        Dim captions = Answering("Yes", Sub() restart = Record.Exception(Sub() Answering("OK", Sub() Common.Forms.BackupRestore.graFooter.Button2.PerformClick())))

        Assert.IsType(Of NotSupportedException)(restart)
        Assert.True(Common.Forms.BackupRestore.IsDisposed)
        Assert.True(Common.Settings.DoNotSave)
        Assert.True(File.Exists(icon))
        ' Categories and settings are reloaded from disk, so the assertions check the restored
        ' files and not state left in memory.
        Core.Categories.Load()
        Assert.Equal("Wallpapers", Assert.Single(Core.Categories.List).Name)
        Common.Settings.Load()
        Assert.Equal(7, Common.Settings.Main.Network.DownloadThreads)
    End Sub

    ' A restore from a file that is not there stops at a message and restores nothing.
    <Fact>
    Public Sub BackupRestore_MissingRestoreFile()
        Using form As New Forms.BackupRestore With {.ShowInTaskbar = False}
            form.Show()
            form.radRestore.Checked = True
            form.txtFile_File.Text = Path.Combine(_program, "none.tbf")
            Assert.Equal({"Restore"}, Answering("OK", Sub() form.graFooter.Button2.PerformClick()))
            ' DoNotSave still being False shows that the restore never reached the step that sets
            ' it.
            Assert.False(Common.Settings.DoNotSave)
        End Using
    End Sub

    ' The Categories dialog creates a folder given with %TICDRIVE% on the real drive.
    <Fact>
    Public Sub Categories_CreateFolderExpandsTicDrive()
        ' Core.Categories.List is shared, so the original list is kept and put back in Finally.
        Dim categories = Core.Categories.List
        ' With TicDrive as the root of the temporary folder, a root of C:\ and a folder of
        ' C:\Temp\tic-jobs-x\Wallpapers give the Directory value
        ' %TICDRIVE%Temp\tic-jobs-x\Wallpapers.
        Common.Locations.TicDrive = Path.GetPathRoot(_program)
        Dim folder = Path.Combine(_program, "Wallpapers")
        Dim category As New Plugins.Category("Wallpapers") With {.Group = "Pictures", .Directory = "%TICDRIVE%" & folder.Substring(Common.Locations.TicDrive.Length)}
        Core.Categories.List = New List(Of Plugins.Category) From {category}
        Try
            Using main As New Forms.Main, form As New Forms.Categories(category) With {.ShowInTaskbar = False}
                ' The dialog is given a fresh main form through the shared field; Dispose restores
                ' the original one.
                Common.Forms.Main = main
                form.Show()
                Assert.Equal({"Folder Created"}, Answering("OK", Sub() form.tbrCategories_CreateFolder.PerformClick()))
            End Using
            Assert.True(Directory.Exists(folder))
        Finally
            Core.Categories.List = categories
        End Try
    End Sub

    ' About shows the version (major.minor), each installed premium pack once, and opens its
    ' links.
    <Fact>
    Public Sub About_VersionPremiumPacksAndLinks()
        TicTestPack.IsPremium = True
        ' Two containers of the same pack are added so the test can check that the pack is named
        ' once and the second label stays empty.
        Plugins.Handler.List.Add(New Plugins.Container With {.IPack = New TicTestPack})
        Plugins.Handler.List.Add(New Plugins.Container With {.IPack = New TicTestPack})
        Using about As New Forms.About With {.ShowInTaskbar = False}
            about.Show()
            ' The handler is disposed and IsPremium is reset right after Show. The labels asserted
            ' below must therefore have been filled while the form was shown.
            Plugins.Handler.Dispose()
            TicTestPack.IsPremium = False
            Assert.Equal("5.0", about.labVersion.Text)
            Assert.Equal("Test Pack", about.labPremiumPack1.Text)
            Assert.Equal("", about.labPremiumPack2.Text)
            ClickLink(about.lnkLinks_TicWebsite)
            ClickLink(about.lnkPremiumPackInformation)
        End Using
        ' The two links start two xdg-open processes that may append in either order, so the lines
        ' are sorted before they are compared.
        Assert.Equal({"http://tic.software-author.example/", "http://tic.software-author.example/premium.php"}, Opened(2).OrderBy(Function(a) a))
    End Sub

    ' The documentation opens in the Browser window; bookmarks, Back, Forward and Home move
    ' between addresses; the change log goes to the same window, and asking for it again closes it.
    <Fact>
    Public Sub Browser_DocumentationBookmarksBackForwardHome()
        Dim main As New Forms.Main
        Common.Forms.Main = main
        ' The manual starts a new history, so Back is disabled at first.
        main.mnuHelp_Documentation_Manual.PerformClick()
        Dim browser = Common.Forms.Browser
        Assert.Equal(Common.Locations.File.Documentation, browser.tbrMain_Address.Text)
        Assert.False(browser.tbrMain_Back.Enabled)

        browser.tbrMain_Home_Forum.PerformClick()
        browser.tbrMain_Home_PremiumPacks.PerformClick()
        ' The history is documentation, forum, premium packs. Back goes to the forum, and a second
        ' Back returns to the start, where Back is disabled again.
        browser.tbrMain_Back.PerformClick()
        Assert.Equal("http://software.example/?id=theimagecollector&view=forum", browser.Url)
        browser.tbrMain_Back.PerformClick()
        Assert.Equal(Common.Locations.File.Documentation, browser.tbrMain_Address.Text)
        Assert.False(browser.tbrMain_Back.Enabled)
        browser.tbrMain_Forward.PerformClick()
        ' Navigating to a new address after Forward leaves Forward disabled.
        browser.tbrMain_Home_TheImageCollector.PerformClick()
        Assert.Equal("http://tic.example/", browser.tbrMain_Address.Text)
        Assert.False(browser.tbrMain_Forward.Enabled)
        ' PerformButtonClick presses the button part of the Home split button rather than opening
        ' its drop-down.
        browser.tbrMain_Home.PerformButtonClick()
        Assert.Equal(Common.Locations.File.Documentation, browser.Url)

        ' Asking for the change log while the Browser window is open reuses the same window.
        ' Asking again closes it and clears Common.Forms.Browser.
        main.mnuHelp_Documentation_Changes.PerformClick()
        Assert.Same(browser, Common.Forms.Browser)
        Assert.Equal(Path.Combine(_program, "Changelog.txt"), browser.Url)
        main.mnuHelp_Documentation_Changes.PerformClick()
        Assert.Null(Common.Forms.Browser)
        main.Dispose()
    End Sub

    ' The Help menu's on-the-web entries open their addresses in the system's browser.
    <Fact>
    Public Sub Help_OnTheWebEntriesOpenTheBrowser()
        Using main As New Forms.Main
            main.mnuHelp_OnTheWeb_TIC.PerformClick()
            main.mnuHelp_OnTheWeb_Plugins.PerformClick()
            main.mnuHelp_OnTheWeb_Account.PerformClick()
            main.mnuHelp_OnTheWeb_Forum.PerformClick()
            main.mnuHelp_OnTheWeb_Wiki.PerformClick()
        End Using
        ' Five menu entries give five log lines, sorted because separate processes may write them
        ' in any order.
        Assert.Equal({"http://software.example/?id=theimagecollector&view=forum", "http://software.example/?id=theimagecollector&view=wiki",
                      "http://tic.example/", "http://tic.example/account/", "http://tic.example/premium.php"}, Opened(5).OrderBy(Function(a) a))
    End Sub

    ' With the program's crash reporting set up, an exception escaping a UI event shows the
    ' report dialog; Send report posts it to pique.example through the proxy, where the stand-in
    ' server stores it.
    <Fact>
    Public Sub Pique_UnhandledUiExceptionIsReported()
        Dim data = Path.Combine(_program, "stub")
        ' The server's data folder lies inside the program folder, so stored reports are removed
        ' along with it in Dispose.
        Dim server As New StubServer.Server(LocalServer.FreePort(), Nothing, Nothing, data)
        Dim proxy = WebRequest.DefaultWebProxy
        server.Start()
        ' With the default proxy set to the local server, the report's request to pique.example
        ' reaches this server.
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & server.Port & "/")
        ' SetupPique is private, so it is invoked by reflection. It installs the two handlers that
        ' Finally removes again so that later tests' exceptions are not reported.
        GetType(Startup).GetMethod("SetupPique", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, Nothing)
        Try
            Using form As New Form With {.ShowInTaskbar = False}
                form.Show()
                AddHandler form.Resize, Sub() Throw New InvalidOperationException("Crash in a UI event")
                ' Widening the form raises Resize, whose handler throws. The error report dialog
                ' that follows is answered with Send report.
                Assert.Equal({"The Image Collector - Error Report"}, Answering("Send report", Sub() form.Width += 10))
            End Using
        Finally
            RemoveHandler Application.ThreadException, AddressOf Startup.ExceptionHandler.OnThreadException
            RemoveHandler AppDomain.CurrentDomain.UnhandledException, AddressOf Startup.ExceptionHandler.OnThreadExceptionAppDomain
            WebRequest.DefaultWebProxy = proxy
            server.Stop()
        End Try
        ' Assert.Single requires exactly one stored report, and its text must carry the
        ' exception's message and type.
        Dim report = File.ReadAllText(Assert.Single(Directory.GetFiles(Path.Combine(data, "reports"))))
        Assert.Contains("message: Crash in a UI event", report)
        Assert.Contains("exception: System.InvalidOperationException", report)
    End Sub

End Class
