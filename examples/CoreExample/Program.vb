Imports VellaZa.Suite.Core.AppFramework
Imports VellaZa.Suite.Core.AppFramework.Settings
Imports VellaZa.Suite.Metro.Forms

''' <summary>
''' Runs a VellaZa.Suite.Core App end to end and reports each step on the console.
''' Parameters: portable (portable mode), autoclose=ms (closes the window by itself),
''' expiry=yyyy-MM-dd (an expiry date for App's check).
''' </summary>
Module Program

    ''' <summary>
    ''' The App that every step works on; Main creates it, and the event handlers, Report's callers,
    ''' PortListens and ShowLog all read it from here.
    ''' </summary>
    Private app As App
    Private mainForm As Form
    ''' <summary>
    ''' Stays Nothing until CreateMainForm runs, so Report writes only to the console and to lines
    ''' before the window exists.
    ''' </summary>
    Private output As TextBox

    ''' <summary>
    ''' The example's own settings, loaded by Initialize(Of ExampleSettings) and saved by Exit.
    ''' </summary>
    Public Class ExampleSettings
        Public Property Greeting As String = "Hello"
        ''' <summary>
        ''' Main adds one to RunCount on each run, and the App's exit saves it, so a second run
        ''' reports RunCount=1 as loaded.
        ''' </summary>
        Public Property RunCount As Integer
        Public Property LastParameters As String = ""
    End Class

    ''' <summary>
    ''' The order matters: the App's State is checked before anything is set up, the plugin mode and
    ''' AppPathsCreated handler are set before Initialize, custom paths and clean-ups before Run,
    ''' and the file checks only after Run returns.
    ''' </summary>
    Sub Main(args As String())
        Dim parameters As New VellaZa.Suite.Core.Parameters(args)
        Dim expiry As Date? = Nothing
        ' The invariant culture makes expiry=yyyy-MM-dd parse the same under any system locale; a
        ' value Date.Parse cannot read throws here, before the App exists.
        If parameters.Contains("expiry") Then expiry = Date.Parse(parameters.GetValue("expiry", ""), Globalization.CultureInfo.InvariantCulture)

        ' The expiry and single-instance checks behind State use these arguments, which is why
        ' State is read right after the constructor.
        app = New App("Core Example", "VellaZa.CoreExample", args, GetType(Forms.Splash), SplashImage(), expiry)
        ' The pipe name set here is the one PortListens connects to.
        app.Ports.Mode = Ports.Modes.Private
        app.Ports.Name = "VellaZa.CoreExample"
        Report($"Parameters: {String.Join(" ", args)} (portable: {parameters.Contains("portable")}, autoclose: {parameters.GetValue("autoclose", "-")})")

        If app.State = App.States.Expired Then
            ' Disposes before Environment.Exit, which ends the process with exit code 2 and does
            ' not come back here.
            Report($"Refused: the expiry date {expiry:yyyy-MM-dd} has passed (State = {app.State}).")
            app.Dispose()
            Environment.Exit(2)
        End If
        ' Where the platform's named mutexes span processes (Mono's do not), a second start sees
        ' the first one here.
        If app.State = App.States.AlreadyRunning Then
            ' Return ends Main with exit code 0; Initialize and Run are never reached for this
            ' second instance.
            Report($"Another instance is running (State = {app.State}).")
            app.Dispose()
            Return
        End If

        ' Set before Initialize, so the plugin loop below reports each plugin's
        ' InitializationResult.
        app.Settings.Application.EnablePlugins = ApplicationSettings.PluginModes.ScanInstantiateInitialize
        app.SplashStatus("Starting...")
        ' Registered before Initialize so that the folder creation it reports is seen; the handler
        ' also copies the plugin into the Plugins folder.
        AddHandler app.AppPathsCreated, AddressOf App_AppPathsCreated
        AddHandler app.ApplicationExit, Sub(sender, e) Report("ApplicationExit raised.")

        ' The settings are read from app.Locations.File.Settings, so the report below calls them
        ' loaded when that file exists and new otherwise.
        Dim settings = app.Initialize(Of ExampleSettings)(New Plugins.PluginHost())
        Report($"Paths: portable={app.IsPortable}, application data {app.Locations.Path.ApplicationData}")
        Report($"Settings: {app.Locations.File.Settings} {If(IO.File.Exists(app.Locations.File.Settings), "loaded", "new")}: RunCount={settings.RunCount}, LastParameters=""{settings.LastParameters}""")
        settings.RunCount += 1
        settings.LastParameters = String.Join(" ", args)
        Report($"Statistics: {app.Statistics.LaunchCount} launch(es) before this one, total {app.Statistics.TotalDuration}")
        For Each plugin In app.Plugins.List
            Report($"Plugin: {plugin.Name} ({IO.Path.GetFileName(plugin.Path)}) scanned, instantiated, initialised: {plugin.InitializationResult}")
        Next

        ' A folder of the application's own, created by Run and removed again at exit.
        Dim tempFolder As String = IO.Path.Combine(app.Locations.Path.ApplicationData, "Temp")
        ' Adding the folder under Custom makes Run create it, which raises AppPathsCreated with
        ' IncludesCustom; the Directory clean-up entry deletes it again at exit.
        app.Locations.Path.Custom.Add("Temp", tempFolder)
        app.Locations.CleanUps.Add(New LocationsSettings.CleanUpEntry(LocationsSettings.CleanUpEntry.CleanUpEntryTypes.Directory, tempFolder))

        app.Systray.Text = "Core Example"
        app.Systray.Image = SplashImage()
        app.Systray.Enabled = True
        ' The ?. keeps the report from throwing when no NotifyIcon was created.
        Report($"Systray: icon {If(app.Systray.NotifyIcon IsNot Nothing AndAlso app.Systray.NotifyIcon.Visible, "shown", "missing")} (""{app.Systray.NotifyIcon?.Text}"").")

        mainForm = CreateMainForm()
        ' Shown fires after Run has started the port, so a connection should succeed here, unlike
        ' the check after Run returns.
        AddHandler mainForm.Shown, Sub() Report($"Ports: {app.Ports.Name} listens while the App runs: {PortListens()}")
        app.Logging.Add("Main window created.", Logging.Levels.Debug, "Example")
        If parameters.Contains("autoclose") Then
            ' autoclose is in milliseconds; a value that CInt cannot convert throws here.
            Dim closeTimer As New Timer With {.Interval = CInt(parameters.GetValue("autoclose", "3000"))}
            AddHandler closeTimer.Tick, Sub()
                                            ' Stops first so that the window is closed only once,
                                            ' even if the timer would tick again.
                                            closeTimer.Stop()
                                            mainForm.Close()
                                        End Sub
            ' A second Shown handler: with autoclose=5000 the log window opens and the main form
            ' closes 5 seconds after the window first appears.
            AddHandler mainForm.Shown, Sub()
                                           ShowLog()
                                           closeTimer.Start()
                                       End Sub
        End If

        ' Blocks until mainForm closes; the lines after it see what the App's exit has saved,
        ' stopped and cleaned up.
        app.Run(mainForm)
        Report($"Ports: {app.Ports.Name} listens after Exit: {PortListens()}")

        ' Each value comes from the file system, not from the App, so it shows what actually
        ' reached the disk.
        Report($"Exit: settings saved {IO.File.Exists(app.Locations.File.Settings)}, statistics saved {IO.File.Exists(app.Locations.File.Statistics)} (launches {app.Statistics.LaunchCount}), log saved {IO.File.Exists(app.Locations.File.Log)}, plugin settings {IO.Directory.GetFiles(app.Locations.Path.PluginSettings).Length} file(s), clean-up removed Temp: {Not IO.Directory.Exists(tempFolder)}")
        app.Dispose()
    End Sub

    ''' <summary>
    ''' When the event is about the custom folders it only reports them; otherwise it copies the
    ''' example's plugin into the Plugins folder.
    ''' </summary>
    Private Sub App_AppPathsCreated(sender As Object, e As App.AppPathsCreatedEventArgs)
        If e.IncludesCustom Then
            Report($"Custom folders created: {String.Join(", ", e.Paths)}")
            Return
        End If
        ' Seeds the Plugins folder with the example's plugin, which was built beside the program.
        Dim source As String = IO.Path.Combine(Application.StartupPath, "Plugin.CoreExample.dll")
        ' Overwrite is True, so a rebuilt plugin replaces the copy from an earlier run; File.Copy
        ' throws if the DLL is missing beside the program.
        IO.File.Copy(source, IO.Path.Combine(app.Locations.Path.Plugins, "Plugin.CoreExample.dll"), True)
    End Sub

    ''' <summary>
    ''' Whether the App's Port, a named pipe that Run starts and Exit stops, takes a client.
    ''' </summary>
    Private Function PortListens() As Boolean
        ' Connect waits up to 2 seconds; a timeout or any other failure counts as not listening,
        ' and Using disposes the client on both paths.
        Using client As New IO.Pipes.NamedPipeClientStream(app.Ports.Name)
            Try
                client.Connect(2000)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Using
    End Function

    Private Function CreateMainForm() As Form
        Dim form As New Form With {.Name = "MainForm", .Text = "Core Example", .Size = New Size(640, 420)}
        output = New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill}
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34}
        Dim logButton As New Button With {.Text = "Log"}
        Dim exitButton As New Button With {.Text = "Exit"}
        AddHandler logButton.Click, Sub() ShowLog()
        AddHandler exitButton.Click, Sub() form.Close()
        buttons.Controls.AddRange({logButton, exitButton})
        form.Controls.Add(output)
        form.Controls.Add(buttons)
        ' Brings in every line reported before the form existed; later lines are appended by
        ' Report.
        output.Text = String.Join(Environment.NewLine, lines)
        Return form
    End Function

    ''' <summary>
    ''' The Metro Log window over the App's log entries.
    ''' </summary>
    Private Sub ShowLog()
        ' The proxy hands over the live Logging.Entries list, so the window shows whatever has
        ' been logged up to this point.
        Dim logForm As New LogMetroForm(New LogMetroForm.AppProxyLog With {.AppName = app.Settings.Application.Name, .MainForm = mainForm, .LogEntries = app.Logging.Entries})
        logForm.Show(mainForm)
        Report($"Log window shown with {app.Logging.Entries.Count} entries.")
    End Sub

    ''' <summary>
    ''' Collects every report so CreateMainForm can replay it into the text box.
    ''' </summary>
    Private ReadOnly lines As New List(Of String)

    Private Sub Report(text As String)
        Console.WriteLine(text)
        lines.Add(text)
        If output Is Nothing Then Return
        ' When Report is called off the UI thread, BeginInvoke queues the append on the text box's
        ' thread and returns at once.
        If output.InvokeRequired Then
            output.BeginInvoke(Sub() output.AppendText(Environment.NewLine & text))
        Else
            output.AppendText(Environment.NewLine & text)
        End If
    End Sub

    Private Function SplashImage() As Bitmap
        ' A 48×48 image with a 24-pixel circle at offset 12, which centres it (12 + 24 + 12 = 48).
        Dim image As New Bitmap(48, 48)
        Using g = Graphics.FromImage(image)
            g.Clear(Color.SteelBlue)
            g.FillEllipse(Brushes.White, 12, 12, 24, 24)
        End Using
        Return image
    End Function

End Module
