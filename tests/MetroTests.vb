Imports System.IO
Imports System.Reflection
Imports VellaZa.Suite.Metro
Imports VellaZa.Suite.Metro.Forms
Imports MetroControls = VellaZa.Suite.Metro.Forms.Controls
Imports FS = VellaZa.Suite.FileSystem.IO

''' <summary>
''' VellaZa.Suite.Metro: theme subscriptions, the MetroForm shell and the three dialogs.
''' Runs under Xvfb; the backup test needs 7z on the PATH (p7zip-full).
''' </summary>
Public Class MetroTests

    ''' <summary>
    ''' Raises the window's activation as the system does; Xvfb has no window manager to do it.
    ''' </summary>
    Private Class ProbeForm
        Inherits MetroForm
        ''' <summary>
        ''' Calls the protected activation handlers directly. The activity test depends on MetroForm
        ''' passing these calls on to its controls.
        ''' </summary>
        Public Sub SetActivation(active As Boolean)
            If active Then OnActivated(EventArgs.Empty) Else OnDeactivate(EventArgs.Empty)
        End Sub
    End Class

    Private Class HoverCheckBox
        Inherits MetroControls.MetroCheckBox
        ''' <summary>
        ''' Raises the protected mouse enter and leave handlers, so the hover state changes without
        ''' a real pointer.
        ''' </summary>
        Public Sub Hover(inside As Boolean)
            If inside Then OnMouseEnter(EventArgs.Empty) Else OnMouseLeave(EventArgs.Empty)
        End Sub
    End Class

    Private Class CountingSubscriber
        ''' <summary>
        ''' The subscription is built with this object as its argument. WithEvents with the Handles
        ''' clause below hooks PropertyChanged as soon as the field is assigned, so no AddHandler is
        ''' needed.
        ''' </summary>
        Public WithEvents Subscription As New MetroBackend.Subscription(Me)
        Public Count As Integer
        Private Sub Subscription_PropertyChanged(e As MetroBackend.PropertyChangedEventArgs) Handles Subscription.PropertyChanged
            Count += 1
        End Sub
    End Class

    ''' <summary>
    ''' Reads an instance property by name, public or not, to reach controls the forms expose only
    ''' that way, such as lvwCategories. A missing name ends in NullReferenceException, and a value
    ''' that is not a T ends in InvalidCastException.
    ''' </summary>
    Private Shared Function Member(Of T)(owner As Object, name As String) As T
        Return DirectCast(owner.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(owner), T)
    End Function

    ''' <summary>
    ''' Pumps messages until the condition holds or the time runs out.
    ''' </summary>
    Private Shared Function WaitFor(condition As Func(Of Boolean), seconds As Integer) As Boolean
        ' The test comes after the body, so the condition is checked at least once even for zero
        ' seconds. With a condition that is always False, the call becomes a message-pumping pause
        ' of the given length.
        Dim until As Date = Date.Now.AddSeconds(seconds)
        Do
            Try
                If condition() Then Return True
            Catch ex As InvalidOperationException
                ' A worker thread opened or closed a form while the condition read Application.OpenForms.
            End Try
            ' DoEvents runs the form's queue, so posted BeginInvoke calls and paints happen while
            ' the test thread waits. The 20 ms sleep keeps the loop from spinning.
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop While Date.Now < until
        Return False
    End Function

    ''' <summary>
    ''' The dialog reports on a worker thread through a message box; this closes the one open.
    ''' </summary>
    Private Shared Function CloseMessageBox(owner As Form) As String
        Dim box As Form = Nothing
        ' The lambda sets box as a side effect, so once the wait succeeds box holds the form that
        ' was found. Sixty seconds leaves room for the archive work that comes before the box.
        Assert.True(WaitFor(Function()
                                ' Matches any form whose type name contains MessageBox, other than
                                ' the dialog that owns it.
                                box = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f IsNot owner AndAlso f.GetType().Name.Contains("MessageBox"))
                                Return box IsNot Nothing
                            End Function, 60), "no message box appeared")
        ' The caption is read before the box closes, because the caption is what the callers
        ' check.
        Dim text As String = box.Text
        ' BeginInvoke runs Close on the thread that owns the box, which can be the worker that
        ' showed it, rather than on the test thread.
        box.BeginInvoke(New Action(AddressOf box.Close))
        Assert.True(WaitFor(Function() Not Application.OpenForms.Cast(Of Form).Contains(box), 10))
        Return text
    End Function

    <Fact>
    Public Sub AccentChangeNotifiesSubscriptionsUntilRemoved()
        Dim kept As New CountingSubscriber(), removed As New CountingSubscriber()
        ' A disposed label is no longer notified.
        Dim label As New MetroControls.MetroLabel(), labelNotified As Integer
        ' Hooked before Dispose, so any notification after disposal would be counted.
        AddHandler Member(Of MetroBackend.Subscription)(label, "Subscription").PropertyChanged, Sub(e) labelNotified += 1
        label.Dispose()
        MetroBackend.AddSubscription(kept.Subscription)
        MetroBackend.AddSubscription(removed.Subscription)
        ' Removing a subscription twice, and removing Nothing, must not throw. Otherwise the test
        ' fails here.
        MetroBackend.RemoveSubscription(removed.Subscription)
        MetroBackend.RemoveSubscription(removed.Subscription)
        MetroBackend.RemoveSubscription(Nothing)
        ' ActiveTheme is shared by every test in the process, so the accent is saved here and put
        ' back in Finally.
        Dim before As Color = MetroBackend.ActiveTheme.Colors.Accent
        Try
            MetroBackend.ActiveTheme.Colors.Accent = Color.Crimson
            ' One change gives exactly one notification, because kept was added once.
            Assert.Equal(1, kept.Count)
            Assert.Equal(0, removed.Count)
            Assert.Equal(0, labelNotified)
            Assert.Equal(Color.Crimson, MetroBackend.ActiveTheme.Colors.Accent)
        Finally
            ' Kept is removed before the accent is restored, so the shared backend keeps no
            ' subscriber from a finished test.
            MetroBackend.RemoveSubscription(kept.Subscription)
            MetroBackend.ActiveTheme.Colors.Accent = before
        End Try
    End Sub

    <Fact>
    Public Sub DefaultThemeHasARealAccentOffWindows()
        ' The accent animation starts from the current accent and refuses Color.Empty.
        Assert.NotEqual(Color.Empty, MetroBackend.ActiveTheme.Colors.Accent)
        ' Holds only where IsWindowsVistaOrAbove is False, which is the host this test is about.
        Assert.False(Utility.OperatingSystem.IsWindowsVistaOrAbove.Value)
    End Sub

    <Fact>
    Public Sub WindowActivityReachesControlsOnTheForm()
        Using form As New ProbeForm() With {.ShowInTaskbar = False}
            Dim separator As New MetroControls.MetroSeparator()
            Dim changes As New List(Of Boolean)
            AddHandler separator.WindowActivityChanged, Sub(sender, e) changes.Add(e.IsActive)
            form.Controls.Add(separator)
            ' Show followed by DoEvents lets the window finish creating before activation is
            ' raised by hand.
            form.Show()
            Application.DoEvents()
            form.SetActivation(True)
            Assert.True(form.IsActive)
            Assert.True(separator.IsFormActive)
            form.SetActivation(False)
            Assert.False(separator.IsFormActive)
            ' Each change raises WindowActivityChanged once, in order: True on activation, then
            ' False.
            Assert.Equal({True, False}, changes.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ActivateControlByNameShowsThatPanelAndHidesThePrevious()
        Using form As New MetroForm() With {.ShowInTaskbar = False}
            ' Second starts hidden, so its Visible being True later shows that the call set it.
            Dim first As New Panel() With {.Name = "panFirst"}, second As New Panel() With {.Name = "panSecond", .Visible = False}
            Dim holder As New Panel()
            holder.Controls.AddRange({first, second})
            form.Controls.Add(holder)
            form.Show()
            form.ActivateControlByName("panFirst")
            form.ActivateControlByName("panSecond")
            Assert.False(first.Visible)
            Assert.True(second.Visible)
            ' An unknown name leaves the panel shown last visible rather than hiding it.
            form.ActivateControlByName("panMissing")
            Assert.True(second.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub TabberSkipsUnavailableTabsLeavesAnUnsetWatermarkOffsetAndCanBeCleared()
        Using form As New ProbeForm() With {.ShowInTaskbar = False}
            Dim tabber As New MetroControls.Tabber()
            For Each name In {"a", "b", "c", "d"}
                tabber.Tabs.Add(New MetroControls.Tabber.Tab() With {.Text = name})
            Next
            form.Controls.Add(tabber)
            form.Show()
            ' With b disabled and c hidden, stepping back from d must skip both and land on a, at
            ' index 0.
            tabber.Tabs(1).IsEnabled = False
            tabber.Tabs(2).IsVisible = False
            tabber.SelectedTab = tabber.Tabs(3)
            tabber.SelectPreviousTab()
            Assert.Same(tabber.Tabs(0), tabber.SelectedTab)
            ' A tab's offset reaches the form unless it holds Tabber's not-set markers.
            tabber.Tabs(0).WatermarkImageOffset = New Point(7, 8)
            tabber.Tabs(3).WatermarkImageOffset = New Point(-9549, -9829)
            tabber.SelectedTab = tabber.Tabs(0)
            Assert.Equal(New Point(7, 8), form.WatermarkImageOffset)
            ' Selecting d, whose offset holds the markers, leaves a's (7, 8) on the form rather
            ' than copying the markers.
            tabber.SelectedTab = tabber.Tabs(3)
            Assert.Equal(New Point(7, 8), form.WatermarkImageOffset)
            ' Nothing is accepted as a selection and reads back as Nothing.
            tabber.SelectedTab = Nothing
            Assert.Null(tabber.SelectedTab)
        End Using
    End Sub

    <Fact>
    Public Sub CheckBoxPaintsAfterAHoverAndAnAccentChange()
        Dim before As Color = MetroBackend.ActiveTheme.Colors.Accent
        Using form As New ProbeForm() With {.ShowInTaskbar = False}, box As New HoverCheckBox() With {.Text = "x"}, picture As New Bitmap(100, 30)
            form.Controls.Add(box)
            form.Show()
            box.Hover(True)
            ' A condition that is always False only pumps messages for a second, so work queued by
            ' the hover can run.
            WaitFor(Function() False, 1)
            box.Hover(False)
            WaitFor(Function() False, 1)
            Try
                MetroBackend.ActiveTheme.Colors.Accent = Color.Crimson
                ' No pixel is checked. The test passes as long as painting after a hover and an
                ' accent change throws nothing.
                box.DrawToBitmap(picture, New Rectangle(0, 0, 100, 30))
            Finally
                MetroBackend.ActiveTheme.Colors.Accent = before
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ToolStripRendererLeavesDropDownAndLabelBackgroundsAlone()
        Using strip As New ToolStrip() With {.Renderer = New Themes.Renderers.MetroToolStripRender()}, picture As New Bitmap(40, 20)
            Dim button As New ToolStripDropDownButton("x"), label As New ToolStripLabel("x")
            strip.Items.AddRange({button, label})
            Using g = Graphics.FromImage(picture)
                ' The bitmap starts white, so any background drawn by either call would change the
                ' sampled pixel.
                g.Clear(Color.White)
                strip.Renderer.DrawDropDownButtonBackground(New ToolStripItemRenderEventArgs(g, button))
                strip.Renderer.DrawLabelBackground(New ToolStripItemRenderEventArgs(g, label))
            End Using
            Assert.Equal(Color.White.ToArgb, picture.GetPixel(5, 5).ToArgb)
        End Using
    End Sub

    <Fact>
    Public Sub LogSavesTheCurrentCategoryOrAllToTheClipboard()
        Dim proxy As New LogMetroForm.AppProxyLog() With {.AppName = "Probe"}
        proxy.LogEntries.Add(New LogMetroForm.LogEntryProxy("disk full", LogMetroForm.LogEntryProxy.Levels.Warning, "Backup", New Date(2015, 3, 1, 10, 0, 0)))
        proxy.LogEntries.Add(New LogMetroForm.LogEntryProxy("accent set", LogMetroForm.LogEntryProxy.Levels.Debug, "Theme", New Date(2015, 3, 1, 11, 0, 0)))
        Using form As New LogMetroForm(proxy) With {.ShowInTaskbar = False}
            form.Show()
            Application.DoEvents()
            ' The SAVE caption button sits left of a spacer and the close button.
            Assert.Contains(form.WindowButtonsCollection.Buttons, Function(b) b.Text = " SAVE ")

            Dim categories = Member(Of ListView)(form, "lvwCategories")
            ' Selecting the Theme category makes the current-category copy hold only the Debug
            ' entry.
            categories.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Theme").Selected = True
            Application.DoEvents()
            Member(Of ToolStripMenuItem)(form, "ctxSaveLog_Clipboard_CurrentCategory").PerformClick()
            ' Each line is the time, two spaces, the category in brackets, the level, a colon and
            ' the message.
            Assert.Equal("2015-03-01 11:00:00  [Theme] Debug: accent set", Clipboard.GetText())

            Member(Of ToolStripMenuItem)(form, "ctxSaveLog_Clipboard_AllCategories").PerformClick()
            ' Both entries come in the order they were added. Splitting with None gives exactly
            ' two parts, so there is no trailing line break.
            Assert.Equal({"2015-03-01 10:00:00  [Backup] Warning: disk full", "2015-03-01 11:00:00  [Theme] Debug: accent set"},
                         Clipboard.GetText().Split({Environment.NewLine}, StringSplitOptions.None))
        End Using
    End Sub

    <Fact>
    Public Sub LogWithoutUserSavingHasNoSaveButton()
        Using form As New LogMetroForm(New LogMetroForm.AppProxyLog() With {.EnableUserLogSaving = False}) With {.ShowInTaskbar = False}
            form.Show()
            Application.DoEvents()
            ' The button is matched by the same padded caption the previous test finds.
            Assert.DoesNotContain(form.WindowButtonsCollection.Buttons, Function(b) b.Text = " SAVE ")
        End Using
    End Sub

    <Fact>
    Public Sub AboutShowsTheProxyAndTheDisclaimerResource()
        Dim proxy As New AboutMetroForm.AppProxyAbout() With {.Title = "about probe", .Version = "2.1", .ReleaseDate = New Date(2015, 3, 22), .Disclaimer = Nothing}
        Using form As New AboutMetroForm(proxy) With {.ShowInTaskbar = False}
            ' With Disclaimer set to Nothing, the label gets its text from resources, and it does
            ' so in the constructor, before Show.
            Assert.StartsWith("This software is provided", Member(Of Control)(form, "labDisclaimer").Text)
            form.Show()
            Application.DoEvents()
            Assert.Equal("about probe", form.Text)
            ' The release date is shown as an ordinal day, the month name, a comma, the year and a
            ' full stop.
            Assert.Equal("22nd March, 2015.", Member(Of Control)(form, "labReleased_Value").Text)
            Assert.NotNull(form.WatermarkImage)
        End Using
    End Sub

    <Fact>
    Public Sub BackupThenRestoreThroughSevenZip()
        ' Looks in each PATH folder for a file named exactly 7z, with no extension. FirstOrDefault
        ' gives Nothing when none exists.
        Dim sevenZip As String = Environment.GetEnvironmentVariable("PATH").Split(Path.PathSeparator).Select(Function(d) Path.Combine(d, "7z")).FirstOrDefault(AddressOf File.Exists)
        Assert.True(sevenZip IsNot Nothing, "7z is not on the PATH")
        ' A unique folder per run, so parallel or earlier runs cannot collide. It is removed in
        ' Finally.
        Dim root As String = Path.Combine(Path.GetTempPath(), "MetroTests_" & Guid.NewGuid().ToString("N"))
        Dim data As String = Path.Combine(root, "Data"), updates As String = Path.Combine(root, "Updates"), backup As String = Path.Combine(root, "probe.afb")
        Directory.CreateDirectory(data)
        Directory.CreateDirectory(updates)
        File.WriteAllText(Path.Combine(data, "settings.txt"), "accent=Crimson")
        Try
            Dim proxy As New BackupRestoreMetroForm.AppProxyBackupRestore(sevenZip) With {.ApplicationName = "Probe", .LocationsPathUpdates = updates}
            proxy.Locations.Add(New BackupRestoreMetroForm.LocationPath("Settings", Nothing, "Data", "sample data", data))
            Using form As New BackupRestoreMetroForm(proxy) With {.ShowInTaskbar = False}
                form.Show()
                Application.DoEvents()
                ' The archive path goes straight into txtFile. The later File.Exists check shows
                ' the OK action writes the backup there.
                Member(Of TextBox)(form, "txtFile").Text = backup
                Dim okay = Member(Of Button)(form, "cmdOkay")
                okay.PerformClick()
                ' CloseMessageBox waits up to a minute, which covers the 7z run, and returns the
                ' box's caption.
                Assert.Equal("Backup Successful", CloseMessageBox(form))
                Assert.True(File.Exists(backup))

                Member(Of RadioButton)(form, "radRestore").Checked = True
                ' OK may not be enabled right after switching to restore, so the click waits for
                ' it.
                Assert.True(WaitFor(Function() okay.Enabled, 10))
                okay.PerformClick()
                Assert.Equal("Restore Settings", CloseMessageBox(form))
                ' Declining the restart leaves a Restart button; the host applies Restore.afb when it starts.
                Assert.True(WaitFor(Function() okay.Text = "Restart", 10))
                Assert.Equal(BackupRestoreMetroForm.BackupRestoreResults.None, form.BackupRestoreResult)
                ' The restore thread still posts its last state change: let it end before the form goes.
                Assert.True(DirectCast(form.GetType().GetField("threadPerform", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(form), Threading.Thread).Join(10000))
                ' Runs the change the thread posted before ending, while the form still exists.
                Application.DoEvents()
            End Using

            Dim restored As String = Path.Combine(root, "Restored")
            ' The archive left in the updates folder is unpacked with the same 7z into its own
            ' folder. A failure shows 7z's output as the message.
            Dim archive As New FS.File.Archive(sevenZip) With {.Filename = Path.Combine(updates, "Restore.afb"), .DecompressionDestination = restored}
            Assert.True(archive.Decompress(), archive.OutputStandardAsLine)
            ' A full round trip: the restored file holds the text written before the backup.
            Assert.Equal("accent=Crimson", File.ReadAllText(Path.Combine(restored, "Data", "settings.txt")))
        Finally
            ' Removes the whole temporary tree, pass or fail.
            Directory.Delete(root, True)
        End Try
    End Sub

End Class
