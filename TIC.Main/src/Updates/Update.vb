' Checks a remote update feed on a BackgroundWorker and decides which application, documentation
' and plugin updates to offer. DownloadInformation starts the worker, and its DoWork downloads the
' feed to a file, loads it into the shared Update, deletes the file, then compares versions with
' the running app, the local documentation and the installed plugins. Messages and the news
' indicator run through the main form's Invoke. RunWorkerCompleted re-enables the menu item that
' DownloadInformation disabled.
Imports VellaZa.Suite.Controls.ExtensionMethodsStringEmpty
Imports VellaZa.Suite.Core
Imports VellaZa.Suite.Core.ExtensionMethods
Imports VellaZa.Suite.FileSystem
Imports VellaZa.Suite.Network.Http
Imports TIC.Main.Common

Namespace Updates

Friend Class Update

#Region "Properties"

	Friend Shared Property Update As UpdateInformation
	Friend Shared WithEvents WorkerUpdateCheck As ComponentModel.BackgroundWorker
	Private Shared Property Downloader As Downloader
	Friend Shared Property IsAutoCheck As Boolean
	Friend Shared Property News As String
	Friend Shared Property DocumentationVersion As Version

#End Region


#Region "Methods"

	''' <summary>
	''' Runs a quiet check when none was ever recorded, when the clock is now earlier than the last
	''' check, or when at least CheckForUpdatesDayFrequency whole days have passed. With a frequency
	''' of 7, a gap of 6 days 23 hours counts as 6 and skips the check.
	''' </summary>
	Friend Shared Sub StartupUpdateCheck()

		Dim do_check As Boolean

		If Settings.Main.Network.LastAutoUpdateCheck Is Nothing Then
			do_check = True
		Else
			Dim dayssincelastcheck As Integer = DateTime.Now.Subtract(Settings.Main.Network.LastAutoUpdateCheck.Value).Days
			If dayssincelastcheck >= 0 Then
				If dayssincelastcheck >= Settings.Main.Startup.CheckForUpdatesDayFrequency Then do_check = True
			Else
				do_check = True
			End If
		End If

		If do_check = True Then
			' Marks the check as automatic so DoWork stores its time in LastAutoUpdateCheck.
			IsAutoCheck = True
			DownloadInformation(True)
		End If

	End Sub

	''' <summary>
	''' Begins the procedure to retrieve the update information.
	''' </summary>
	''' <param name="quiet">Stops the notification if no updates are available and shows the updater if updates are found</param>
	Friend Shared Sub DownloadInformation(ByVal quiet As Boolean)
		' Downloader is set only while DoWork downloads, so a request made during a download is
		' ignored.
		If Downloader Is Nothing Then
			Common.Forms.Main.mnuHelp_CheckForUpdates.Enabled = False
			WorkerUpdateCheck = New ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = False}
			WorkerUpdateCheck.RunWorkerAsync(quiet)
		End If
	End Sub

	''' <summary>
	''' Loads the update information from the disk.
	''' </summary>
	Friend Shared Sub Load()
		' If loading fails, the error is shown on the UI thread and Update keeps its previous
		' value.
		Try
			Update = VellaZa.Suite.FileSystem.IO.File.Serializer.LoadJson(Of UpdateInformation)(Locations.File.UpdateInformation)
		Catch ex As Exception
			Common.Forms.Main.Invoke(Sub() Messages.Serialisation_Error("Update.Load", ex.Message))
		End Try
	End Sub

	''' <summary>
	''' Saves the update information to disk.
	''' </summary>
	Friend Shared Sub Save()
		Update.SaveAsJson(Locations.File.UpdateInformation)
	End Sub

	Private Shared Function DoesAppMeetPluginVersionRequirements(ByVal updateItem As UpdateItem) As Boolean
		' An item with no minimum app version suits every app version.
		If updateItem.RequiresMinAppVersion Is Nothing Then Return True
		Return My.Application.Info.Version >= updateItem.RequiresMinAppVersion
	End Function

	''' <summary>
	''' Get's the documentation version. Used to determine if the local version is up to date.
	''' </summary>
	Friend Shared Sub GetDocumentationVersion()
		' An empty or unparsable file leaves DocumentationVersion as Nothing, which DoWork treats
		' as documentation needing an update.
		Dim versionText As String = Locations.File.DocumentationVersion.LoadAsString()
		If versionText.IsEmpty Then
			DocumentationVersion = Nothing
		Else
			Try
				DocumentationVersion = Version.Parse(versionText)
			Catch ex As Exception
				DocumentationVersion = Nothing
			End Try
		End If
	End Sub

	''' <summary>
	''' Shows the news indicator when the downloaded news differs from the stored text or is still unread, then
	''' stores it as unread.
	''' </summary>
	Private Shared Sub ShowNewsIfUpdated()
		Common.Forms.Main.tssNews.Visible = Settings.Main.Gui.LatestNews <> News OrElse Not Settings.Main.Gui.LatestNewsHasBeenRead
		If Settings.Main.Gui.LatestNews <> News Then
			Settings.Main.Gui.LatestNews = News
			Settings.Main.Gui.LatestNewsHasBeenRead = False
		End If

	End Sub

	Private Shared Sub WorkerUpdateCheck_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles WorkerUpdateCheck.DoWork

		Dim quiet As Boolean = CType(e.Argument, Boolean)

		Downloader = New Downloader("https://updates.example/downloads/updates/TheImageCollector/information.jso", Locations.File.UpdateInformation)

		' Downloader is cleared right after the download so DownloadInformation can start another
		' check.
		Dim success As Boolean = Downloader.Download

		Downloader = Nothing

		If success = False Then
			If quiet = False Then Common.Forms.Main.Invoke(Sub() Messages.Update_ErrorDownloadingInformation())
			Exit Sub
		End If

		Load()

		VellaZa.Suite.FileSystem.IO.File.Delete(Locations.File.UpdateInformation)

		News = Update.News

		GetDocumentationVersion()

		Dim updatesAvailable As New List(Of UpdateItem)

		' Application update
		If Update.Items.Count > 0 AndAlso Update.Items(0).IsApplicationUpdate = True Then
			' Only the first item can be the application update, and it is offered when its
			' NewVersion exceeds the running ProductVersion.
			Update.Items(0).OldVersion = Version.Parse(Application.ProductVersion)
			If Update.Items(0).NewVersion > Update.Items(0).OldVersion Then
				Update.Items(0).Logo16 = My.Resources.Logo16
				updatesAvailable.Add(Update.Items(0))
			End If
		End If

		' Documentation
		If Update.Items.Count > 0 Then
			For Each it As UpdateItem In Update.Items
				' The first item whose group contains "documentation" in any letter case and is
				' newer than the local documentation is offered, or the first such item at all if
				' no local version is known.
				If it.Group.ToLower.Contains("documentation") = True Then
					If DocumentationVersion Is Nothing OrElse it.NewVersion > DocumentationVersion Then
						it.Logo16 = My.Resources.help
						it.OldVersion = DocumentationVersion
						updatesAvailable.Add(it)
						Exit For
					End If
				End If
			Next
		End If

		' Plugins
		Dim pluginUpdate As UpdateItem = Nothing
		' For each installed plugin, the first item that meets its app version requirement and has
		' a matching non-empty GUID is taken. It is offered only if newer than the installed
		' version, then pluginUpdate is reset for the next plugin.
		For Each p As Plugins.Container In Plugins.Handler.List
			For Each u As UpdateItem In Update.Items
				If DoesAppMeetPluginVersionRequirements(u) Then
					If u.IsPlugin AndAlso u.PluginGuid.IsEmpty = False AndAlso u.PluginGuid = p.Guid Then
						u.Logo16 = p.IPack.Information.Logo16
						u.OldVersion = p.Version
						pluginUpdate = u
						Exit For
					End If
				End If
			Next
			If Not pluginUpdate Is Nothing Then
				If pluginUpdate.NewVersion > p.Version Then updatesAvailable.Add(pluginUpdate)
				pluginUpdate = Nothing
			End If
		Next

		' New plugins
		For Each u As UpdateItem In Update.Items
			' Items that are not the application update, do not require a previous install, match
			' no installed plugin GUID and are not documentation are offered as new plugins,
			' skipping any already added.
			If DoesAppMeetPluginVersionRequirements(u) Then
				If u.IsApplicationUpdate = False AndAlso u.RequiresPrevious = False Then
					Dim foundInList As Boolean = False
					For Each p As Plugins.Container In Plugins.Handler.List
						If p.Guid = u.PluginGuid Then foundInList = True
					Next
					If foundInList = False Then
						If u.Group.ToLower.Contains("documentation") = False Then
							If Not updatesAvailable.Contains(u) Then
								u.Logo16 = My.Resources.component_blue
								updatesAvailable.Add(u)
							End If
						End If
					End If
				End If
			End If
		Next

		If updatesAvailable.Count > 0 Then
			If updatesAvailable.Count > 0 Then Common.Forms.ShowUpdater(updatesAvailable, Update)
		Else
			If quiet = False Then Common.Forms.Main.Invoke(Sub() Messages.Update_NoUpdatesAvailable())
		End If

		' Only automatic checks record the time, so a manual check does not delay the next
		' automatic one.
		If IsAutoCheck Then
			Settings.Main.Network.LastAutoUpdateCheck = DateTime.Now
		End If

		Common.Forms.Main.Invoke(Sub() ShowNewsIfUpdated())

	End Sub

	Private Shared Sub WorkerUpdateCheck_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles WorkerUpdateCheck.ProgressChanged

	End Sub

	Private Shared Sub WorkerUpdateCheck_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles WorkerUpdateCheck.RunWorkerCompleted
		Common.Forms.Main.mnuHelp_CheckForUpdates.Enabled = True
	End Sub

#End Region


End Class


End Namespace
