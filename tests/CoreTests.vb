Imports System.IO
Imports System.Text
Imports VellaZa.Suite.Core
Imports VellaZa.Suite.Core.AppFramework
Imports VellaZa.Suite.Core.AppFramework.Plugins
Imports VellaZa.Suite.Core.AppFramework.Settings
Imports VellaZa.Suite.Core.ExtensionMethods

''' <summary>
''' A plugin inside this test assembly, for the scan test (the assembly is copied into a Plugins folder).
''' </summary>
<Plugin("c0e7a1d2-0000-4000-8000-00000000c0de", "Core Tests Plugin")>
Public Class CoreTestsPlugin
    Implements IPlugin
    ''' <summary>
    ''' Returns OK without using any argument, so a scan that loads this assembly records a
    ''' successful initialisation.
    ''' </summary>
    Public Function Initialize(app As App, host As PluginHost, plugin As Plugin, settings As Object, reserved As Object) As PluginInitializationResults Implements IPlugin.Initialize
        Return PluginInitializationResults.OK
    End Function
    Public Sub ShuttingDown(sender As Object, e As EventArgs) Implements IPlugin.ShuttingDown
    End Sub
End Class

''' <summary>
''' One property has a default and one is zero by default; the settings test shows that saved values
''' replace both on load.
''' </summary>
Public Class CoreTestsSettings
    Public Property Greeting As String = "default"
    Public Property Count As Integer
End Class

Public Class CoreTests

    ''' <summary>
    ''' An App with a name of its own, so its data folder (~/.config/name) is new; removed afterwards.
    ''' </summary>
    Private Shared Sub WithApp(action As Action(Of App), Optional args As String() = Nothing, Optional expiry As Date? = Nothing, Optional token As String = Nothing)
        ' A new Guid per call makes the name unique, so each test starts with no saved data and
        ' cannot see another test's folder.
        Dim name As String = "CoreTests-" & Guid.NewGuid().ToString("N")
        ' Arguments default to {"nomutex"}; expiry and token go to the constructor, where the
        ' expiry and token tests show they decide State.
        Dim app As New App(name, name, If(args, {"nomutex"}), Nothing, Nothing, expiry, token)
        Try
            action(app)
        Finally
            ' Dispose and the folder removal are in Finally, so a failing assertion still deletes
            ' the data folder.
            app.Dispose()
            Dim folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), name)
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub ParametersReadSwitchesAndValues()
        Dim parameters As New Parameters({"nomutex", "-Portable", "delay=500", "name=a=b"})
        ' Names match regardless of case and a leading "-" is ignored, so "-Portable" counts as
        ' "portable".
        Assert.True(parameters.Contains("NOMUTEX"))
        Assert.True(parameters.Contains("portable"))
        Assert.True(parameters.DoesNotContain("nopgo"))
        ' A name=value argument yields its value; only the first "=" splits, so "name=a=b" gives
        ' "a=b".
        Assert.Equal("500", parameters.GetValue("delay", "0"))
        Assert.Equal("a=b", parameters.GetValue("name", ""))
        ' A bare switch has no value, so GetValue returns the default, exactly as for a missing
        ' name.
        Assert.Equal("7", parameters.GetValue("nomutex", "7"))
        Assert.Equal("7", parameters.GetValue("missing", "7"))
    End Sub

    <Fact>
    Public Sub ParametersDoesNotContainAnyOfTheNames()
        Dim parameters As New Parameters({"nosplash"})
        ' The array overload is True only when none of the names is present; "nosplash" is
        ' present, so it is False.
        Assert.False(parameters.DoesNotContain({"hidesplash", "nosplash"}))
        Assert.True(parameters.DoesNotContain({"hidesplash", "basicui"}))
        ' A Nothing argument array behaves as an empty one.
        Assert.True(New Parameters(Nothing).DoesNotContain("nomutex"))
    End Sub

    <Fact>
    Public Sub HashesGiveTheKnownDigests()
        Dim file = Path.GetTempFileName()
        ' ASCII encoding writes no preamble, so the file holds exactly the three bytes being
        ' hashed.
        IO.File.WriteAllText(file, "abc", Encoding.ASCII)
        Try
            ' Both hashes come back as lowercase hexadecimal with no separators.
            Assert.Equal("900150983cd24fb0d6963f7d28e17f72", Cryptography.Hashing.MD5Hash(file))
            Assert.Equal("ba7816bf8f01cfea414140de5dae2223b00361a396177a9cb410ff61f20015ad", Cryptography.Hashing.Sha256Hash(file))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub LoadAsImageLeavesTheFileUnlockedAndGivesNothingOnFailure()
        Dim file = Path.GetTempFileName()
        Using bitmap As New Bitmap(3, 2)
            bitmap.Save(file, Imaging.ImageFormat.Png)
        End Using
        Dim image = file.LoadAsImage()
        Assert.Equal(New Size(3, 2), image.Size)
        ' Deleting right after loading works only if LoadAsImage has released the file.
        IO.File.Delete(file)
        Assert.False(file.ExistsOnDisk())
        ' Loading a file that no longer exists gives Nothing rather than throwing.
        Assert.Null(file.LoadAsImage())
    End Sub

    <Fact>
    Public Sub CustomSettingsAreSavedAndLoadedBack()
        WithApp(Sub(first)
                    ' On a fresh app Initialize(Of T) gives a settings object holding the class
                    ' defaults.
                    Dim settings = first.Initialize(Of CoreTestsSettings)()
                    Assert.Equal("default", settings.Greeting)
                    settings.Greeting = "saved"
                    settings.Count = 3
                    ' Saving writes the values to disk so that a second App with the same name and
                    ' id can read them.
                    first.Settings.Save()

                    ' The same name and AppId lead to the same settings file, which is checked
                    ' below.
                    Dim second As New App(first.Settings.Application.Name, first.AppId, {"nomutex"})
                    Try
                        Dim loaded = second.Initialize(Of CoreTestsSettings)()
                        Assert.Equal("saved", loaded.Greeting)
                        Assert.Equal(3, loaded.Count)
                        Assert.Equal(first.Locations.File.Settings, second.Locations.File.Settings)
                    Finally
                        ' Only the second app is disposed here; WithApp disposes the first and
                        ' deletes the shared folder.
                        second.Dispose()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub PropertyListIsReadBackAfterSavingAsJson()
        Dim file = Path.GetTempFileName()
        Try
            Dim properties As New PropertyCollection
            ' After the JSON round trip, Item(Of T) must give back a List(Of String) holding the
            ' same strings in order.
            properties.Add("recent", New List(Of String) From {"a", "b"})
            VellaZa.Suite.FileSystem.IO.File.Serializer.SaveJson(properties, file)
            Dim loaded = VellaZa.Suite.FileSystem.IO.File.Serializer.LoadJson(Of PropertyCollection)(file)
            Assert.Equal({"a", "b"}, loaded.Item(Of List(Of String))("recent"))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub ExpiryCheckRefusesAPastDate()
        ' A past expiry puts the App into Expired straight from the constructor; a date a year
        ' ahead leaves it Uninitialised, as Initialize has not run.
        WithApp(Sub(app) Assert.Equal(App.States.Expired, app.State), expiry:=New Date(2020, 1, 1))
        WithApp(Sub(app) Assert.Equal(App.States.Uninitialised, app.State), expiry:=Date.Now.AddYears(1))
    End Sub

    <Fact>
    Public Sub PublicKeyTokenCheckRefusesAnUnsignedAssembly()
        ' A required public key token that the running assembly does not carry yields
        ' InvalidExecutable.
        WithApp(Sub(app) Assert.Equal(App.States.InvalidExecutable, app.State), token:="0123456789abcdef")
    End Sub

    <Fact>
    Public Sub PluginScanTakesOnlyMatchingFileNames()
        WithApp(Sub(app)
                    app.Settings.Application.EnablePlugins = ApplicationSettings.PluginModes.ScanInstantiateInitialize
                    Dim testAssembly = GetType(CoreTestsPlugin).Assembly.Location
                    ' The copies are made in AppPathsCreated, which the test relies on being
                    ' raised after the Plugins folder exists and before the scan.
                    AddHandler app.AppPathsCreated, Sub(sender, e)
                                                        IO.File.Copy(testAssembly, Path.Combine(app.Locations.Path.Plugins, "Plugin.CoreTests.dll"))
                                                        ' Same plugin Guid: taken as well, the scan would throw.
                                                        IO.File.Copy(testAssembly, Path.Combine(app.Locations.Path.Plugins, "Helper.CoreTests.dll"))
                                                    End Sub
                    app.Initialize()
                    ' Single fails unless exactly one plugin was found, so Helper.CoreTests.dll
                    ' must have been passed over.
                    Dim plugin = Assert.Single(app.Plugins.List)
                    Assert.Equal("Plugin.CoreTests.dll", Path.GetFileName(plugin.Path))
                    Assert.Equal("Core Tests Plugin", plugin.Name)
                    Assert.Equal(PluginInitializationResults.OK, plugin.InitializationResult)
                    ' The plugin can be found again from its IPlugin instance.
                    Assert.Same(plugin, app.Plugins.GetPluginByIPlugin(plugin.IPlugin))
                End Sub)
    End Sub

    ' A plugin update (.afu in Updates) is installed by Initialize: its file goes to every
    ' destination that the manifest lists, separated by "|".
    <Fact>
    Public Sub PluginUpdateReachesEachDestination()
        WithApp(Sub(app)
                    app.Settings.Application.EnablePlugins = ApplicationSettings.PluginModes.ScanInstantiateInitialize
                    AddHandler app.AppPathsCreated,
                        Sub(sender, e)
                            ' Stages an update: a readme plus a manifest naming it, whose
                            ' Destination lists two targets under %PATH_APPDATA% joined by "|".
                            Dim make As String = Directory.CreateDirectory(Path.Combine(app.Locations.Path.ApplicationData, "make")).FullName
                            IO.File.WriteAllText(Path.Combine(make, "readme.txt"), "new")
                            IO.File.WriteAllText(Path.Combine(make, "!AFDB.JSO"), "{""Name"": ""Readme"", ""Files"": [{""Name"": ""readme.txt"", ""Destination"": ""%PATH_APPDATA%/One/readme.txt|%PATH_APPDATA%/Two/readme.txt""}]}")
                            ' The package is compressed with the 7z command into the Updates
                            ' folder under an .afu name.
                            Dim archive As New VellaZa.Suite.FileSystem.IO.File.Archive("7z") With {.Filename = Path.Combine(app.Locations.Path.Updates, "Readme.afu")}
                            archive.Items.AddRange({Path.Combine(make, "!AFDB.JSO"), Path.Combine(make, "readme.txt")})
                            Assert.True(archive.Compress().Successful)
                            ' The archiver is otherwise Tools\7z.exe beside the program.
                            app.Locations.File.GetType().GetField("_archiver", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(app.Locations.File, "7z")
                        End Sub
                    ' Initialize installs the package; the readme must appear in both One and Two,
                    ' and the .afu must then be gone.
                    app.Initialize()
                    For Each folder In {"One", "Two"}
                        Assert.Equal("new", IO.File.ReadAllText(Path.Combine(app.Locations.Path.ApplicationData, folder, "readme.txt")))
                    Next
                    Assert.False(IO.File.Exists(Path.Combine(app.Locations.Path.Updates, "Readme.afu")))
                End Sub)
    End Sub

    ' Portable mode set after start moves the data folder beside the program.
    <Fact>
    Public Sub PortableModeSetLaterTakesEffect()
        WithApp(Sub(app)
                    app.Initialize()
                    ' Portable data is expected in a Settings folder beside the application.
                    Dim portableData As String = Path.Combine(app.Locations.Path.Application, "Settings")
                    Try
                        ' Setting IsPortable after Initialize must switch ApplicationData at once.
                        app.IsPortable = True
                        Assert.True(app.IsPortable)
                        Assert.Equal(portableData, app.Locations.Path.ApplicationData)
                    Finally
                        ' This folder lies beside the program, outside what WithApp deletes, so it
                        ' is removed here.
                        If Directory.Exists(portableData) Then Directory.Delete(portableData, True)
                    End Try
                End Sub)
    End Sub

    ' Minimising hides the main form to the tray only with HideToSystrayOnMinimise, and marks it
    ' as in the tray, so that a left click on the icon brings it back. The icon takes the menu
    ' given as ContextMenu.
    <Fact>
    Public Sub SystrayHidesAMinimisedFormOnlyWhenAsked()
        WithApp(Sub(app)
                    app.Initialize()
                    ' With RestartRequired set, Run ends by trying to restart, which the test
                    ' expects to throw NotSupportedException.
                    app.Settings.System.RestartRequired = True
                    app.Systray.Enabled = True
                    Dim menu As New ContextMenuStrip
                    app.Systray.ContextMenu = menu
                    ' Assigning ContextMenu hands the same strip to the NotifyIcon.
                    Assert.Same(menu, app.Systray.NotifyIcon.ContextMenuStrip)
                    app.Systray.HideToSystrayOnMinimise = True
                    Dim steps As New List(Of String)
                    Dim form As New Form
                    AddHandler form.Shown,
                        Sub()
                            ' With the option off, minimising must leave the form visible and not
                            ' in the tray, recorded as "True False".
                            app.Systray.HideToSystrayOnMinimise = False
                            form.WindowState = FormWindowState.Minimized
                            Application.DoEvents()
                            steps.Add(form.Visible & " " & app.Systray.IsMainWindowInSystray)
                            ' Without a window manager the form stays minimised; its Resize is raised again.
                            app.Systray.HideToSystrayOnMinimise = True
                            ' OnResize is protected, so reflection raises Resize again with the
                            ' option on; the form must then be hidden and in the tray, recorded as
                            ' "False True".
                            GetType(Form).GetMethod("OnResize", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(form, {EventArgs.Empty})
                            steps.Add(form.Visible & " " & app.Systray.IsMainWindowInSystray)
                            form.Close()
                        End Sub
                    ' Run shows the form, the Shown handler records both steps and closes it, and
                    ' Run then throws.
                    Assert.Throws(Of NotSupportedException)(Sub() app.Run(form))
                    Assert.Equal({"True False", "False True"}, steps)
                End Sub)
    End Sub

    ' Exit restarts (refused in tests): Mono's Application.Exit quits later tests.
    <Fact>
    Public Sub PortsListenWhileTheAppRuns()
        WithApp(Sub(app)
                    ' Private mode named after the AppId; PortListens probes a named pipe of that
                    ' same name.
                    app.Ports.Mode = Ports.Modes.Private
                    app.Ports.Name = app.AppId
                    app.Initialize()
                    app.Settings.System.RestartRequired = True
                    Dim whileRunning As Boolean
                    Dim form As New Form
                    AddHandler form.Shown, Sub() form.Close()
                    ' The probe runs in FormClosing, while Run is still active; once Run has
                    ' ended, the pipe must be gone.
                    AddHandler form.FormClosing, Sub() whileRunning = PortListens(app.AppId)
                    Assert.Throws(Of NotSupportedException)(Sub() app.Run(form))
                    Assert.True(whileRunning)
                    Assert.False(PortListens(app.AppId))
                End Sub)
    End Sub

    ''' <summary>
    ''' Tries to connect to a local named pipe for up to 2000 ms; any exception, including a
    ''' timeout, counts as not listening.
    ''' </summary>
    Private Shared Function PortListens(name As String) As Boolean
        Using client As New IO.Pipes.NamedPipeClientStream(name)
            Return Record.Exception(Sub() client.Connect(2000)) Is Nothing
        End Using
    End Function

    <Fact>
    Public Sub ThemeEntryAppliesToItsControl()
        ' The pool holds 13 entries, and exactly one of them is the Separator entry.
        Assert.Equal(13, Theming.BaseControls.ControlPool.List.Count)
        Dim entry = Theming.BaseControls.ControlPool.List.OfType(Of Theming.BaseControls.Custom.Separator)().Single()
        Assert.NotNull(entry.BaseImage)
        entry.CustomColor = Color.Red
        entry.BackColor = Color.Navy
        Using control = DirectCast(entry.CreateEditorInstance(New Size(200, 100)), VellaZa.Suite.Controls.Separator)
            ' Apply copies the entry's custom and back colours onto the editor instance, which is
            ' expected to be 100 wide.
            entry.Apply(control)
            Assert.Equal(Color.Red, control.SeparatorCustomColor)
            Assert.Equal(Color.Navy, control.BackColor)
            Assert.Equal(100, control.Width)
        End Using
    End Sub

    <Fact>
    Public Sub ColumnWidthsAreRememberedAcrossListViews()
        Dim columns As New ColumnSettings()
        ' Both lists carry the same list and column names, which lets the second list match what
        ' was recorded for the first.
        Dim makeList = Function()
                           Dim list As New System.Windows.Forms.ListView With {.Name = "lvwItems"}
                           list.Columns.Add(New ColumnHeader With {.Name = "colName", .Width = 100})
                           Return list
                       End Function
        Using first = makeList()
            ' Apply leaves the unknown list's width at 100; Update then records the changed width
            ' of 150.
            columns.Apply(first)
            first.Columns(0).Width = 150
            columns.Update(first)
        End Using
        Using second = makeList()
            columns.Apply(second)
            Assert.Equal(150, second.Columns(0).Width)
        End Using
    End Sub

    <Fact>
    Public Sub RegisteredFormGetsItsRecordedBoundsBack()
        WithApp(Sub(app)
                    app.Initialize()
                    Using form As New Form With {.Name = "frmTest", .StartPosition = FormStartPosition.Manual, .Location = New Point(10, 20), .Size = New Size(300, 200)}
                        app.Forms.Register(form, AppForms.RegisterFormOptions.Auto)
                        form.Show()
                        ' Bounds are changed after Show; closing the registered form records them.
                        form.Bounds = New Rectangle(40, 50, 320, 210)
                        form.Close()
                    End Using
                    ' The second form has the same Name and no location, so registration must
                    ' restore the recorded bounds exactly when it is shown.
                    Using form As New Form With {.Name = "frmTest", .Size = New Size(300, 200)}
                        app.Forms.Register(form, AppForms.RegisterFormOptions.Auto)
                        form.Show()
                        Assert.Equal(New Rectangle(40, 50, 320, 210), form.Bounds)
                        form.Close()
                    End Using
                End Sub)
    End Sub

    <Fact>
    Public Sub BackupLocationIsFoundByItemName()
        Dim backup As New BackupRestoreSettings(Nothing)
        ' A file location listing "Settings.jso" and "System.jso", added after a path location for
        ' Plugins.
        Dim files As New BackupRestoreSettings.LocationFile("Settings", Nothing, "Settings", "", "Settings.jso", "System.jso")
        backup.Locations.Add(New BackupRestoreSettings.LocationPath("Data", Nothing, "Plugins", "", "Plugins"))
        backup.Locations.Add(files)
        ' ContainsName matches a listed file name regardless of case and returns its location; a
        ' name that no location lists gives Nothing.
        Assert.Same(files, backup.ContainsName("SYSTEM.JSO"))
        Assert.Null(backup.ContainsName("Log.txt"))
    End Sub

End Class
