' Lets the user choose backup or restore mode, pick a .tbf file, and run the operation from the
' footer's second button. The footer handler checks the input, then calls DoBackup or DoRestore.
' DoBackup packs the selected settings, categories, plugin and icon items into an archive with an
' external archiver tool. DoRestore unpacks the chosen file into the application data folder. Both
' read the file text box, which load fills with a dated desktop path. A successful backup closes
' the form, and a successful restore sets DoNotSave and prepares the application to restart.
Namespace Forms
Friend Class BackupRestore

    Private Sub BackupRestore_Load(sender As Object, e As EventArgs) Handles Me.Load

        graFooter.SetupDefaultButtons()
        ' Month and day are padded to two digits, so the fifth of March gives a name ending
        ' "-03-05.tbf".
        Me.txtFile_File.Text = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop),
                                               "The Image Collector - " & Date.Now.Year.ToString & "-" & Date.Now.Month.ToString("00") &
                                               "-" & Date.Now.Day.ToString("00") & ".tbf")

    End Sub

    Private Sub BackupRestore_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub cmdFile_File_Click(sender As Object, e As EventArgs) Handles cmdFile_File.Click

        If Me.radBackup.Checked Then
            ' Backup uses the save dialog and restore uses the open dialog, each starting at the
            ' typed path. The text box changes only on OK, so cancelling keeps the current path.
            If Me.txtFile_File.TextLength > 0 Then Me.dlgSave.FileName = Me.txtFile_File.Text
            If Me.dlgSave.ShowDialog(Me) = DialogResult.OK Then Me.txtFile_File.Text = Me.dlgSave.FileName

        Else
            If Me.txtFile_File.TextLength > 0 Then Me.dlgOpen.FileName = Me.txtFile_File.Text
            If Me.dlgOpen.ShowDialog(Me) = DialogResult.OK Then Me.txtFile_File.Text = Me.dlgOpen.FileName

        End If

    End Sub

    Private Sub radBackup_CheckedChanged(sender As Object, e As EventArgs) Handles radBackup.CheckedChanged

        Me.grpBackup.Enabled = True
        Me.grpRestore.Enabled = False
        Me.grpFile.Text = "Backup File"

    End Sub

    Private Sub radRestore_CheckedChanged(sender As Object, e As EventArgs) Handles radRestore.CheckedChanged

        Me.grpBackup.Enabled = False
        Me.grpRestore.Enabled = True
        Me.grpFile.Text = "Restoration File"

    End Sub

    Private Sub graFooter_Button2Clicked(sender As Object, e As EventArgs) Handles graFooter.Button2Clicked

        If Me.radBackup.Checked Then
            ' Backup needs at least one option ticked, and that is checked before the file path.
            If Not Me.chkBackup_Settings.Checked AndAlso Not Me.chkBackup_Categories.Checked AndAlso Not Me.chkBackup_Plugins.Checked AndAlso Not Me.chkBackup_Icons.Checked Then
                Common.Messages.BackupRestore_NoBackupOptionsSelected()
            Else
                If Me.txtFile_File.TextLength = 0 Then
                    Common.Messages.BackupRestore_EnterABackupFile()
                Else
                    DoBackup()
                End If
            End If
        Else
            If Me.txtFile_File.TextLength = 0 Then
                Common.Messages.BackupRestore_SelectARestoreBackupFile()
            Else
                ' Restore needs an existing file and confirmation, and any answer other than No
                ' goes ahead.
                If Not VellaZa.Suite.FileSystem.IO.File.Exists(Me.txtFile_File.Text) Then
                    Common.Messages.BackupRestore_RestoreFileDoesNotExist()
                Else
                    If Common.Messages.BackupRestore_ConfirmBackupRestoration() <> DialogResult.No Then DoRestore()
                End If
            End If
        End If

    End Sub

    Private Sub DoBackup()

        ' The form is disabled and messages are pumped so the wait cursor and disabled state show
        ' before the blocking compression starts.
        Me.Cursor = Cursors.WaitCursor
        Me.Enabled = False
        Me.Refresh()
        Application.DoEvents()

        Dim objBackup As New VellaZa.Suite.FileSystem.IO.File.Archive(Common.Locations.Tools.Archiver) With {.Filename = Me.txtFile_File.Text}

        ' The settings and categories files are added only if they exist. The plugins folder,
        ' plugin metadata and icons folder are added without a check.
        If Me.chkBackup_Settings.Checked Then If VellaZa.Suite.FileSystem.IO.File.Exists(Common.Locations.File.SettingsJson) Then objBackup.Items.Add(Common.Locations.File.SettingsJson)
        If Me.chkBackup_Categories.Checked Then If VellaZa.Suite.FileSystem.IO.File.Exists(Common.Locations.File.CategoriesJson) Then objBackup.Items.Add(Common.Locations.File.CategoriesJson)
        If Me.chkBackup_Plugins.Checked Then
            objBackup.Items.Add(Common.Locations.Path.ApplicationDataPlugins)
            objBackup.Items.Add(Common.Locations.File.PluginMetadataJson)
        End If
        If Me.chkBackup_Icons.Checked Then objBackup.Items.Add(Common.Locations.Path.ApplicationDataIcons)

        Dim result As VellaZa.Suite.FileSystem.IO.File.Archive.ArchiveResult
        Try
            result = objBackup.Compress
        Catch ex As Exception
            ' An exception from Compress is reported, and the form is re-enabled before returning,
            ' because otherwise it would stay disabled with a wait cursor.
            Common.Messages.BackupRestore_RestoreFailed_NoItemsToBackup(ex)

            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Exit Sub
        End Try

        ' Enabled again before Close, which Mono ignores on a disabled form.
        Me.Enabled = True
        Me.Cursor = Cursors.Default

        If result.Successful Then
            Common.Messages.BackupRestore_BackupSuccessful()
            Me.Close()
        Else
            ' The archiver output has its line breaks turned into commas, so the extended
            ' information stays on one log line after the message.
            Common.Logging.Add(String.Format("Backup Failed: {0}{1}{2}  Extended Information: ", result.Message, vbCrLf, vbCrLf) &
                               objBackup.OutputStandardAsLine.Replace(vbCrLf, ", ").Replace(vbCr, ", ").Replace(vbLf, " , "))
            Common.Messages.BackupRestore_BackupFailed()
        End If

    End Sub

    Private Sub DoRestore()

        ' Unpacking into the application data root puts the archived settings, categories, plugins
        ' and icons back under that folder.
        Dim objRestore As New VellaZa.Suite.FileSystem.IO.File.Archive(Common.Locations.Tools.Archiver) With {.Filename = Me.txtFile_File.Text,
                                                                                                .DecompressionDestination = Common.Locations.Path.ApplicationData}

        If objRestore.Decompress() Then
            Common.Messages.BackupRestore_RestoreSuccessful()
            ' DoNotSave is set before PrepareForRestart is called.
            Common.Settings.DoNotSave = True
            Common.Forms.PrepareForRestart(True)
        Else
            Common.Messages.BackupRestore_RestoreFailed()
        End If

    End Sub

End Class
End Namespace
