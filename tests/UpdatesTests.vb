Imports System.IO
Imports System.Net
Imports System.Threading
Imports TIC.Main

''' <summary>
''' Updates and news (TIC.Main's Updates, Updater, News, Locations.InstallUpdates) against the stand-in
''' update server (stubs/StubServer) as the proxy, on a portable program folder of their own. The
''' program's dialogs are answered by a timer as a user would; a restart is never taken.
''' </summary>
<Collection("TICMain")>
Public Class UpdatesTests
    Implements IDisposable

    Private Const TestPackGuid As String = "7E1C2A55-0000-4000-8000-000000000001"
    Private ReadOnly _program As String = Path.Combine(Path.GetTempPath(), "tic-updates-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _updates As String = Path.Combine(_program, "server")
    Private ReadOnly _server As StubServer.Server
    Private ReadOnly _oldProxy As IWebProxy = WebRequest.DefaultWebProxy
    Private ReadOnly _oldContext As SynchronizationContext = SynchronizationContext.Current
    Private ReadOnly _oldMain As Forms.Main = Common.Forms.Main
    Private ReadOnly _oldArchiver As String = Common.Locations.Tools.Archiver
    Private ReadOnly _timer As New System.Windows.Forms.Timer With {.Interval = 100}
    Private _rows As List(Of String)
    Private ReadOnly _messages As New List(Of String)

    Public Sub New()
        For Each folder In {"Icons", "Plugins", "Documentation", "server", "pictures"}
            Directory.CreateDirectory(Path.Combine(_program, folder))
        Next
        File.WriteAllText(Path.Combine(_program, "Documentation", "version.txt"), "1.0.0")
        File.WriteAllText(Path.Combine(_program, "portable_mode.txt"), "")
        File.Copy(GetType(TicTestPack).Assembly.Location, Path.Combine(_program, "Plugins", "Pack.Baseline.dll"))
        Using picture As New Bitmap(16, 16)
            picture.Save(Path.Combine(_program, "pictures", "cat.png"), Imaging.ImageFormat.Png)
        End Using

        Common.Locations.Path.Application = _program
        Common.Locations.Path.PortableDirectory = Path.Combine(_program, "Settings")
        Common.Locations.Path.ApplicationIcons = Path.Combine(_program, "Icons")
        Common.Locations.Path.ApplicationPlugins = Path.Combine(_program, "Plugins")
        Common.Locations.Path.ApplicationDocumentation = Path.Combine(_program, "Documentation")
        Common.Locations.File.PortableFile = Path.Combine(_program, "portable_mode.txt")
        Common.Locations.Tools.Archiver = "7z"
        Common.Logging.Initialise()
        Common.Locations.CheckPortableMode()
        Common.Locations.InitialiseApplicationData()
        Common.Settings.DoNotSave = False
        Common.Settings.Main = New Types.Settings
        Core.PluginSystem.Initialize()
        Plugins.Handler.Scan()

        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext)
        Common.Forms.Main = New Forms.Main
        Assert.NotEqual(IntPtr.Zero, Common.Forms.Main.Handle)
        _server = New StubServer.Server(LocalServer.FreePort(), Path.Combine(_program, "pictures"), _updates, Path.Combine(_program, "stub"))
        _server.Start()
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & _server.Port & "/", True)
        AddHandler _timer.Tick, AddressOf AnswerDialogs
        _timer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
        _server.Stop()
        WebRequest.DefaultWebProxy = _oldProxy
        Common.Forms.Main.Dispose()
        Common.Forms.Main = _oldMain
        Common.Locations.Tools.Archiver = _oldArchiver
        SynchronizationContext.SetSynchronizationContext(_oldContext)
        Plugins.Handler.Dispose()
        Directory.Delete(_program, True)
    End Sub

    ''' <summary>
    ''' Closes message boxes (a question so closed is not answered Yes), notes the Updater's rows and
    ''' presses Update, and closes the Updater once its downloads are done.
    ''' </summary>
    Private Sub AnswerDialogs(sender As Object, e As EventArgs)
        For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType.Name = "MessageBoxForm").ToArray
            _messages.Add(box.Text)
            box.Close()
        Next
        Dim updater As Forms.Updater = Common.Forms.Updater
        If updater Is Nothing OrElse Not updater.Visible Then Exit Sub
        If _rows Is Nothing Then
            _rows = updater.lvwUpdates.Items.Cast(Of ListViewItem).Select(Function(row) row.Text & " " & row.SubItems(1).Text & " > " & row.SubItems(2).Text).ToList
            updater.graFooter.Button2.PerformClick()
        ElseIf updater.graFooter.Button2.Text = "Restart" Then
            updater.Close()
        End If
    End Sub

    ''' <summary>Pumps the UI thread until the update check has ended (its menu item is enabled again).</summary>
    Private Shared Sub WaitForCheck()
        Dim deadline As Date = Date.Now.AddSeconds(30)
        Do Until Common.Forms.Main.mnuHelp_CheckForUpdates.Enabled OrElse Date.Now > deadline
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Assert.True(Common.Forms.Main.mnuHelp_CheckForUpdates.Enabled, "the update check did not end")
    End Sub

    ''' <summary>An update file on the server: a 7z archive of the folder, made as the maker does.</summary>
    Private Sub ServeArchive(fileName As String, folder As String, ParamArray files As String())
        Dim source As String = Path.Combine(_program, "make", fileName, folder)
        For Each name In files
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(source, name)))
            File.WriteAllText(Path.Combine(source, name), Path.GetFileNameWithoutExtension(fileName).Split("_"c)(1))
        Next
        Dim archive As New VellaZa.Suite.FileSystem.IO.File.Archive("7z") With {.Filename = Path.Combine(_updates, fileName)}
        archive.Items.Add(source)
        Assert.True(archive.Compress().Successful)
    End Sub

    ' Help > Check for Updates offers what is newer than the local documentation and packs (and
    ' new items), shows the news; the Updater downloads them over https into Updates with their MD5 checked;
    ' the next start installs them with 7z; the News dialog marks the news read.
    <Fact>
    Public Sub CheckForUpdates_DownloadsAndNextStartInstalls()
        ServeArchive("documentation_0.9.0.t7z", "Documentation", "version.txt")
        ServeArchive("documentation_1.5.0.t7z", "Documentation", "version.txt", "index.html")
        ServeArchive("data_1.0.0.0.t7z", "Data", "cat.png")
        ServeArchive("Pack.Test_9.0.0.0.t7z", "Pack", "Pack.Test.dll")
        File.WriteAllText(Path.Combine(_updates, "Pack.Test_9.0.0.0.t7z.guid"), TestPackGuid)
        File.WriteAllText(Path.Combine(_updates, "news.txt"), "Version 1.5 of the manual.")
        ' The stand-in logs a plain proxied request with its whole address, one through https by its path.
        Dim requests As New StringWriter, output As TextWriter = Console.Out
        Console.SetOut(TextWriter.Synchronized(requests))

        Common.Forms.Main.mnuHelp_CheckForUpdates.PerformClick()
        WaitForCheck()
        Console.SetOut(output)
        Assert.Contains("GET /downloads/updates/TheImageCollector/data_1.0.0.0.t7z 200", requests.ToString)

        Dim packVersion As String = GetType(TicTestPack).Assembly.GetName.Version.ToString
        Assert.Equal({"documentation 1.0.0 > 1.5.0", "Pack.Test " & packVersion & " > 9.0.0.0", "data - > 1.0.0.0"}, _rows)
        Assert.Equal({"Updater"}, _messages)
        Assert.Equal({"Pack.Test_9.0.0.0.t7z", "data_1.0.0.0.t7z", "documentation_1.5.0.t7z"},
                     Directory.GetFiles(Common.Locations.Path.ApplicationUpdates).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal))
        Assert.True(Common.Forms.Main.tssNews.Available)
        Assert.Equal("Version 1.5 of the manual.", Common.Settings.Main.Gui.LatestNews)

        Using news As New Forms.News
            news.Show()
            Assert.Equal("Version 1.5 of the manual.", news.rtbNews.Text.Trim)
            news.graFooter.Button1.PerformClick()
        End Using
        Assert.True(Common.Settings.Main.Gui.LatestNewsHasBeenRead)
        Assert.False(Common.Forms.Main.tssNews.Available)

        Common.Locations.InstallUpdates()

        Dim data As String = Common.Locations.Path.ApplicationData
        Assert.Equal("1.5.0", File.ReadAllText(Path.Combine(data, "Documentation", "version.txt")))
        Assert.True(File.Exists(Path.Combine(data, "Documentation", "index.html")))
        Assert.True(File.Exists(Path.Combine(data, "cat.png")))
        Assert.True(File.Exists(Path.Combine(data, "Plugins", "Pack.Test.dll")))
        Assert.Empty(Directory.GetFiles(Common.Locations.Path.ApplicationUpdates))
        Assert.Equal("Plugins Installed/Updated", _messages.Last)
    End Sub

    ' A download whose MD5 differs from the update information is marked corrupted and removed.
    <Fact>
    Public Sub Updater_RefusesMd5Mismatch()
        ServeArchive("icons_2.0.0.0.t7z", "Icons", "dog.png")
        Dim item As New Updates.UpdateItem With {.Name = "icons", .NewVersion = New Version(2, 0, 0, 0), .Group = "Icons",
                                                 .File = "icons_2.0.0.0.t7z", .RealFilename = "", .Md5 = "00000000000000000000000000000000"}
        Using updater As New Forms.Updater(New List(Of Updates.UpdateItem) From {item}, New Updates.UpdateInformation)
            updater.Show()
            updater.graFooter.Button2.PerformClick()
            Dim deadline As Date = Date.Now.AddSeconds(30)
            Do While item.Status <> "Corrupted download." AndAlso Date.Now < deadline
                Application.DoEvents()
                Thread.Sleep(20)
            Loop
            Assert.Equal("Corrupted download.", updater.lvwUpdates.Items(0).SubItems(4).Text)
        End Using
        Assert.Empty(Directory.GetFiles(Common.Locations.Path.ApplicationUpdates))
        Assert.Empty(_messages)
    End Sub

    ' The automatic check runs only when the last one is N days old, and stamps its date.
    <Fact>
    Public Sub StartupUpdateCheck_RunsAfterTheSetNumberOfDays()
        Common.Settings.Main.Startup.CheckForUpdatesDayFrequency = 7
        Common.Settings.Main.Network.LastAutoUpdateCheck = Date.Now.AddDays(-6)
        Updates.Update.StartupUpdateCheck()
        Assert.True(Common.Forms.Main.mnuHelp_CheckForUpdates.Enabled)

        Common.Settings.Main.Network.LastAutoUpdateCheck = Date.Now.AddDays(-7)
        Common.Settings.Main.Gui.LatestNews = "News from the stand-in update server."
        Common.Settings.Main.Gui.LatestNewsHasBeenRead = False
        Updates.Update.StartupUpdateCheck()
        Assert.False(Common.Forms.Main.mnuHelp_CheckForUpdates.Enabled)
        WaitForCheck()

        Assert.True(Common.Settings.Main.Network.LastAutoUpdateCheck.Value > Date.Now.AddMinutes(-1))
        ' The same news, still unread, keeps its indicator.
        Assert.True(Common.Forms.Main.tssNews.Available)
        Assert.Empty(_messages)
    End Sub

End Class
