' Runs the main window's lifecycle and handles the events of its menus, toolbar and three list
' views (services, categories and items). Main_Load builds image lists, loads categories, applies
' settings, and then starts the plugin system, download executive and services in a fixed order.
' Main_Shown restores the splitter positions, and Main_FormClosing saves them with the settings
' before disposing the same subsystems. The selection handler on each list copies the selected
' row's Tag into Core.Services.Active, Core.Categories.Active or Core.Items.SelectedItem and
' raises a matching plugin event; the toolbar and double-click handlers then read those values.
' Several menu and list actions reuse other handlers through PerformClick.
Imports VellaZa.Suite.Core.ExtensionMethodsStringEmpty
Imports VellaZa.Suite.Controls
Imports VellaZa.Suite.Controls.ExtensionMethods
Imports TIC.Main.Plugins

Namespace Forms
Partial Friend Class Main
	Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

#Region "Controls"

#End Region

#Region "Form Events"

	Private Sub Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		Icon = Icon.FromHandle(My.Resources.Logo32.GetHicon)
		' The title template's %portablemode% placeholder becomes " [Portable Mode]" when running
		' portable and is removed otherwise.
		Text = If(Common.Locations.PortableMode, WINDOW_TITLE.Replace("%portablemode%", " [Portable Mode]"), WINDOW_TITLE.Replace("%portablemode%", ""))
		icnSystray.Icon = Icon.FromHandle(My.Resources.Logo16.GetHicon)
		' Prepare the GUI.
		Common.Gui.NoItems_Body = labNoItems_Body.Text
		' Prepare the shell library.
		Try
			' Any failure to initialise the shell library is swallowed, so startup goes on without
			' it.
			Common.ShellPack.Initialize()
		Catch ex As Exception

		End Try
		' Prepare collections.
		Try
			' The thumbnail list takes its depth and size from settings; ImageList rejects sizes
			' outside its allowed range, which lands in the Catch below.
			Core.Items.ThumbnailsImageList = New ImageList With {
					.ColorDepth = Common.Settings.Main.Items.ItemListThumbnailDepth,
					.ImageSize = Common.Settings.Main.Items.ItemListThumbnailSize
				}
		Catch ex As Exception
			' The fallback writes 100x100 thumbnails, 106x106 tiles and 32-bit depth back into
			' settings, so the next save replaces the values that failed.
			Common.Logging.Add($"Error while settings thumbnail image size: {ex.Message}", Common.Logging.LogEntry.LogEntryType.Error)
			Common.Settings.Main.Items.ItemListThumbnailSize = New Size(100, 100)
			Common.Settings.Main.Items.ItemListTileSize = New Size(106, 106)
			Common.Settings.Main.Items.ItemListThumbnailDepth = ColorDepth.Depth32Bit
			Core.Items.ThumbnailsImageList = New ImageList With {
				.ColorDepth = Common.Settings.Main.Items.ItemListThumbnailDepth,
				.ImageSize = Common.Settings.Main.Items.ItemListThumbnailSize
			}
		End Try
		' Image lists are attached before categories are loaded and displayed, so the rows can
		' resolve their image indexes.
		lvwCategories.SmallImageList = Common.Gui.CategoriesImageList
		lvwCategories.StateImageList = Common.Gui.CategoriesImageList
		lvwItems.LargeImageList = Core.Items.ThumbnailsImageList
		lvwItems.TileSize = Common.Settings.Main.Items.ItemListTileSize
		Core.Categories.Load()
		' Apply settings.
		Common.Settings.Apply()
		' Set-up window for lower resolutions
		If Common.Settings.Main.Startup.FirstTimeRun Then
			' The flag is cleared before arranging, so the side-by-side layout is applied on the
			' first run only; PerformClick runs mnuView_ArrangeWindows_Click, which also opens the
			' viewer.
			Common.Settings.Main.Startup.FirstTimeRun = False
			mnuView_ArrangeWindows.PerformClick()
		End If
		' Saved window metrics are applied after the first-run arrangement.
		Common.Settings.Main.Metrics.Main.Apply(Me)
		' Both tool strip rows keep their room while Mono lays out the window.
		ToolStripContainer.TopToolStripPanel.MinimumSize = New Size(0, MenuStrip.Height + tbrService.Height)
		Common.Gui.UpdateNoItemsControlsText()
		' Initialise the plugin system
		Core.PluginSystem.Initialize()
		' Clean-up unused plugins
		Plugins.Handler.ClearUninstalled()
		' Load Plugins
		Plugins.Handler.Scan()
		' Plugin steps run in order: clear uninstalled plugins, scan, load stored metadata, then
		' initialise, so initialisation only sees plugins that are still installed and have their
		' metadata.
		Plugins.Handler.LoadMetadata()
		Plugins.Handler.Initialise()
		' Display categories
		Core.Categories.Display(lvwCategories, Nothing, True, False)
		' Start the Download Manager
		Core.Executive.Initialize()
		' Initialise services
		Core.Services.Initialise()
		' The service logo list only exists once Core.Services.Initialise has run, so it is
		' attached here rather than with the other image lists.
		lvwServices.SmallImageList = Core.Services.ServiceLogosImageList
		lvwServices.StateImageList = Core.Services.ServiceLogosImageList
		Core.Services.Display(lvwServices)
		' If news hasn't been read, show the news counter
		tssNews.Visible = Not Common.Settings.Main.Gui.LatestNewsHasBeenRead
		' If no plugins then clear the active service
		If lvwServices.Items.Count = 0 Then Core.Services.Active = Nothing
		' Show bots if necessary
		If Common.Settings.Main.Metrics.BotsOpen Then Common.Forms.ShowBots()
		' Bots and log windows reopen according to the open state stored in the metrics.
		If Common.Settings.Main.Metrics.LogOpen Then Common.Forms.ShowLog()
		' Finish
		graNoItemsAnimator_Value = graNoItems2.MiddleColor.B
		tmrGraNoItemsAnimator.Enabled = graNoItems2.Visible
		' The startup update-check timer is switched on last, after every subsystem above is
		' ready.
		tmrStartupUpdateCheck.Enabled = True
	End Sub

	''' <summary>
	''' The saved splitter distances are set once the window is shown, when its layout has settled.
	''' </summary>
	Private Sub Main_Shown(sender As Object, e As EventArgs) Handles Me.Shown
		' A collapsed categories panel ignores the distance, so it is opened while that is set.
		Dim categoriesCollapsed As Boolean = splitMenus.Panel2Collapsed
		splitMenus.Panel2Collapsed = False
		' A stored distance of zero or less leaves the designer's distance in place.
		If Common.Settings.Main.Metrics.Splitter1Distance > 0 Then SplitContainer1.SplitterDistance = Common.Settings.Main.Metrics.Splitter1Distance
		If Common.Settings.Main.Metrics.Splitter2Distance > 0 Then splitMenus.SplitterDistance = Common.Settings.Main.Metrics.Splitter2Distance
		' The panel's original collapsed state is put back after the distance has been set.
		splitMenus.Panel2Collapsed = categoriesCollapsed
	End Sub

	Private Sub Main_Resize(sender As Object, e As EventArgs) Handles Me.Resize
		' Every resize stretches the last column of each list to the new width.
		lvwServices.AutoSizeLastColumn(20)
		lvwCategories.AutoSizeLastColumn()
		lvwItems.AutoSizeLastColumn()
	End Sub

	''' <summary>
	''' Timers are stopped and the tray icon hidden first, so nothing ticks or shows during
	''' teardown.
	''' </summary>
	Private Sub Main_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
		tmrStartupUpdateCheck.Enabled = False
		tmrGraNoItemsAnimator.Enabled = False
		icnSystray.Visible = False
		If Core.PluginSystem.TIC IsNot Nothing AndAlso Core.PluginSystem.TIC.System IsNot Nothing Then
			' Plugins are told that shutdown has started before settings are saved and subsystems
			' are disposed; both objects are null-checked because startup may have stopped before
			' the plugin system existed.
			Core.PluginSystem.TIC.System._isShuttingDown = True
		End If
		Common.Logging.Save()
		If Common.Forms.Viewer IsNot Nothing Then Common.Forms.Viewer.Close()
		' Save program main settings.
		If Common.Settings.Main IsNot Nothing AndAlso Not Common.Settings.DoNotSave Then
			' Splitter distances are captured just before saving, and Main_Shown reads them back
			' on the next start.
			Common.Settings.Main.Metrics.Splitter1Distance = SplitContainer1.SplitterDistance
			Common.Settings.Main.Metrics.Splitter2Distance = splitMenus.SplitterDistance
			Common.Settings.Save()
			' Save Plug-in Handler Options
			Plugins.Handler.SaveMetadata()
		End If
		' Disposal goes from plugin handler to plugin system to download executive, and all three
		' run even when saving was skipped through DoNotSave.
		Plugins.Handler.Dispose()
		Core.PluginSystem.Dispose()
		Core.Executive.Dispose()
		Common.Locations.Cleanup()
		Try
			' As at startup, shell library errors are swallowed so closing always completes.
			Common.ShellPack.Dispose()
		Catch ex As Exception

		End Try
	End Sub

#End Region

#Region "Menu Clicks"

	Private Sub mnuFile_BackupRestore_Click(sender As Object, e As EventArgs) Handles mnuFile_BackupRestore.Click
		Common.Forms.ShowBackupRestore()
	End Sub

	Private Sub mnuFile_Exit_Click(sender As Object, e As EventArgs) Handles mnuFile_Exit.Click
		Close()
	End Sub

	Private Sub mnuTools_Categories_Click(sender As Object, e As EventArgs) Handles mnuTools_Categories.Click
		' The first selected category is handed to the categories form; with no selection it
		' receives Nothing.
		Dim category As Category = Nothing
		If lvwCategories.SelectedItems.Count > 0 Then
			category = lvwCategories.SelectedItems(0).Tag
		End If
		Common.Forms.ShowCategories(category)
	End Sub

	Private Sub mnuTools_PluginManager_Click(sender As Object, e As EventArgs) Handles mnuTools_PluginManager.Click
		Common.Forms.ShowPluginManager()
	End Sub

	Private Sub mnuTools_DupeChecker_Click(sender As Object, e As EventArgs) Handles mnuTools_DupeChecker.Click
		Common.Forms.ShowDupeChecker()
	End Sub

	Private Sub mnuTools_Options_Click(sender As Object, e As EventArgs) Handles mnuTools_Options.Click
		Common.Forms.ShowOptions()
		' The no-items text is rebuilt once ShowOptions returns, so it reflects any option
		' changes.
		Common.Gui.UpdateNoItemsControlsText()
	End Sub

	Friend Sub mnuView_Categories_Click(sender As Object, e As EventArgs) Handles mnuView_Categories.Click
		' The menu check state drives both the panel's collapse and the stored ShowCategoriesList
		' setting.
		mnuView_Categories.Checked = Not mnuView_Categories.Checked
		splitMenus.Panel2Collapsed = Not mnuView_Categories.Checked
		Common.Settings.Main.Gui.ShowCategoriesList = mnuView_Categories.Checked
		If mnuView_Categories.Checked Then lvwCategories.AutoSizeLastColumn(20)
	End Sub

	Private Sub mnuView_Viewer_Click(sender As Object, e As EventArgs) Handles mnuView_Viewer.Click
		Common.Forms.ShowViewer(Nothing)
	End Sub

	Private Sub mnuView_Bots_Click(sender As Object, e As EventArgs) Handles mnuView_Bots.Click
		Common.Forms.ShowBots()
	End Sub

	Private Sub mnuView_Log_Click(sender As Object, e As EventArgs) Handles mnuView_Log.Click
		Common.Forms.ShowLog()
	End Sub

	Private Sub mnuView_LatestNews_Click(sender As Object, e As EventArgs) Handles mnuView_LatestNews.Click
		Common.Forms.ShowNews()
	End Sub

	Private Sub mnuView_ArrangeWindows_Click(sender As Object, e As EventArgs) Handles mnuView_ArrangeWindows.Click
		' The viewer is created when missing, because the layout below positions it.
		If Common.Forms.Viewer Is Nothing Then Common.Forms.ShowViewer(Nothing)
		Dim screenWidth As Integer = Screen.FromControl(Me).WorkingArea.Width
		Dim screenHeight As Integer = Screen.FromControl(Me).WorkingArea.Height
		' Integer division splits the working area into halves: for a 1920x1040 area, the viewer
		' gets (0,0) at 960x1040 and this window gets (960,0) at 960x1040; an odd width leaves one
		' pixel column uncovered.
		Location = New Point(screenWidth \ 2, 0)
		Size = New Size(screenWidth \ 2, screenHeight)
		Common.Forms.Viewer.Location = New Point(0, 0)
		Common.Forms.Viewer.Size = New Size(screenWidth \ 2, screenHeight)
	End Sub

	Private Sub mnuHelp_Documentation_Manual_Click(sender As Object, e As EventArgs) Handles mnuHelp_Documentation_Manual.Click
		' The configured documentation file is preferred, index.html in the application
		' documentation folder comes next, and a not-found message is shown when neither exists.
		If VellaZa.Suite.FileSystem.IO.File.Exists(Common.Locations.File.Documentation) Then
			Common.Forms.ShowBrowser(Common.Locations.File.Documentation)
		ElseIf VellaZa.Suite.FileSystem.IO.File.Exists(Common.Locations.Path.ApplicationDocumentation + "\index.html") Then
			Common.Forms.ShowBrowser(Common.Locations.Path.ApplicationDocumentation + "\index.html")
		Else
			Common.Messages.Documentation_NotFound()
		End If
	End Sub

	Private Sub mnuHelp_Documentation_Changes_Click(sender As Object, e As EventArgs) Handles mnuHelp_Documentation_Changes.Click
		Common.Forms.ShowBrowser(Common.Locations.File.ChangeLog)
	End Sub

	Private Sub mnuHelp_CheckForUpdates_Click(sender As Object, e As EventArgs) Handles mnuHelp_CheckForUpdates.Click
		Common.Gui.Status("Checking for updates to The Image Collector and its plugins.")
		' DoEvents lets the status text paint before the update download begins, and IsAutoCheck =
		' False marks this as a check the user started.
		Application.DoEvents()
		Updates.Update.IsAutoCheck = False
		Updates.Update.DownloadInformation(False)
	End Sub

	Private Sub mnuHelp_About_Click(sender As Object, e As EventArgs) Handles mnuHelp_About.Click
		Common.Forms.ShowAbout()
	End Sub

	Private Sub mnuHelp_OnTheWeb_TIC_Click(sender As Object, e As EventArgs) Handles mnuHelp_OnTheWeb_TIC.Click
		VellaZa.Suite.FileSystem.Shell.LaunchBrowser("http://tic.example/")
	End Sub

	Private Sub mnuHelp_OnTheWeb_Plugins_Click(sender As Object, e As EventArgs) Handles mnuHelp_OnTheWeb_Plugins.Click
		VellaZa.Suite.FileSystem.Shell.LaunchBrowser("http://tic.example/premium.php")
	End Sub

	Private Sub mnuHelp_OnTheWeb_Account_Click(sender As Object, e As EventArgs) Handles mnuHelp_OnTheWeb_Account.Click
		VellaZa.Suite.FileSystem.Shell.LaunchBrowser("http://tic.example/account/")
	End Sub

	Private Sub mnuHelp_OnTheWeb_Forum_Click(sender As Object, e As EventArgs) Handles mnuHelp_OnTheWeb_Forum.Click
		VellaZa.Suite.FileSystem.Shell.LaunchBrowser("http://software.example/?id=theimagecollector&view=forum")
	End Sub

	Private Sub mnuHelp_OnTheWeb_Wiki_Click(sender As Object, e As EventArgs) Handles mnuHelp_OnTheWeb_Wiki.Click
		VellaZa.Suite.FileSystem.Shell.LaunchBrowser("http://software.example/?id=theimagecollector&view=wiki")
	End Sub

	Private Sub mnuBoss_Click(sender As Object, e As EventArgs) Handles mnuBoss.Click
		Common.Gui.ToggleBossMode()
	End Sub

#End Region

#Region "Thumbnails"

	Private Sub mnuDisplay_Tiles_Click(sender As Object, e As EventArgs) Handles mnuDisplay_Tiles.Click
		' Checkboxes are cleared first because a WinForms ListView rejects Tile view while
		' CheckBoxes is on.
		lvwItems.CheckBoxes = False
		Try
			lvwItems.View = View.Tile
		Catch ex As System.Exception
			' When the view change fails, the menu checks and the stored view mode are left as
			' they were.
			Common.Gui.Status($"Error setting display mode to Tile: {ex.Message}", Common.Gui.StatusType.Error)
			Return
		End Try
		mnuDisplay_LargeIcons.Checked = False
		mnuDisplay_Tiles.Checked = True
		Common.Settings.Main.Items.ViewMode = View.Tile
		' The chosen view is saved at once rather than waiting for the form to close.
		Common.Settings.Save()
	End Sub

	Private Sub mnuDisplay_LargeIcons_Click(sender As Object, e As EventArgs) Handles mnuDisplay_LargeIcons.Click
		' Same sequence as the Tile handler, with the roles of the two menu items swapped.
		lvwItems.CheckBoxes = False
		Try
			lvwItems.View = View.LargeIcon
		Catch ex As System.Exception
			Common.Gui.Status($"Error setting display mode to Large Icon: {ex.Message}", Common.Gui.StatusType.Error)
			Return
		End Try
		mnuDisplay_Tiles.Checked = False
		mnuDisplay_LargeIcons.Checked = True
		Common.Settings.Main.Items.ViewMode = View.LargeIcon
		Common.Settings.Save()
	End Sub

	Private Sub mnuDisplay_GroupByFormat_Click(sender As Object, e As EventArgs) Handles mnuDisplay_GroupByFormat.Click
		' Each click flips the check state, which then sets both the list's grouping and the saved
		' GroupByFormat value.
		mnuDisplay_GroupByFormat.Checked = Not mnuDisplay_GroupByFormat.Checked
		lvwItems.ShowGroups = mnuDisplay_GroupByFormat.Checked
		Common.Settings.Main.Items.GroupByFormat = mnuDisplay_GroupByFormat.Checked
		Common.Settings.Save()
	End Sub

#End Region

#Region "Main Menu and Toolbar Buttons"

	Private Sub mnuHide_Click(sender As Object, e As EventArgs) Handles mnuHide.Click
		' With a tray icon, hiding goes through the tray menu's toggle item; without one, both
		' windows are minimised so none stays on screen.
		If Common.Settings.Main.Gui.DisplaySystemTrayIcon Then
			ctxSystray_ToggleWindow.PerformClick()
		Else
			If Common.Forms.Viewer IsNot Nothing Then Common.Forms.Viewer.WindowState = FormWindowState.Minimized
			WindowState = FormWindowState.Minimized
		End If
	End Sub

	Private Sub mnuPremiumPack_Click(sender As Object, e As EventArgs) Handles mnuPremiumPack.Click
		Common.Forms.ShowPremiumPack()
	End Sub

	Private Sub tbrService_Download_Click(sender As Object, e As EventArgs) Handles tbrService_Download.Click
		' Fetching needs an active service and a selected service row; focus moves to the items
		' list only when GetItemsForActiveService returns True.
		If Core.Services.Active Is Nothing Then Exit Sub
		If lvwServices.SelectedItems.Count = 0 Then Exit Sub
		If Core.Items.GetItemsForActiveService() Then lvwItems.Focus()
	End Sub

	Private Sub tbrService_Previous_Click(sender As Object, e As EventArgs) Handles tbrService_Previous.Click
	End Sub

	Private Sub tbrService_Next_Click(sender As Object, e As EventArgs) Handles tbrService_Next.Click
	End Sub

	Private Sub tbrService_Settings_Click(sender As Object, e As EventArgs) Handles tbrService_Settings.Click
		Common.Forms.ShowPluginSettings(Core.Services.Active)
	End Sub

	Private Sub tbrService_Website_Click(sender As Object, e As EventArgs) Handles tbrService_Website.Click
		VellaZa.Suite.FileSystem.Shell.LaunchBrowser(Core.Services.Active.Information.ServiceWebsite)
	End Sub

	Private Sub tbrService_Information_Click(sender As Object, e As EventArgs) Handles tbrService_Information.Click
		Common.Forms.ShowPluginDetails(Core.Services.ActiveContainer)
	End Sub

#End Region

#Region "Services"

	Private Sub lvwServices_MouseEnter(sender As Object, e As EventArgs) Handles lvwServices.MouseEnter
		If Common.Settings.Main.Gui.AutoFocusUiElements Then lvwServices.Focus()
	End Sub

	Private Sub lvwServices_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvwServices.SelectedIndexChanged
		' Every row's state image is cleared and only the selected row gets index 1, inside
		' BeginUpdate/EndUpdate so the list repaints once.
		lvwServices.BeginUpdate()
		For Each listViewItem As ListViewItem In lvwServices.Items
			listViewItem.StateImageIndex = -1
		Next
		If lvwServices.SelectedItems.Count > 0 Then
			lvwServices.SelectedItems(0).StateImageIndex = 1
		End If
		lvwServices.EndUpdate()
		If lvwServices.SelectedItems.Count > 0 Then
			' Changing from one row to another raises SelectedIndexChanged for the deselection and
			' again for the selection, so plugins can receive a Nothing event just before the new
			' service.
			Core.Services.Active = lvwServices.SelectedItems(0).Tag
			Core.PluginSystem.TIC.Services.RaiseEvent_ItemSelected(lvwServices.SelectedItems(0), Core.Services.Active)
		Else
			Core.Services.Active = Nothing
			Core.PluginSystem.TIC.Services.RaiseEvent_ItemSelected(Nothing, Nothing)
		End If
	End Sub

	Private Sub lvwServices_DoubleClick(sender As Object, e As EventArgs) Handles lvwServices.DoubleClick
		' A double-click only works as the Download button would while that button is visible and
		' enabled, reusing its click handler's guards.
		If tbrService_Download.Visible Then
			If Not tbrService_Download.Enabled Then Exit Sub
			tbrService_Download.PerformClick()
		End If
	End Sub

	Private Sub lvwServices_MouseUp(sender As Object, e As MouseEventArgs) Handles lvwServices.MouseUp
		If e.Button = MouseButtons.Right Then
			' A right-click opens the service options drop-down when it has entries, first setting
			' a flag to mark it as opened by right-click; with no entries it starts a download
			' instead.
			If tbrService_Options.DropDownItems.Count > 0 Then
				Common.Gui.ServiceOptionsInvokedViaRightClick = True
				tbrService_Options.ShowDropDown()
			Else
				tbrService_Download.PerformClick()
			End If
		End If
	End Sub

	Private Sub lvwServices_KeyUp(sender As Object, e As KeyEventArgs) Handles lvwServices.KeyUp
		' Key presses go to the shared keyboard handler, as they do for the categories list.
		Core.Keyboard.HandleInput(e)
	End Sub

#End Region

#Region "Categories"

	Private Sub lvwCategories_MouseEnter(sender As Object, e As EventArgs) Handles lvwCategories.MouseEnter
		If Common.Settings.Main.Gui.AutoFocusUiElements Then lvwCategories.Focus()
	End Sub

	Private Sub lvwCategories_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvwCategories.SelectedIndexChanged
		' Same marker logic as the services list, but the plugin event is raised before EndUpdate,
		' so plugin handlers run while the list is still held in update mode.
		lvwCategories.BeginUpdate()
		For Each listViewItem As ListViewItem In lvwCategories.Items
			listViewItem.StateImageIndex = -1
		Next
		If lvwCategories.SelectedItems.Count > 0 Then
			lvwCategories.SelectedItems(0).StateImageIndex = 1
			Core.Categories.Active = lvwCategories.SelectedItems(0).Tag
			Core.PluginSystem.TIC.Categories.RaiseEvent_CategorySelected(lvwCategories.SelectedItems(0), Core.Categories.Active)
		Else
			Core.Categories.Active = Nothing
			Core.PluginSystem.TIC.Categories.RaiseEvent_CategorySelected(Nothing, Nothing)
		End If
		lvwCategories.EndUpdate()
	End Sub

	Private Sub lvwCategories_DoubleClick(sender As Object, e As EventArgs) Handles lvwCategories.DoubleClick
		' Exit if double-click action is set to "No action"
		If Core.Categories.Active Is Nothing Then Exit Sub
		' Any action other than opening the folder opens the categories form.
		If Common.Settings.Main.Categories.CategoryMouseDoubleClickAction = Category.CategoryAction.None Then Exit Sub
		' Opening the folder first warns when Directory is empty, then reports an error when
		' RealDirectory does not exist, and only then hands the work to the context menu's
		' open-folder item.
		If Common.Settings.Main.Categories.CategoryMouseDoubleClickAction = Category.CategoryAction.OpenCategoryFolder Then ' Open the category folder
			If Core.Categories.Active.Directory.IsEmpty() Then
				Common.Gui.Status($"The selected ""{Core.Categories.Active.Name}"" category does not have a directory specified.", Common.Gui.StatusType.Warning)
			ElseIf Not VellaZa.Suite.FileSystem.IO.Directory.Exists(Core.Categories.Active.RealDirectory) Then
				Common.Gui.Status($"The directory for the ""{Core.Categories.Active.Name}"" category does not exist.", Common.Gui.StatusType.Error)
			Else
				Common.Gui.Status($"Opened folder for the ""{Core.Categories.Active.Name}"" category.")
				ctxCategories_OpenFolder.PerformClick()
			End If
		Else
			If lvwCategories.SelectedItems.Count > 0 Then
				Common.Forms.ShowCategories(lvwCategories.SelectedItems(0).Tag)
			Else
				Common.Forms.ShowCategories(Nothing)
			End If
			' After the categories form, the list is redisplayed with the category that is
			' selected at that moment.
			Dim category As Category = Nothing
			If lvwCategories.SelectedItems.Count > 0 Then
				category = lvwCategories.SelectedItems(0).Tag
			End If
			Core.Categories.Display(lvwCategories, category, False, False)
		End If
	End Sub

	Private Sub lvwCategories_BeforeLabelEdit(sender As Object, e As LabelEditEventArgs) Handles lvwCategories.BeforeLabelEdit
		' While item counts are shown, the name is edited in a dialog seeded with category.Name
		' rather than with the row text, and the in-place edit is always cancelled.
		If Common.Settings.Main.Categories.ShowItemCounts Then
			Dim listViewItem As ListViewItem = lvwCategories.Items(e.Item)
			Dim category As Category = listViewItem.Tag
			lvwCategories.Refresh()
			Dim newName As String = VellaZa.Suite.Controls.Input.ShowDialog("New Name",
				$"Enter or modify the {category.Name} category's name.",
				category.Name, My.Resources.bullet_square_glass_grey48,
				CType(32, VellaZa.Suite.Controls.Input.InputBoxOptions))
			' A Nothing result means the dialog was cancelled and the name stays as it is;
			' otherwise the row text is rebuilt from category.ToString and categories are saved.
			If Not newName Is Nothing Then
				category.Name = newName
				listViewItem.Text = category.ToString
				Core.Categories.Save()
			End If
			e.CancelEdit = True
		End If
	End Sub

	Private Sub lvwCategories_AfterLabelEdit(sender As Object, e As LabelEditEventArgs) Handles lvwCategories.AfterLabelEdit
		If lvwCategories.SelectedItems.Count = 0 Then Exit Sub
		' Label is Nothing when the user abandons the edit; an empty label is refused as well.
		If e.Label Is Nothing OrElse e.Label.Length = 0 Then
			e.CancelEdit = True
			Return
		End If
		' An unchanged label is cancelled so that no needless save occurs.
		If e.Label = lvwCategories.Items(e.Item).Text Then
			e.CancelEdit = True
			Return
		End If
		' The category object is renamed and saved, while the list keeps the edited label because
		' the edit is not cancelled.
		DirectCast(lvwCategories.Items(e.Item).Tag, Category).Name = e.Label
		Core.Categories.Save()
	End Sub

	Private Sub lvwCategories_KeyUp(sender As Object, e As KeyEventArgs) Handles lvwCategories.KeyUp
		Core.Keyboard.HandleInput(e)
	End Sub

	Private Sub lvwCategories_DragOver(sender As Object, e As DragEventArgs) Handles lvwCategories.DragOver
		' preDragDropItem records the list's first item on every drag-over, so DragDrop and
		' DragLeave can call Select(False) on it once the drag ends.
		preDragDropItem = lvwCategories.GetFirstItem()
		' Drag coordinates arrive in screen space and are converted to the list's client space
		' before the hit test; when no row is under the pointer, the effect is left unchanged.
		Dim point As Point = lvwCategories.PointToClient(New Point(e.X, e.Y))
		Dim listViewItem As ListViewItem = lvwCategories.GetItemAt(point.X, point.Y)
		If Not listViewItem Is Nothing Then
			If Not e.Data.GetDataPresent(DataFormats.FileDrop) Then
				e.Effect = DragDropEffects.None
			Else
				Dim target As Category = listViewItem.Tag
				' KeyState bit 8 is the Ctrl key, as the status hint says: Ctrl with a source that
				' allows moving gives Move, otherwise Copy when allowed, otherwise None; the row
				' under the pointer is selected as the visible target.
				If (e.KeyState And 8) = 8 And (e.AllowedEffect And DragDropEffects.Move) = DragDropEffects.Move Then
					e.Effect = DragDropEffects.Move
					listViewItem.Select(False)
					Common.Gui.Status($"Release button to move the file(s) into the {target.Name} category...")
				ElseIf (e.AllowedEffect And DragDropEffects.Copy) = DragDropEffects.Copy Then
					e.Effect = DragDropEffects.Copy
					listViewItem.Select(False)
					Common.Gui.Status($"Release button to copy the file(s) into the {target.Name} category... [hold CTRL key to move]")
				Else
					e.Effect = DragDropEffects.None
				End If
			End If
		End If
	End Sub

	Private Sub lvwCategories_DragDrop(sender As Object, e As DragEventArgs) Handles lvwCategories.DragDrop
		' Ensure files are being dropped for this section.
		If Not e.Data.GetDataPresent(DataFormats.FileDrop) Then
			e.Effect = DragDropEffects.None
			Exit Sub
		End If
		' Set the file droplist.
		Dim sourcefiles As String()
		' Drop data that cannot be read as a string array ends the drop without any message.
		Try
			sourcefiles = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())
		Catch ex As Exception
			Exit Sub
		End Try
		If sourcefiles Is Nothing OrElse sourcefiles.Length = 0 Then Exit Sub
		Dim point As Point = lvwCategories.PointToClient(New Point(e.X, e.Y))
		Dim listViewItem As ListViewItem = lvwCategories.GetItemAt(point.X, point.Y)
		If listViewItem Is Nothing Then
			e.Effect = DragDropEffects.None
		Else
			Dim target As Category = listViewItem.Tag
			' The target must have a non-empty Directory and an existing folder; either failure is
			' reported in the status bar and nothing is copied.
			If target.Directory.IsEmpty() Then
				Common.Gui.Status($"The {target.Name} category's path is empty; cannot copy to it.")
				Exit Sub
			End If
			If Not target.DirectoryExists Then
				Common.Gui.Status($"The {target.Name} category's path does not exist; cannot copy to it.")
				Exit Sub
			End If
			Dim copyOrMove As Core.Categories.CopyFileTypes = Core.Categories.CopyFileTypes.Copy
			' The copy-or-move choice repeats the Ctrl test from DragOver, so the result matches
			' the effect the user saw.
			If (e.KeyState And 8) = 8 And (e.AllowedEffect And DragDropEffects.Move) = DragDropEffects.Move Then
				copyOrMove = Core.Categories.CopyFileTypes.Move
			End If
			Dim result As Integer = Core.Categories.CopyFileDropToCategory(sourcefiles, target, copyOrMove)
			' The returned count picks the wording: 0 gives "No items", 1 gives "One item", and
			' 1234 gives "1,234 items" through the N0 format, with the separator depending on
			' culture.
			Select Case result
				Case 0
					Common.Gui.Status($"No items were {If(copyOrMove = Core.Categories.CopyFileTypes.Copy, "copied", "moved")} to the {target.Name} category.")
				Case 1
					Common.Gui.Status($"One item was {If(copyOrMove = Core.Categories.CopyFileTypes.Copy, "copied", "moved")} to the {target.Name} category.")
				Case Else
					Common.Gui.Status($"{result.ToString("N0")} items were {If(copyOrMove = Core.Categories.CopyFileTypes.Copy, "copied", "moved")} to the {target.Name} category.")
			End Select
			' The row recorded during drag-over is reselected after the drop.
			If Not preDragDropItem Is Nothing Then preDragDropItem.Select(False)
		End If
	End Sub

	Private Sub lvwCategories_DragLeave(sender As Object, e As EventArgs) Handles lvwCategories.DragLeave
		' Leaving the list mid-drag also reselects the recorded row.
		If Not preDragDropItem Is Nothing Then preDragDropItem.Select(False)
	End Sub

#End Region

#Region "Items"

	Private Sub lvwItems_MouseEnter(sender As Object, e As EventArgs) Handles lvwItems.MouseEnter
		If Common.Settings.Main.Gui.AutoFocusUiElements Then lvwItems.Focus()
	End Sub

	Private Sub lvwItems_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvwItems.SelectedIndexChanged
		If lvwItems.SelectedItems.Count > 0 Then
			' Each row's Tag must hold an Item for DirectCast to succeed; with no selection,
			' SelectedItem is cleared and plugins receive a Nothing event.
			Core.Items.SelectedItem = DirectCast(lvwItems.SelectedItems(0).Tag, Item)
			Core.PluginSystem.TIC.Items.RaiseEvent_ItemSelected(lvwItems.SelectedItems(0), Core.Items.SelectedItem)
		Else
			Core.Items.SelectedItem = Nothing
			Core.PluginSystem.TIC.Items.RaiseEvent_ItemSelected(Nothing, Nothing)
		End If
	End Sub

#End Region

End Class
End Namespace
