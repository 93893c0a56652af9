' Keeps one shared reference for each application window and opens those windows on request, owned
' by Main, which must be assigned before any Show method runs. Most dialogs are built anew on each
' call and shown modally. Bots, Log and Browser act as toggles: a call while the window is held
' closes it instead of opening another. ShowViewer and ShowUpdater can be called from any thread
' because they pass themselves to the UI thread first. PrepareForRestart closes the windows still
' held in these fields before an optional restart.
Imports VellaZa.Suite.Core.ExtensionMethodsStringEmpty

Namespace Common
Class Forms

#Region " Members "

#Region " Properties "

    Friend Shared Property Main As TIC.Main.Forms.Main
    Friend Shared Property Categories As TIC.Main.Forms.Categories
    Friend Shared Property Viewer As TIC.Main.Forms.Viewer
    Friend Shared Property Bots As TIC.Main.Forms.Bots
    Friend Shared Property Log As TIC.Main.Forms.Log
    Friend Shared Property PluginManager As TIC.Main.Forms.PluginManager
    Friend Shared Property BackupRestore As TIC.Main.Forms.BackupRestore
    Friend Shared Property Updater As TIC.Main.Forms.Updater
    Friend Shared Property Options As TIC.Main.Forms.Options
    Friend Shared Property DupeChecker As TIC.Main.Forms.DupeChecker
    Friend Shared Property Browser As TIC.Main.Forms.Browser
    Friend Shared Property About As TIC.Main.Forms.About

#End Region

