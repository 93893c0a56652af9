' Handles user input on the main window: mouse and keys on the item list, the category, item and
' tray context menus, the status strip, and two timers. A click or Enter on the item list is
' mapped to a configured action, and PerformItemAction runs it against Items.SelectedItem. The
' context-menu download commands instead walk the list view rows and resolve each tagged Item
' through GetItemViaService. Every queueing path sets DownloadCategory and DownloadFullImage on an
' item, calls Executive.Add, and calls Executive.ProcessQueue once after the last item is added.
' Several handlers call PerformClick on another menu item, so their real behaviour lives with that
' item.
Imports System.ComponentModel
Imports System.IO
Imports VellaZa.Suite.Controls
Imports VellaZa.Suite.Core.ExtensionMethodsStringEmpty
Imports VellaZa.Suite.FileSystem
Imports VellaZa.Suite.Network
Imports TIC.Main.Core
Imports TIC.Main.Common
Imports TIC.Main.Plugins

Namespace Forms
Partial Friend Class Main
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even when disposing the component container
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer

#Region " Item Events "
    Private Sub lvwItems_MouseUp(sender As Object, e As MouseEventArgs) Handles lvwItems.MouseUp
        ' A click with Shift, Ctrl or Alt held is a multi-selection gesture, so no action runs and
        ' the list view keeps its own selection handling.
        If My.Computer.Keyboard.ShiftKeyDown OrElse My.Computer.Keyboard.CtrlKeyDown OrElse My.Computer.Keyboard.AltKeyDown Then Return

        ' Starts as None, so a button whose setting is none of the three actions still reaches
        ' PerformItemAction with None. On a normal list that matches no Case and does nothing, but
        ' on a Custom list it shows the Preview-only status message.
        Dim itemAction As Item.ItemAction = Item.ItemAction.None
        ' Each button has three checks, and at most one can match because each setting holds a
        ' single value, so their order does not matter. For example, a middle click with
        ' ItemMouseClickMiddleAction set to Preview only matches the check in the middle group.
        If e.Button = MouseButtons.Left AndAlso Common.Settings.Main.Items.ItemMouseClickLeftAction = Item.ItemAction.DownloadToCategory Then itemAction = Item.ItemAction.DownloadToCategory
        If e.Button = MouseButtons.Left AndAlso Common.Settings.Main.Items.ItemMouseClickLeftAction = Item.ItemAction.Preview Then itemAction = Item.ItemAction.Preview
        If e.Button = MouseButtons.Left AndAlso Common.Settings.Main.Items.ItemMouseClickLeftAction = Item.ItemAction.OpenInBrowser Then itemAction = Item.ItemAction.OpenInBrowser

        If e.Button = MouseButtons.Middle AndAlso Common.Settings.Main.Items.ItemMouseClickMiddleAction = Item.ItemAction.DownloadToCategory Then itemAction = Item.ItemAction.DownloadToCategory
        If e.Button = MouseButtons.Middle AndAlso Common.Settings.Main.Items.ItemMouseClickMiddleAction = Item.ItemAction.Preview Then itemAction = Item.ItemAction.Preview
        If e.Button = MouseButtons.Middle AndAlso Common.Settings.Main.Items.ItemMouseClickMiddleAction = Item.ItemAction.OpenInBrowser Then itemAction = Item.ItemAction.OpenInBrowser

        If e.Button = MouseButtons.XButton1 AndAlso Common.Settings.Main.Items.ItemMouseClickXButton1Action = Item.ItemAction.DownloadToCategory Then itemAction = Item.ItemAction.DownloadToCategory
        If e.Button = MouseButtons.XButton1 AndAlso Common.Settings.Main.Items.ItemMouseClickXButton1Action = Item.ItemAction.Preview Then itemAction = Item.ItemAction.Preview
        If e.Button = MouseButtons.XButton1 AndAlso Common.Settings.Main.Items.ItemMouseClickXButton1Action = Item.ItemAction.OpenInBrowser Then itemAction = Item.ItemAction.OpenInBrowser

        If e.Button = MouseButtons.XButton2 AndAlso Common.Settings.Main.Items.ItemMouseClickXButton2Action = Item.ItemAction.DownloadToCategory Then itemAction = Item.ItemAction.DownloadToCategory
        If e.Button = MouseButtons.XButton2 AndAlso Common.Settings.Main.Items.ItemMouseClickXButton2Action = Item.ItemAction.Preview Then itemAction = Item.ItemAction.Preview
        If e.Button = MouseButtons.XButton2 AndAlso Common.Settings.Main.Items.ItemMouseClickXButton2Action = Item.ItemAction.OpenInBrowser Then itemAction = Item.ItemAction.OpenInBrowser

        ' The list view does not select the row under the pointer for middle or extra buttons, so
        ' that row is selected here before acting. Left clicks, including the ones replayed from
        ' Enter at 0,0, skip this and act on the current selection.
        If itemAction <> Item.ItemAction.None AndAlso e.Button <> MouseButtons.Left Then
            ' GetItemAt takes client coordinates and returns Nothing over empty space. In that
            ' case the existing selection is left alone and the action runs on it.
            Dim lviItem As ListViewItem = lvwItems.GetItemAt(e.Location.X, e.Location.Y)
            If lviItem IsNot Nothing Then
                ' Clearing first makes the clicked row the only selected row, instead of adding it
                ' to whatever was selected before.
                lvwItems.SelectedItems.Clear()
                lviItem.Selected = True
                lviItem.Focused = True
                lviItem.EnsureVisible()
            End If
        End If

        ' Runs even when itemAction is None, which matters only for Custom lists (see above).
        PerformItemAction(itemAction)
    End Sub

    ''' <summary>
    ''' Runs the item action on the selected item, for a click and for the context menu.
    ''' </summary>
    Private Sub PerformItemAction(itemAction As Item.ItemAction)
        ' Every action below works on Items.SelectedItem, not on the list view selection, so
        ' nothing happens without one.
        If Items.SelectedItem Is Nothing Then Return

        ' Catch events for custom items list
        If Items.SelectedItem.ItemsListType = Item.ItemsListTypeFlag.Custom Then
            ' Custom list items open straight in the viewer form and never go through the download
            ' queue.
            If itemAction = Item.ItemAction.Preview Then
                Common.Forms.ShowViewer(Items.SelectedItem)
            Else
                Common.Gui.Status("The items for the selected service only supports the Preview action.")
            End If
            Return
        End If

        Select Case itemAction
            Case Item.ItemAction.DownloadToCategory
                If Core.Categories.Active Is Nothing Then
                    Messages.Category_NoneSelected()
                    Return
                End If

                If Core.Categories.Active.Directory.IsEmpty Then
                    ' A category whose name starts with "[" returns without any message. Any other
                    ' category without a directory gets a prompt first.
                    If Not Core.Categories.Active.Name.StartsWith("[") Then ' not a special category (temp, shared, etcetera)
                        Messages.Category_NoDirectorySpecified(Core.Categories.Active)
                    End If
                    Return
                End If

                ' As for a preview, a URL with characters not valid in a path stops here.
                Try
                    Common.Gui.Status("Preparing: " & Path.GetFileName(Items.SelectedItem.FullUrl))
                Catch ex As Exception
                    ' On a bad file name the item is not resolved or queued; the error is shown
                    ' only in the status strip.
                    Common.Gui.Status("Preparing: - Error in recieved filename -", Common.Gui.StatusType.Error)
                    Return
                End Try
                ' An unknown owner GUID, or a service without GetItemViaPlugin, leaves the
                ' selected item as it is. Otherwise the service's result replaces
                ' Items.SelectedItem itself, so later actions see the resolved object.
                Dim itemService As IService = Handler.GetServiceByGuid(Items.SelectedItem.OwnerPluginGuid)
                If itemService IsNot Nothing AndAlso itemService.SupportedFeatures.GetItemViaPlugin Then
                    Items.SelectedItem = itemService.GetItem(Items.SelectedItem)
                    ' The result was already stored before this check, so after this return
                    ' Items.SelectedItem stays Nothing.
                    If Items.SelectedItem Is Nothing Then
                        Common.Gui.Status(itemService.Information.Name & " service indicated that it could process the selected item but returned nothing usable.", Common.Gui.StatusType.Warning)
                        Return
                    End If
                End If

                ' Both properties are set before Add, so the queued item already carries its
                ' target category and full-image flag.
                Items.SelectedItem.DownloadFullImage = True
                Items.SelectedItem.DownloadCategory = Core.Categories.Active
                Executive.Add(Items.SelectedItem)
                ' Processing starts once, after the item is added.
                Executive.ProcessQueue(Nothing)

            ' OpenInBrowser shares this Case but skips the file name check and the service
            ' resolution, and only uses the item's FullUrl.
            Case Item.ItemAction.Preview, Item.ItemAction.OpenInBrowser
                If itemAction = Item.ItemAction.Preview Then

                    Try
                        Common.Gui.Status("Preparing: " & Path.GetFileName(Items.SelectedItem.FullUrl))
                    Catch ex As Exception
                        Common.Gui.Status("Preparing: - Error in recieved filename -", Common.Gui.StatusType.Error)
                        Return
                    End Try

                    Dim itemService As IService = Handler.GetServiceByGuid(Items.SelectedItem.OwnerPluginGuid)
                    If itemService IsNot Nothing AndAlso itemService.SupportedFeatures.GetItemViaPlugin Then
                        Items.SelectedItem = itemService.GetItem(Items.SelectedItem)
                        If Items.SelectedItem Is Nothing Then
                            Common.Gui.Status(itemService.Information.Name & " service indicated that it could process the selected item but returned nothing usable.", Common.Gui.StatusType.Warning)
                            Return
                        End If
                    End If

                    ' The category is set to Nothing, unlike DownloadToCategory, which gives the
                    ' queued item the active category. This clears any category left on the item
                    ' from an earlier download.
                    Items.SelectedItem.DownloadCategory = Nothing
                    Items.SelectedItem.DownloadFullImage = True
                    Executive.Add(Items.SelectedItem)
                    Executive.ProcessQueue(Nothing)

                ElseIf itemAction = Item.ItemAction.OpenInBrowser Then
                    ' This uses the unresolved item as it sits in Items.SelectedItem.
                    Items.SelectedItem.OpenFullUrlInBrowser()
                End If

        End Select
    End Sub

    Private Sub lvwItems_KeyUp(sender As Object, e As KeyEventArgs) Handles lvwItems.KeyUp
        ' Enter is replayed as a left click at 0,0 with no sender, so it runs the configured
        ' left-click action. Because the replay is a left click, the row under the pointer is not
        ' selected and the current selection is used.
        If e.KeyCode = Keys.Enter Then ' Enter is overridden as lvw start download
            lvwItems_MouseUp(Nothing, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 1))
            Return
        End If

        ' Any other key goes to the shared keyboard handler, the same one the split containers
        ' forward to.
        Keyboard.HandleInput(e)
    End Sub
#End Region

#Region " Forward Keypresses to handler "
    Private Sub SplitContainer1_KeyUp(sender As Object, e As KeyEventArgs) Handles SplitContainer1.KeyUp
        Keyboard.HandleInput(e)
    End Sub

    Private Sub splitMenus_KeyUp(sender As Object, e As KeyEventArgs) Handles splitMenus.KeyUp
        Keyboard.HandleInput(e)
    End Sub
#End Region

#Region " Status "
    Private Sub tssGeneral_Click(sender As Object, e As EventArgs) Handles tssGeneral.Click
        ' Shows the current status text in full in a dialog box.
        MessageBox.Show(tssGeneral.Text, "Status", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub tssStop_Click(sender As Object, e As EventArgs) Handles tssStop.Click
    End Sub


    Private Sub tssNews_Click(sender As Object, e As EventArgs) Handles tssNews.Click
        mnuView_LatestNews.PerformClick()
    End Sub
#End Region

#Region " Systray "
    Private Sub icnSystray_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles icnSystray.MouseDoubleClick
        ctxSystray_ToggleWindow.PerformClick()
    End Sub
#End Region

#Region " Context Menus "
    Private Sub ctxCategories_Opening(sender As Object, e As CancelEventArgs) Handles ctxCategories.Opening
        ' Open folder also needs the directory to exist on disk. Rename, Remove and Edit only need
        ' an active category.
        ctxCategories_OpenFolder.Enabled = (Core.Categories.Active IsNot Nothing AndAlso Core.Categories.Active.DirectoryExists) ' if we have no directory to open -> disable 'open'
        ctxCategories_Rename.Enabled = (Core.Categories.Active IsNot Nothing) ' if we have no item selected disable this menu item
        ctxCategories_Remove.Enabled = (Core.Categories.Active IsNot Nothing) ' if we have no item selected disable this menu item
        ctxCategories_Edit.Enabled = (Core.Categories.Active IsNot Nothing) ' if we have no item selected disable this menu item

    End Sub

    Private Sub ctxCategories_AddCategory_Click(sender As Object, e As EventArgs) Handles ctxCategories_AddCategory.Click
        mnuTools_Categories.PerformClick() ' dirty
    End Sub

    Private Sub ctxCategories_OpenFolder_Click(sender As Object, e As EventArgs) Handles ctxCategories_OpenFolder.Click
        If Core.Categories.Active IsNot Nothing Then IO.Directory.Explore(Core.Categories.Active.RealDirectory, False)
    End Sub

    Private Sub ctxCategories_Rename_Click(sender As Object, e As EventArgs) Handles ctxCategories_Rename.Click
        If lvwCategories.SelectedItems.Count > 0 Then
            lvwCategories.SelectedItems(0).BeginEdit()
        End If
    End Sub

    Private Sub ctxCategories_Remove_Click(sender As Object, e As EventArgs) Handles ctxCategories_Remove.Click
        ' OrElse means the confirmation dialog is only shown when there is an active category. Any
        ' answer other than Yes leaves everything unchanged.
        If Core.Categories.Active Is Nothing OrElse Messages.Category_ConfirmRemoval(Core.Categories.Active) <> DialogResult.Yes Then Return

        ' remove selected item..
        lvwCategories.SelectedItems(0).Remove()

        ' The category leaves the stored list, and Active is set to Nothing before another row is
        ' selected below.
        Core.Categories.List.Remove(Core.Categories.Active)
        Core.Categories.Active = Nothing

        ' select the last remaining item
        If lvwCategories.Items.Count > 0 Then
            ' The last remaining row is selected, not the neighbour of the removed one. For
            ' example, removing the second of four categories leaves three and selects index 2.
            lvwCategories.Items(lvwCategories.Items.Count - 1).Selected = True
            lvwCategories.Items(lvwCategories.Items.Count - 1).Focused = True
        End If

        ' Saved only after the list and the selection have changed, so the stored categories match
        ' what is shown.
        Core.Categories.Save()
    End Sub

    Private Sub ctxCategories_Edit_Click(sender As Object, e As EventArgs) Handles ctxCategories_Edit.Click
        If Core.Categories.Active Is Nothing Then Return

        ' Edit opens the same categories tool as Add; the active category check only decides
        ' whether it opens.
        mnuTools_Categories.PerformClick() ' dirty
    End Sub
    Private Sub ctxItems_Opening(sender As Object, e As CancelEventArgs) Handles ctxItems.Opening
        ' An empty list cancels the menu, so commands such as Download All and Clear cannot be
        ' reached then.
        If lvwItems.Items.Count = 0 Then
            e.Cancel = True
            Return
        End If

        ' One flag, whether any row is selected, drives every selection-dependent entry. Download
        ' All, Download All To Directory and Clear are not changed here.
        ctxItems_CopyFilename.Enabled = (lvwItems.SelectedItems.Count > 0) ' if we have no item selected disable this menu item
        ctxItems_CopyUrl.Enabled = ctxItems_CopyFilename.Enabled
        ctxItems_OpenUrl.Enabled = ctxItems_CopyFilename.Enabled

        ctxItems_PreviewSelected.Enabled = ctxItems_CopyFilename.Enabled
        ctxItems_Download_Selected.Enabled = ctxItems_CopyFilename.Enabled
        ctxItems_Download_SelectedToDirectory.Enabled = ctxItems_CopyFilename.Enabled
        ctxItems_ReverseImageSearch_Google.Enabled = ctxItems_CopyFilename.Enabled

        ctxItems_HideSelected.Enabled = ctxItems_CopyFilename.Enabled ' We can not remove items if none is selected..
    End Sub

    Private Sub ctxItems_PreviewSelected_Click(sender As Object, e As EventArgs) Handles ctxItems_PreviewSelected.Click
        ' This guard checks the list view selection, while PerformItemAction then checks
        ' Items.SelectedItem.
        If lvwItems.SelectedItems.Count = 0 Then Return

        PerformItemAction(Item.ItemAction.Preview)
    End Sub

    Private Sub ctxItems_ReverseImageSearch_Google_Click(sender As Object, e As EventArgs) Handles ctxItems_ReverseImageSearch_Google.Click
        If Items.SelectedItem Is Nothing Then Return

        ' The upload uses the local file, so an item without a LocalFileName gets a message
        ' instead.
        If Items.SelectedItem.LocalFileName.IsEmpty Then
            Messages.ReverseImageSearch_EmptyLocalFileName()
            Return
        End If

        ' Consent is asked only until it is given once. Yes stores and saves the flag; any other
        ' answer returns and the question comes up again next time.
        If Not Common.Settings.Main.ReverseImageSearch.AgreedToUpload Then
            If Messages.ReverseImageSearch_FirstTimeUsed() <> DialogResult.Yes Then Return

            Common.Settings.Main.ReverseImageSearch.AgreedToUpload = True
            Common.Settings.Save()
        End If

        Common.Gui.Status("Please wait; uploading image to Google...")
        ' An empty string returned here counts as failure, and the browser is not opened.
        Dim googleReverseImageUrl As String = Http.GoogleReverseImageSearch(Items.SelectedItem.LocalFileName)
        If googleReverseImageUrl.IsEmpty Then
            Messages.ReverseImageSearch_EmptyResult()
            Common.Gui.Status("Please wait; uploading image to Google... error.")
            Return
        Else
            Common.Gui.Status("Please wait; uploading image to Google... done.")
        End If

        Shell.LaunchBrowser(googleReverseImageUrl)
    End Sub

    Private Sub ctxItems_Download_Selected_Click(sender As Object, e As EventArgs) Handles ctxItems_Download_Selected.Click
        If Core.Categories.Active Is Nothing Then
            Messages.Category_NoneSelected()
            Return
        End If

        ' The check here is DirectoryExists, not Directory.IsEmpty. A "[" category whose directory
        ' does not exist gets no message, and because the loop is in the Else branch it queues
        ' nothing.
        If Core.Categories.Active.DirectoryExists = False Then
            If Not Core.Categories.Active.Name.StartsWith("[") Then ' not a special category (temp, shared, etcetera)
                Messages.Category_NoDirectorySpecified(Core.Categories.Active)
                Return
            End If
        Else
            ' Each row's Tag holds its Item, and each item is resolved on its own. Rows that
            ' resolve to Nothing are skipped, and the queue is processed once after all items are
            ' added.
            For Each itemEntry As ListViewItem In lvwItems.SelectedItems
                Dim currentItem As Item = GetItemViaService(CType(itemEntry.Tag, Item))
                If currentItem Is Nothing Then Continue For
                currentItem.DownloadCategory = Core.Categories.Active
                currentItem.DownloadFullImage = True
                Executive.Add(currentItem)
            Next itemEntry
            Executive.ProcessQueue(Nothing)
        End If
    End Sub

    Private Sub ctxItems_Download_All_Click(sender As Object, e As EventArgs) Handles ctxItems_Download_All.Click
        If Core.Categories.Active Is Nothing Then
            Messages.Category_NoneSelected()
            Return
        End If

        ' No exception is made here for "[" categories: any category whose directory is missing
        ' gets the message.
        If Core.Categories.Active.DirectoryExists = False Then
            Messages.Category_NoDirectorySpecified(Core.Categories.Active)
            Return
        End If

        For Each itemEntry As ListViewItem In lvwItems.Items
            Dim currentItem As Item = GetItemViaService(CType(itemEntry.Tag, Item))
            If currentItem Is Nothing Then Continue For
            currentItem.DownloadCategory = Core.Categories.Active
            currentItem.DownloadFullImage = True
            Executive.Add(currentItem)
        Next itemEntry
        Executive.ProcessQueue(Nothing)
    End Sub

    Private Sub ctxItems_Download_SelectedToDirectory_Click(sender As Object, e As EventArgs) Handles ctxItems_Download_SelectedToDirectory.Click
        If lvwItems.SelectedItems.Count = 0 Then Return

        ' The count is part of the prompt; for example, three selected rows read "download the 3
        ' item(s)".
        dlgFolder.Description = "Select the folder to download the " & lvwItems.SelectedItems.Count.ToString & " item(s) into. The items will be placed directly into the folder; no child folder will be created."
        If dlgFolder.ShowDialog(Me) <> DialogResult.OK Then Return

        For Each itemEntry As ListViewItem In lvwItems.SelectedItems
            Dim currentItem As Item = GetItemViaService(CType(itemEntry.Tag, Item))
            If currentItem Is Nothing Then Continue For
            ' A new Category is built for each item, all pointing to the same chosen folder.
            ' Download All To Directory shares one instance instead.
            currentItem.DownloadCategory = New Category("the selected folder") With {.Directory = dlgFolder.SelectedPath}
            currentItem.DownloadFullImage = True
            Executive.Add(currentItem)
        Next itemEntry
        Executive.ProcessQueue(Nothing)
    End Sub

    Private Sub ctxItems_Download_AllToDirectory_Click(sender As Object, e As EventArgs) Handles ctxItems_Download_AllToDirectory.Click
        ' There is no count check, so with no rows the dialog still opens, the loop queues
        ' nothing, and ProcessQueue is still called.
        dlgFolder.Description = "Select the folder to download all " & lvwItems.Items.Count.ToString & " item(s) into. The items will be placed directly into the folder; no child folder will be created."
        If dlgFolder.ShowDialog(Me) <> DialogResult.OK Then Return

        Dim folderCategory As Category = New Category("the selected folder") With {.Directory = dlgFolder.SelectedPath}
        For Each itemEntry As ListViewItem In lvwItems.Items
            Dim currentItem As Item = GetItemViaService(CType(itemEntry.Tag, Item))
            If currentItem Is Nothing Then Continue For
            currentItem.DownloadCategory = folderCategory
            currentItem.DownloadFullImage = True
            Executive.Add(currentItem)
        Next itemEntry
        Executive.ProcessQueue(Nothing)
    End Sub

    ''' <summary>
    ''' The item as its service resolves it, for services that get their items through GetItem
    ''' (as the click actions do). Nothing when the service returns nothing usable.
    ''' </summary>
    Private Function GetItemViaService(item As Item) As Item
        ' Unlike PerformItemAction, this never writes back to Items.SelectedItem. It returns the
        ' item unchanged when there is no service or no GetItemViaPlugin support, and otherwise
        ' returns whatever GetItem gives, including Nothing, which callers skip.
        Dim itemService As IService = Handler.GetServiceByGuid(item.OwnerPluginGuid)
        If itemService Is Nothing OrElse Not itemService.SupportedFeatures.GetItemViaPlugin Then Return item
        Return itemService.GetItem(item)
    End Function

    Private Sub ctxItems_CopyFilename_Click(sender As Object, e As EventArgs) Handles ctxItems_CopyFilename.Click
        If lvwItems.SelectedItems.Count = 0 Then Return

        ' Only the first selected row is used, even when several rows are selected; the same holds
        ' for Copy URL and Open URL.
        Dim currentItem As Item = CType(lvwItems.SelectedItems.Item(0).Tag, Item)
        ' GetFileName keeps the text after the last slash, so a FullUrl ending in /images/cat.jpg
        ' copies cat.jpg.
        Clipboard.SetText(Path.GetFileName(currentItem.FullUrl), TextDataFormat.Text)
    End Sub

    Private Sub ctxItems_CopyUrl_Click(sender As Object, e As EventArgs) Handles ctxItems_CopyUrl.Click
        If lvwItems.SelectedItems.Count = 0 Then Return

        Dim currentItem As Item = CType(lvwItems.SelectedItems.Item(0).Tag, Item)
        Clipboard.SetText(currentItem.FullUrl, TextDataFormat.Text)
    End Sub

    Private Sub ctxItems_OpenUrl_Click(sender As Object, e As EventArgs) Handles ctxItems_OpenUrl.Click
        If lvwItems.SelectedItems.Count = 0 Then Return

        Dim currentItem As Item = CType(lvwItems.SelectedItems.Item(0).Tag, Item)
        Shell.LaunchBrowser(currentItem.FullUrl)
    End Sub

    Private Sub ctxItems_HideSelected_Click(sender As Object, e As EventArgs) Handles ctxItems_HideSelected.Click
        If lvwItems.SelectedItems.Count = 0 Then Return

        ' Rows are walked from the end because Remove shifts later indices down. Walking forward
        ' with rows 1 and 2 selected, removing row 1 moves row 2 to index 1, and it would be
        ' skipped.
        For i As Integer = lvwItems.Items.Count - 1 To 0 Step -1
            If lvwItems.Items.Item(i).Selected Then
                lvwItems.Items.Item(i).Remove()
            End If
        Next i
    End Sub

    Private Sub ctxItems_Clear_Click(sender As Object, e As EventArgs) Handles ctxItems_Clear.Click
        ' The selection is cleared before the collection, so no selected item is left pointing
        ' into a cleared list.
        Items.SelectedItem = Nothing
        Items.Clear()
    End Sub

    Friend Sub ctxSystray_ToggleWindow_Click(sender As Object, e As EventArgs) Handles ctxSystray_ToggleWindow.Click
        ' The menu text itself holds the shown or hidden state, so changing this caption anywhere
        ' else breaks the toggle.
        If ctxSystray_ToggleWindow.Text = "&Hide Window" Then
            ctxSystray_ToggleWindow.Text = "&Show Window"
            ' The viewer form, when open, is hidden and restored together with the main window.
            If Common.Forms.Viewer IsNot Nothing Then
                Common.Forms.Viewer.WindowState = FormWindowState.Minimized
                Common.Forms.Viewer.Hide()
            End If

            ' The window is minimized before it is hidden.
            Me.WindowState = FormWindowState.Minimized
            Me.Hide()
        Else
            ctxSystray_ToggleWindow.Text = "&Hide Window"
            If Common.Forms.Viewer IsNot Nothing Then
                ' Show comes before setting the state to Normal, so the window is visible when it
                ' is restored. The main window below does the same.
                Common.Forms.Viewer.Show()
                Common.Forms.Viewer.WindowState = FormWindowState.Normal
            End If

            Me.Show()
            Me.WindowState = FormWindowState.Normal
        End If
    End Sub

    Private Sub ctxSystray_Exit_Click(sender As Object, e As EventArgs) Handles ctxSystray_Exit.Click
        ' Exit goes through the File menu's Exit item, so both paths close the program the same
        ' way.
        mnuFile_Exit.PerformClick()
    End Sub

#End Region

#Region " No Source Selected Section Events "
    Private Sub lnkNoItems3_Documentation_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkNoItems3_Documentation.LinkClicked
        mnuHelp_Documentation_Manual.PerformClick()
    End Sub

    Private Sub lnkWrongDotNet_VisitMicrosoftDotNet_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkWrongDotNet_VisitMicrosoftDotNet.LinkClicked
        ' Opens the framework download page in the default browser.
        Shell.LaunchBrowser("http://www.microsoft.com/en-us/download/details.aspx?id=42643")
    End Sub
#End Region

#Region " Runner "
    Private Sub tmrStartupUpdateCheck_Tick(sender As Object, e As EventArgs) Handles tmrStartupUpdateCheck.Tick
        ' The timer is switched off first, so the check runs only once per start.
        tmrStartupUpdateCheck.Enabled = False

        ' On the first run the flag is set in memory without saving here, and the user is asked;
        ' Yes downloads update information. Later starts take the frequency branch, where 0 or
        ' less turns off the automatic check.
        If Common.Settings.Main.Notifications.FirstTimeUpdateCheck = False Then
            Common.Settings.Main.Notifications.FirstTimeUpdateCheck = True
            If Messages.Update_FirstTimeAutoCheck() = DialogResult.Yes Then
                TIC.Main.Updates.Update.DownloadInformation(False)
            End If
        ElseIf Common.Settings.Main.Startup.CheckForUpdatesDayFrequency > 0 Then
            TIC.Main.Updates.Update.StartupUpdateCheck()
        End If
    End Sub

#End Region

#Region " No Items Animation "
    Private Sub tmrGraNoItemsAnimator_Tick(sender As Object, e As EventArgs) Handles tmrGraNoItemsAnimator.Tick

        ' Count up to 255 and down again
        If graNoItemsAnimator_GoingUp = 1 Then
            graNoItemsAnimator_Value += 1
        Else
            graNoItemsAnimator_Value -= 1
        End If

        ' Only the blue component changes, moving the middle colour between white at 255 and a
        ' yellow tint at 150. Color.FromArgb accepts only 0 to 255, which the bounce keeps to as
        ' long as the value starts between 150 and 255.
        graNoItems2.MiddleColor = Color.FromArgb(255, 255, 255, graNoItemsAnimator_Value)

        ' Make sure we revert direction when touching limits
        If graNoItemsAnimator_Value = 255 Then
            ' Direction flips only on an exact match, so each step must stay at 1. Going from 150
            ' to 255 takes 105 ticks, and going back takes another 105.
            graNoItemsAnimator_GoingUp = 0
        ElseIf graNoItemsAnimator_Value = 150 Then
            graNoItemsAnimator_GoingUp = 1
        End If
    End Sub
#End Region

#Region " SystemMenu "
    Private Sub SystemMenu_AlwaysOnTopChanged(sender As Object, e As VellaZa.Suite.Controls.SystemMenu.AlwaysOnTopChangedEventArgs) Handles SystemMenu.AlwaysOnTopChanged
        ' The new always-on-top state is saved at once, so it carries over to the next start.
        Common.Settings.Main.Gui.AlwaysOnTop = e.OnTop
        Common.Settings.Save()
    End Sub

    Private Sub SystemMenu_AboutClick(sender As Object, e As EventArgs) Handles SystemMenu.AboutClick
        ' About from the system menu runs the Help menu's About item.
        mnuHelp_About.PerformClick()
    End Sub
#End Region

End Class
End Namespace
