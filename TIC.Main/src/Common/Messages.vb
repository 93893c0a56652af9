Namespace Common

    ''' <summary>
    ''' The program's message boxes. Questions return the button the user chose.
    ''' </summary>
    Friend Class Messages

        ''' <summary>
        ''' Caption shared by the start-up and serialisation boxes. Every other box passes its own
        ''' caption, such as "Categories" or "Updater".
        ''' </summary>
        Private Const TITLE As String = "The Image Collector"

        ''' <summary>
        ''' Every helper below goes through this wrapper. Functions pass the chosen button back to
        ''' the caller, and Subs discard it because they offer only OK. The call is modal, so the
        ''' caller waits until the box is closed.
        ''' </summary>
        Private Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return MessageBox.Show(text, caption, buttons, icon)
        End Function

#Region " Start-up, settings and files "

        ''' <summary>
        ''' An OK-only warning. The caller decides what happens after it is dismissed.
        ''' </summary>
        Friend Shared Sub Startup_IncorrectDotNetFramework()
            Show("The list of services could not be set up. Please make sure version 4.5.2 (or later) of the Microsoft .NET Framework is installed.", TITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Sub

        ''' <summary>
        ''' The source goes in parentheses, then a blank line, then the message. For example, source
        ''' "Categories.json" and message "Access denied" give "...writing data (Categories.json):",
        ''' an empty line, then "Access denied".
        ''' </summary>
        Friend Shared Sub Serialisation_Error(source As String, message As String)
            Show($"There was an error while reading or writing data ({source}):{vbNewLine}{vbNewLine}{message}", TITLE, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub

        ''' <summary>
        ''' The file name portable_mode.txt is written into the text as a literal. This box uses its
        ''' own "Portable Mode" caption, not TITLE.
        ''' </summary>
        Friend Shared Sub Portable_CouldNotCreateFile()
            Show("Portable mode could not be enabled: the file portable_mode.txt could not be created in the program's folder.", "Portable Mode", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub

        Friend Shared Sub Documentation_NotFound()
            Show("The documentation could not be found. Please reinstall The Image Collector or check for updates.", "Documentation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Sub

        Friend Shared Sub Viewer_NoWebmHandler()
            Show("There doesn't seem to be an application installed to handle .webm files. Set a WebM viewer in the options.", "WebM Viewer", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Sub

        ''' <summary>
        ''' When the bot has no item, "(none)" is shown and FullUrl is never read. The bot's own
        ''' ToString heads the text. A DownloadProgress of 40 appears as "Progress: 40%".
        ''' </summary>
        Friend Shared Sub Bots_BotInformation(bot As Core.Bot)
            Dim item = If(bot.Item Is Nothing, "(none)", bot.Item.FullUrl)
            Show($"{bot}{vbNewLine}{vbNewLine}Progress: {bot.DownloadProgress}%{vbNewLine}Item: {item}", "Bot Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

#End Region

#Region " Categories "

        Friend Shared Sub Category_NoneSelected()
            Show("Please select a category first.", "Categories", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        ''' <summary>
        ''' The doubled quotes put literal quotation marks around the name, so a category named Cats
        ''' reads: The "Cats" category has no existing folder.
        ''' </summary>
        Friend Shared Sub Category_NoDirectorySpecified(category As Plugins.Category)
            Show($"The ""{category.Name}"" category has no existing folder. Edit the category to set its folder.", "Categories", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Sub

        ''' <summary>
        ''' Returns Yes or No, and the caller decides whether to remove the category. The text says
        ''' the folder's files are kept; nothing here touches them.
        ''' </summary>
        Friend Shared Function Category_ConfirmRemoval(category As Plugins.Category) As DialogResult
            Return Show($"Remove the ""{category.Name}"" category? The files in its folder are kept.", "Remove Category", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        End Function

        ''' <summary>
        ''' Forms.Categories.AreCategoriesValid calls this at the first unnamed category, then
        ''' selects that item and focuses the name box.
        ''' </summary>
        Friend Shared Sub Category_NoNameSpecified()
            Show("Every category needs a name.", "Categories", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Sub

#End Region

#Region " Reverse image search "

        ''' <summary>
        ''' Information only. The search needs the downloaded file, so the caller must stop until a
        ''' local file exists.
        ''' </summary>
        Friend Shared Sub ReverseImageSearch_EmptyLocalFileName()
            Show("Preview or download the image first: the search uploads the downloaded file.", "Reverse Image Search", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        ''' <summary>
        ''' Yes or No is returned for the caller to act on. Nothing here records the answer.
        ''' </summary>
        Friend Shared Function ReverseImageSearch_FirstTimeUsed() As DialogResult
            Return Show("A reverse image search uploads the image to Google. Do you agree to upload images for searching?", "Reverse Image Search", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        End Function

        Friend Shared Sub ReverseImageSearch_EmptyResult()
            Show("The reverse image search did not return a result.", "Reverse Image Search", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Sub

#End Region

#Region " Backup and restore "

        ''' <summary>
        ''' Shown under the "Backup" caption. The restore-side boxes use "Restore".
        ''' </summary>
        Friend Shared Sub BackupRestore_NoBackupOptionsSelected()
            Show("Select at least one item to back up.", "Backup", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        Friend Shared Sub BackupRestore_EnterABackupFile()
            Show("Enter the file to back up to.", "Backup", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        Friend Shared Sub BackupRestore_SelectARestoreBackupFile()
            Show("Select the backup file to restore.", "Restore", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        Friend Shared Sub BackupRestore_RestoreFileDoesNotExist()
            Show("The selected backup file does not exist.", "Restore", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Sub

        ''' <summary>
        ''' Returns Yes or No. Per the text, a Yes leads to replacing settings, categories, plugins
        ''' and icons, then a restart.
        ''' </summary>
        Friend Shared Function BackupRestore_ConfirmBackupRestoration() As DialogResult
            Return Show("Restoring replaces the current settings, categories, plugins and icons, and restarts The Image Collector. Continue?", "Restore", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        End Function

        ''' <summary>
        ''' The exception's Message follows a blank line under the "Backup" caption. The box shows
        ''' only the text, not the exception type or stack.
        ''' </summary>
        Friend Shared Sub BackupRestore_RestoreFailed_NoItemsToBackup(ex As Exception)
            Show("The backup could not be created:" & vbNewLine & vbNewLine & ex.Message, "Backup", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub

        Friend Shared Sub BackupRestore_BackupSuccessful()
            Show("The backup was created.", "Backup", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        Friend Shared Sub BackupRestore_BackupFailed()
            Show("The backup failed.", "Backup", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub

        Friend Shared Sub BackupRestore_RestoreSuccessful()
            ' Only informs the user. The restart itself is done by the caller after the box
            ' closes.
            Show("The backup was restored. The Image Collector will now restart.", "Restore", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        Friend Shared Sub BackupRestore_RestoreFailed()
            Show("The backup could not be restored.", "Restore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub

#End Region

#Region " Updates "

        ''' <summary>
        ''' Built with string concatenation, not interpolation. The two vbNewLine values leave a
        ''' blank line before the explanation of the day frequency, where 0 turns later checks off.
        ''' </summary>
        Friend Shared Function Update_FirstTimeAutoCheck() As DialogResult
            Return Show("Should The Image Collector check for updates now?" & vbNewLine & vbNewLine & "Whatever the answer, later starts check for updates as often as Tools > Options > Startup > CheckForUpdatesDayFrequency says (in days; 0 turns these checks off).", "Updates", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        End Function

        Friend Shared Sub Update_ErrorDownloadingInformation()
            Show("The update information could not be downloaded. Please try again later.", "Updates", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Sub

        Friend Shared Sub Update_NoUpdatesAvailable()
            Show("There are no updates available.", "Updates", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        Friend Shared Sub Updater_InstallApplicationUpdateFirst()
            ' Information only. The caller must keep the other updates back until the application
            ' update is installed.
            Show("Please install the application update first; the other updates can follow once it is installed.", "Updater", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        Friend Shared Sub Updater_ApplicationDownloadCorrupted()
            Show("The downloaded application update is corrupted. Please try again.", "Updater", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub

        Friend Shared Sub Updater_ApplicationDownloadedLaunching()
            ' The caller launches the update and closes the program once OK is pressed, since Show
            ' blocks until then.
            Show("The application update has been downloaded and will now be launched. The Image Collector will close.", "Updater", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        ''' <summary>
        ''' Returns Yes or No. The caller restarts only on Yes.
        ''' </summary>
        Friend Shared Function Updater_UpdatesReadyForInstallationRestartApp() As DialogResult
            Return Show("The updates are ready to be installed. Restart The Image Collector now to install them?", "Updater", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        End Function

#End Region

    End Class

End Namespace
