Imports VellaZa.Suite.Metro
Imports VellaZa.Suite.Metro.Forms
Imports VellaZa.Suite.Metro.Forms.Controls
Imports VellaZa.Suite.FileSystem.IO

''' <summary>
''' Shows a MetroForm with the themed controls and a Tabber, switches the theme's accent, and opens
''' the About, Log and Backup/Restore dialogs. Backup/Restore works on a folder of sample files in
''' the temp folder through the real 7z; after a restore the example extracts the prepared
''' Restore.afb back into that folder, as a host application does on its restart.
''' With --auto the window runs through each step by itself and closes after a few seconds.
''' </summary>
Module Program

    ''' <summary>
    ''' SwitchAccent cycles through these in order.
    ''' </summary>
    Private ReadOnly Accents As Color() = {Color.DeepSkyBlue, Color.MediumSeaGreen, Color.Crimson, Color.DarkOrange}
    ''' <summary>
    ''' Starts at 0, so the first switch moves to index 1, MediumSeaGreen, and not to the first
    ''' colour.
    ''' </summary>
    Private _accentIndex As Integer
    ''' <summary>
    ''' A fixed path under the temp folder, so its data and updates folders stay from one run to the
    ''' next.
    ''' </summary>
    Private ReadOnly WorkFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "MetroExample")
    Private _form As MetroForm
    ''' <summary>
    ''' Kept so SwitchAccent can recolour it, because its BackColor is copied once from the theme
    ''' when it is created.
    ''' </summary>
    Private _busy As MetroBusy

    Sub Main(args As String())
        Application.EnableVisualStyles()
        _form = BuildMainForm()
        If args.Contains("--auto") Then
            ' Five steps, run one per timer tick; the last closes the main window, which ends
            ' Application.Run.
            Dim steps As Action() = {AddressOf SwitchAccent, Sub() ShowDialogFor(New AboutMetroForm(AboutProxy())),
                                     Sub() ShowDialogFor(New LogMetroForm(LogProxy())), Sub() ShowDialogFor(New BackupRestoreMetroForm(BackupProxy())),
                                     Sub() _form.Close()}
            Dim index As Integer = 0
            ' With 1500 ms per tick, the five steps take about 7.5 seconds after the window is
            ' shown.
            Dim timer As New Timer() With {.Interval = 1500}
            AddHandler timer.Tick, Sub()
                                       ' Each tick first closes every form except the main one, so
                                       ' the modeless dialog opened on the previous tick is gone;
                                       ' ToArray copies the list because closing forms changes
                                       ' OpenForms.
                                       For Each f In Application.OpenForms.Cast(Of Form).Where(Function(o) o IsNot _form).ToArray() : f.Close() : Next
                                       Console.WriteLine("step " & (index + 1) & " of " & steps.Length)
                                       ' The step runs before the index moves on; once index
                                       ' reaches 5 the timer stops, so steps(5) is never read.
                                       steps(index)() : index += 1
                                       If index = steps.Length Then timer.Stop()
                                   End Sub
            ' Starting on Shown makes the first step fire 1.5 seconds after the window appears,
            ' not while it is still being built.
            AddHandler _form.Shown, Sub() timer.Start()
        End If
        Application.Run(_form)
    End Sub

    Private Function BuildMainForm() As MetroForm
        Dim form As New MetroForm() With {.Text = "metro example", .ClientSize = New Size(640, 400), .MinimumSize = New Size(400, 300), .StartPosition = FormStartPosition.CenterScreen}

        Dim tabber As New Tabber() With {.Location = New Point(1, 40), .Size = New Size(638, 36), .TabberOrientation = Tabber.TabberOrientations.Horizontal, .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right}
        Dim controlsPanel As New MetroPanel() With {.Name = "panControls", .Location = New Point(1, 80), .Size = New Size(638, 318), .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
        ' Same bounds as the controls panel but hidden; the Tabber decides which of the two panels
        ' is visible.
        Dim dialogsPanel As New MetroPanel() With {.Name = "panDialogs", .Location = controlsPanel.Location, .Size = controlsPanel.Size, .Anchor = controlsPanel.Anchor, .Visible = False}

        controlsPanel.Controls.Add(New MetroHeader() With {.Text = "Themed controls", .Location = New Point(20, 10), .Size = New Size(300, 30)})
        controlsPanel.Controls.Add(New MetroLabel() With {.Text = "Labels, check boxes and radio buttons follow the theme's accent and the window's activity.", .Location = New Point(20, 50), .Size = New Size(580, 36)})
        controlsPanel.Controls.Add(New MetroCheckBox() With {.Text = "A check box", .TextDescription = "with a description line", .Checked = True, .Location = New Point(20, 95), .Size = New Size(260, 40)})
        controlsPanel.Controls.Add(New MetroRadioButton() With {.Text = "First choice", .Checked = True, .Location = New Point(300, 95), .Size = New Size(200, 22)})
        controlsPanel.Controls.Add(New MetroRadioButton() With {.Text = "Second choice", .Location = New Point(300, 120), .Size = New Size(200, 22)})
        controlsPanel.Controls.Add(New MetroSeparator() With {.Location = New Point(20, 150), .Size = New Size(580, 10)})
        ' BackColor is read from ActiveTheme once, here, and is not updated by AnimateToAccent
        ' later.
        _busy = New MetroBusy() With {.Location = New Point(20, 175), .Size = New Size(130, 13), .ForeColor = Color.White, .BackColor = ActiveTheme.Colors.Accent, .InactiveSegmentColor = ActiveTheme.Colors.AccentDark}
        controlsPanel.Controls.Add(_busy)
        _busy.Start(True)
        controlsPanel.Controls.Add(NewButton("Switch accent", New Point(20, 210), AddressOf SwitchAccent))

        dialogsPanel.Controls.Add(New MetroHeader() With {.Text = "Dialogs", .Location = New Point(20, 10), .Size = New Size(300, 30)})
        dialogsPanel.Controls.Add(NewButton("About...", New Point(20, 60), Sub() ShowDialogFor(New AboutMetroForm(AboutProxy()))))
        dialogsPanel.Controls.Add(NewButton("Log...", New Point(20, 100), Sub() ShowDialogFor(New LogMetroForm(LogProxy()))))
        dialogsPanel.Controls.Add(NewButton("Backup / Restore...", New Point(20, 140), AddressOf ShowBackupRestore))

        form.Controls.Add(tabber)
        form.Controls.Add(controlsPanel)
        form.Controls.Add(dialogsPanel)
        ' PanelName must match a panel's Name, so these strings pair each tab with panControls and
        ' panDialogs.
        tabber.Tabs.Add(New Tabber.Tab() With {.Text = "controls", .PanelName = "panControls"})
        tabber.Tabs.Add(New Tabber.Tab() With {.Text = "dialogs", .PanelName = "panDialogs"})
        ' Selecting on Load, once the tabs and both panels are on the form, shows the controls
        ' panel and leaves the dialogs panel hidden.
        AddHandler form.Load, Sub() tabber.SelectedTab = tabber.Tabs(0)
        Return form
    End Function

    Private Function NewButton(text As String, location As Point, action As Action) As MetroButton
        Dim button As New MetroButton() With {.Text = text, .Location = location, .Size = New Size(150, 26)}
        ' The lambda adapts the parameterless Action to the Click handler's signature.
        AddHandler button.Click, Sub() action()
        Return button
    End Function

    ''' <summary>
    ''' Fades the accent of the active theme to the next colour; every subscribed control follows.
    ''' </summary>
    Private Sub SwitchAccent()
        ' Mod wraps the index round: from 3, (3 + 1) Mod 4 = 0 gives DeepSkyBlue again.
        _accentIndex = (_accentIndex + 1) Mod Accents.Length
        ActiveTheme.AnimateToAccent(Accents(_accentIndex), 30)
        ' Set directly because the busy bar's colour was copied at creation and does not follow
        ' the animated accent.
        _busy.BackColor = Accents(_accentIndex)
    End Sub

    ''' <summary>
    ''' Shown modeless with --auto (the timer closes it), modal otherwise.
    ''' </summary>
    Private Sub ShowDialogFor(dialog As Form)
        ' Reads the process command line itself rather than Main's args, so any caller gets the
        ' same choice without a parameter.
        If Environment.GetCommandLineArgs().Contains("--auto") Then dialog.Show(_form) Else dialog.ShowDialog(_form)
    End Sub

    Private Function AboutProxy() As AboutMetroForm.AppProxyAbout
        Dim proxy As New AboutMetroForm.AppProxyAbout() With {.AppName = "Metro Example", .MainForm = _form, .Title = "about metro example",
            .Version = "1.0.0", .ReleaseDate = New Date(2015, 3, 22), .ScrollText = "A short program that shows the VellaZa Metro library at work."}
        proxy.Links.Add(New AboutMetroForm.AboutLinkProxy("Project folder", "file://" & WorkFolder, "Opens the example's work folder"))
        Return proxy
    End Function

    Private Function LogProxy() As LogMetroForm.AppProxyLog
        Dim proxy As New LogMetroForm.AppProxyLog() With {.AppName = "Metro Example", .MainForm = _form}
        ' The timestamps are 3, 2 and 1 minutes before the call, so the entries run from oldest to
        ' newest.
        proxy.LogEntries.Add(New LogMetroForm.LogEntryProxy("Program started", LogMetroForm.LogEntryProxy.Levels.Information, "General", Date.Now.AddMinutes(-3)))
        proxy.LogEntries.Add(New LogMetroForm.LogEntryProxy("Accent switched", LogMetroForm.LogEntryProxy.Levels.Debug, "Theme", Date.Now.AddMinutes(-2)))
        proxy.LogEntries.Add(New LogMetroForm.LogEntryProxy("Backup folder prepared", LogMetroForm.LogEntryProxy.Levels.Warning, "Backup", Date.Now.AddMinutes(-1)))
        Return proxy
    End Function

    ''' <summary>
    ''' The sample data folder and the updates folder live in the temp folder. The archiver is 7z
    ''' from the PATH (7z.exe on Windows).
    ''' </summary>
    Private Function BackupProxy() As BackupRestoreMetroForm.AppProxyBackupRestore
        ' Called for every dialog, so the folders are created again if they were deleted;
        ' settings.txt is written only when missing, so a restored copy is not overwritten.
        Dim data As String = IO.Path.Combine(WorkFolder, "Data")
        IO.Directory.CreateDirectory(data)
        IO.Directory.CreateDirectory(IO.Path.Combine(WorkFolder, "Updates"))
        If Not IO.File.Exists(IO.Path.Combine(data, "settings.txt")) Then IO.File.WriteAllText(IO.Path.Combine(data, "settings.txt"), "accent=DeepSkyBlue" & Environment.NewLine)
        ' Tries each PATH folder in order and takes the first one that holds the 7z executable;
        ' with none, FirstOrDefault gives Nothing and the proxy gets "".
        Dim archiver As String = Environment.GetEnvironmentVariable("PATH").Split(IO.Path.PathSeparator).
            Select(Function(folder) IO.Path.Combine(folder, If(Environment.OSVersion.Platform = PlatformID.Win32NT, "7z.exe", "7z"))).FirstOrDefault(Function(path) IO.File.Exists(path))
        ' LocationsPathUpdates is the folder where the dialog leaves Restore.afb, which
        ' ShowBackupRestore looks for later.
        Dim proxy As New BackupRestoreMetroForm.AppProxyBackupRestore(If(archiver, "")) With {.ApplicationName = "Metro Example", .LocationsPathUpdates = IO.Path.Combine(WorkFolder, "Updates")}
        ' A single location, the Data folder, is all that backup and restore work on.
        proxy.Locations.Add(New BackupRestoreMetroForm.LocationPath("Settings", Nothing, "Data folder", "The example's sample data", data))
        Return proxy
    End Function

    ''' <summary>
    ''' After a restore the dialog has copied the backup to Updates\Restore.afb; the example then
    ''' extracts it into the work folder, as a host does when it restarts.
    ''' </summary>
    Private Sub ShowBackupRestore()
        ' The proxy is kept so its updates path and Archiver can be read after the dialog has
        ' closed.
        Dim proxy = BackupProxy()
        Using dialog As New BackupRestoreMetroForm(proxy)
            dialog.ShowDialog(_form)
        End Using
        Dim prepared As String = IO.Path.Combine(proxy.LocationsPathUpdates, "Restore.afb")
        ' No prepared file means the dialog did not prepare a restore, so there is nothing to
        ' extract.
        If Not File.Exists(prepared) Then Return
        ' Uses the same archiver that the dialog used, and extracts into the work folder.
        Dim archive As New File.Archive(proxy.Archiver) With {.Filename = prepared, .DecompressionDestination = WorkFolder}
        Dim restored As Boolean = archive.Decompress()
        ' Deleted whether or not extraction worked, so the next dialog session does not find and
        ' extract it again.
        IO.File.Delete(prepared)
        ' On failure, the archiver's standard output is shown as the reason.
        MessageBox.Show(If(restored, "The backup was restored into " & WorkFolder & ".", "The restore failed: " & archive.OutputStandardAsLine), "Restore")
    End Sub

End Module