#End Region

    ''' <summary>
    ''' Builds a new dialog on each call, handing it the category to select first; Nothing leaves
    ''' the choice to the dialog.
    ''' </summary>
    Friend Shared Sub ShowCategories(Optional preselectedCategory As Plugins.Category = Nothing)
        Categories = New TIC.Main.Forms.Categories(preselectedCategory)
        ' Categories are saved only when the dialog returns OK. Its FormClosing clears
        ' Categories, so the dialog is disposed through Using.
        Using Categories
            If Categories.ShowDialog(Main) = System.Windows.Forms.DialogResult.OK Then
                Core.Categories.Save()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Has the same signature as ShowViewer, so the method can queue itself on the UI thread.
    ''' </summary>
    Private Delegate Sub ShowViewerCB(ByVal item As TIC.Main.Plugins.Item)
    ''' <summary>
    ''' Shows <see cref="Forms.Viewer">item viewer</see> and sets <see cref="Forms.Viewer.Item">Forms.Viewer.Item</see>.
    ''' </summary>
    ''' <param name="item"><see cref="Plugins.Item">Item</see> to be set.</param>
    Friend Shared Sub ShowViewer(ByVal item As Plugins.Item)
        ' Off the UI thread the call is queued with BeginInvoke and returns at once; the item is
        ' set later, when the UI thread runs the queued call.
        If Main.InvokeRequired Then
            Dim d As New ShowViewerCB(AddressOf ShowViewer)
            Main.BeginInvoke(d, New System.Object() {item})
        Else
            ' The viewer is created once and reused, so later calls mostly just change its Item.
            If Viewer Is Nothing Then Viewer = New TIC.Main.Forms.Viewer
            ' A minimized main window makes the viewer open minimized too, so it doesn't pop up on
            ' its own.
            If Main.WindowState = FormWindowState.Minimized Then Viewer.WindowState = FormWindowState.Minimized
            ' While Main is hidden the viewer is not shown, but its Item is still set below.
            If Main.Visible Then
                ' The viewer is owned by the main form only when the setting asks for it and it
                ' has no owner yet and is not already shown.
                If Settings.Main.Gui.ShowViewerOnMainFocus AndAlso Viewer.Owner Is Nothing AndAlso Not Viewer.Visible Then
                    Viewer.Show(Main)
                Else
                    Viewer.Show()
                End If
            End If

            ' Set after showing, so the item lands in a viewer that may just have been created.
            Viewer.Item = item
        End If
    End Sub

    Friend Shared Sub ShowBots()
        ' The first call creates the window and shows it without blocking; a call while Bots is
        ' held closes it.
        If Bots Is Nothing Then
            Bots = New TIC.Main.Forms.Bots
            Bots.Show(Main)
        Else
            Bots.Close()
        End If
    End Sub

    Friend Shared Sub ShowLog()
        ' Same toggle as ShowBots, for the log window.
        If Log Is Nothing Then
            Log = New TIC.Main.Forms.Log
            Log.Show(Main)
        Else
            Log.Close()
        End If
    End Sub

    Friend Shared Sub ShowPluginManager()
        ' Not wrapped in Using: the field keeps the dialog so that PrepareForRestart can close it.
        PluginManager = New TIC.Main.Forms.PluginManager
        PluginManager.ShowDialog(Main)
    End Sub

    Friend Shared Sub ShowBackupRestore()
        BackupRestore = New TIC.Main.Forms.BackupRestore
        BackupRestore.ShowDialog(Main)
    End Sub

    Friend Shared Sub ShowNews()
        ' Held only locally and disposed on return, so PrepareForRestart never sees this window.
        Using newsForm As New TIC.Main.Forms.News
            newsForm.ShowDialog(Main)
        End Using
    End Sub

    Private Delegate Sub ShowUpdaterDelegate(ByVal updateItems As List(Of Updates.UpdateItem), ByVal updateInformation As Updates.UpdateInformation)
    Friend Shared Sub ShowUpdater(ByVal updateItems As List(Of Updates.UpdateItem), updateInformation As Updates.UpdateInformation)
        ' Queued with BeginInvoke like ShowViewer; the updater then opens modally on the UI
        ' thread.
        If Main.InvokeRequired Then
            Dim d As New ShowUpdaterDelegate(AddressOf ShowUpdater)
            Main.BeginInvoke(d, updateItems, updateInformation)
        Else
            Updater = New TIC.Main.Forms.Updater(updateItems, updateInformation)
            Updater.ShowDialog(Main)
        End If
    End Sub

    Friend Shared Sub ShowOptions()
        Options = New TIC.Main.Forms.Options
        Options.ShowDialog(Main)
    End Sub

    Friend Shared Sub ShowDupeChecker()
        DupeChecker = New TIC.Main.Forms.DupeChecker
        DupeChecker.ShowDialog(Main)
    End Sub

    Friend Shared Sub ShowAbout()
        About = New TIC.Main.Forms.About
        About.ShowDialog(Main)
    End Sub

    Friend Shared Sub ShowPluginDetails(ByVal pluginContainer As Plugins.Container)
        Using detailsForm As New TIC.Main.Forms.PluginDetails(pluginContainer)
            detailsForm.ShowDialog(Main)
        End Using
    End Sub

    Friend Shared Sub ShowPluginSettings(ByVal service As Plugins.IService)
        Using settingsForm As New TIC.Main.Forms.PluginSettings(service)
            settingsForm.ShowDialog(Main)
        End Using
    End Sub

    Friend Shared Sub ShowPremiumPack()
        Using premiumPackForm As New TIC.Main.Forms.PremiumPack
            premiumPackForm.ShowDialog(Main)
        End Using
    End Sub

    ''' <summary>
    ''' Shows <see cref="Forms.Browser">Forms.Browser</see> and sets Url.
    ''' </summary>
    ''' <param name="url">The url to nav to.</param>
    Friend Shared Sub ShowBrowser(ByVal url As String)
        If Browser Is Nothing Then
            Browser = New TIC.Main.Forms.Browser With {.Url = url}
            Browser.Show(Main)
        Else
            If Browser.Url.ToLower = url.ToLower Then
                Browser.Close()
            Else
                Browser.Url = url
            End If
        End If
    End Sub


    ''' <summary>
    ''' Views an selected item if external WebM handler has been set.
    ''' </summary>
    ''' <param name="item">Item to view.</param>
    ''' <remarks>Currently this is only usable if the item is selected when <see cref="Forms.Main.ctxLvi_Preview_Click">Preview has been invoked</see>.</remarks>
    Friend Shared Sub ViewWebmItem(item As Plugins.Item)
        ' With no viewer set, the shell opens the file with the application registered for .webm;
        ' a False result means none was found.
        If Settings.Main.Items.WebmViewer.IsEmpty Then
            If VellaZa.Suite.FileSystem.Shell.Launch(item.LocalFileName) Then
                Gui.Status("Viewing WebM file with system's default .webm application.")
            Else
                Messages.Viewer_NoWebmHandler()
                Gui.Status("There doesn't seem to be an application installed to handle .webm files.", Gui.StatusType.Warning)
            End If
        Else
            Try
                ' The path is quoted so that one with spaces, such as C:\My Files\a.webm, reaches
                ' the viewer as a single argument.
                Process.Start(Settings.Main.Items.WebmViewer, ControlChars.Quote & item.LocalFileName & ControlChars.Quote)
            Catch ex As Exception
                ' Any launch error only reaches the status bar.
                Gui.Status("Error launching WebM viewer: " & ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Only the six windows below are closed, each only when its field is set.
    ''' </summary>
    Friend Shared Sub PrepareForRestart(doRestart As Boolean)
        If Not Updater Is Nothing Then Updater.Close()
        If Not About Is Nothing Then About.Close()
        If Not BackupRestore Is Nothing Then BackupRestore.Close()
        If Not PluginManager Is Nothing Then PluginManager.Close()
        If Not Viewer Is Nothing Then Viewer.Close()
        If Not Bots Is Nothing Then Bots.Close()

        ' Under Mono a restart from a modal dialog leaves the main message loop running: end it.
        If doRestart Then Application.Restart() : Application.ExitThread()
    End Sub

End Class
End Namespace
