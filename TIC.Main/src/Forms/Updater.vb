Imports System.IO
Imports System.Net
Imports System.Threading
Imports VellaZa
Imports VellaZa.Suite.Controls
Imports VellaZa.Suite.Controls.ExtensionMethodsStringEmpty
Imports VellaZa.Suite.Core
Imports VellaZa.Suite.FileSystem
Imports VellaZa.Suite.Network

Namespace Forms
Class Updater
#Region "Enums and Structures"

    ''' <summary>
    ''' Signature matches StartDownloads so the worker thread can hand the method to
    ''' lvwUpdates.BeginInvoke and have it run again on the UI thread.
    ''' </summary>
    Private Delegate Sub StartDownloadsCB()

#End Region

#Region "Fields"

    ''' <summary>
    ''' Supplies the optional Notice text and NoticeUrl shown in the notice panel and opened by
    ''' labNotice_Click.
    ''' </summary>
    Private UpdateInfo As Updates.UpdateInformation

#End Region

#Region "Private Fields"

    Private UpdateItemList As List(Of Updates.UpdateItem)
    ''' <summary>
    ''' True when any item in UpdateItemList is an application update; set in PopulateUpdates, it
    ''' locks the check boxes in lvwUpdates_ItemChecked and decides in StartDownloads whether a
    ''' download ends the run.
    ''' </summary>
    Private AppUpdateAvailable As Boolean
    Private DownloadThread As Thread
    ''' <summary>
    ''' Stays False until Updater_Load finishes, so check changes made while the list is filled only
    ''' refresh the button state; StartDownloads and lvwUpdates_ItemChecked clear it around their
    ''' own Checked assignments so those changes are not treated as user clicks.
    ''' </summary>
    Private UserFired As Boolean

#End Region

#Region "Constructors"

    Sub New(ByVal updateItems As List(Of Updates.UpdateItem), ByVal updateInformation As Updates.UpdateInformation)
        InitializeComponent()
        Me.UpdateItemList = updateItems
        Me.UpdateInfo = updateInformation
    End Sub

#End Region

    Private Sub Updater_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.graFooter.SetupDefaultButtons()
        Me.PopulateUpdates()

        ' The notice panel appears only when there is notice text; the hand cursor appears only
        ' when a NoticeUrl also exists, since only then does a click do anything.
        If Me.UpdateInfo.Notice.IsNotEmpty()
            If Me.UpdateInfo.NoticeUrl.IsNotEmpty()
                Me.labNotice.Cursor = Cursors.Hand
                Me.graNotice.Cursor = Cursors.Hand
            End If

            Me.labNotice.Text = Me.UpdateInfo.Notice
            Me.graNotice.Visible = True
        End If

        Me.UserFired = True

    End Sub

    Private Sub Updater_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Clears the shared reference so it no longer points at this form once it closes.
        TIC.Main.Common.Forms.Updater = Nothing
    End Sub

    Private Sub lvwUpdates_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles lvwUpdates.ItemChecked
        ' The download button is usable only while at least one item is checked.
        Me.graFooter.Button2.Enabled = (Me.lvwUpdates.CheckedItems.Count > 0)
    
        If Me.UserFired AndAlso e.Item IsNot Nothing
            ' While an application update is listed, any user toggle is undone: application
            ' updates go back to checked and all other items to unchecked. UserFired is cleared
            ' first because setting Checked raises ItemChecked again.
            If Me.AppUpdateAvailable Then
                Me.UserFired = False
                e.Item.Checked = DirectCast(e.Item.Tag, Updates.UpdateItem).IsApplicationUpdate
                Me.UserFired = True

                TIC.Main.Common.Messages.Updater_InstallApplicationUpdateFirst()
            Else
                ' Checked items use the normal text colour and unchecked items are greyed,
                ' matching the colouring in PopulateUpdates.
                If e.Item.Checked Then
                    e.Item.ForeColor = SystemColors.ControlText
                Else
                    e.Item.ForeColor = SystemColors.ButtonShadow
                End If

                UpdateDownloadTotals()
            End If
        End If
    End Sub

    Private Sub graFooter_Button2Clicked(sender As Object, e As EventArgs) Handles graFooter.Button2Clicked
        ' The button's caption doubles as its mode: once StartDownloads sets it to "Restart", the
        ' same button restarts instead of downloading again.
        If Me.graFooter.Button2.Text <> "Restart"
            Me.PrepareDownloads()
        Else
            TIC.Main.Common.Forms.PrepareForRestart(True)
        End If
    End Sub

#Region "Private Methods"

    Private Sub PopulateUpdates()
        Me.lvwUpdates.BeginUpdate()
        Me.lvwUpdates.Items.Clear()
        Me.imlUpdates.Images.Clear()

        ' With an application update present, only application updates start checked and all
        ' others start unchecked and grey, so the application is updated on its own first.
        Me.AppUpdateAvailable = Me.UpdateItemList.Exists(Function(u) u.IsApplicationUpdate)

        For Each updateItem In Me.UpdateItemList
            Dim item As New ListViewItem(updateItem.Name) With { _
                                                                .Checked = True, _
                                                                .Tag = updateItem}

            If updateItem.IsApplicationUpdate = False AndAlso Me.AppUpdateAvailable Then
                item.Checked = False
            End If

            If updateItem.Logo16 IsNot Nothing Then
                ' Images are keyed by item name, so items sharing a name share the first logo
                ' added.
                If Not Me.imlUpdates.Images.ContainsKey(updateItem.Name) Then
                    Me.imlUpdates.Images.Add(updateItem.Name, updateItem.Logo16)
                End If

                item.ImageKey = updateItem.Name
            End If

            item.Group = Me.lvwUpdates.GetOrCreateGroup(updateItem.Group)

            If Not item.Checked Then
                item.ForeColor = SystemColors.ButtonShadow
            End If

            ' Sub-items are added in a fixed order (old version, new version, size, status), which
            ' makes status index 4 in UpdateItemStatus. A missing old version is shown as "-".
            If updateItem.OldVersion IsNot Nothing Then
                item.SubItems.Add(updateItem.OldVersion.ToString())
            Else
                item.SubItems.Add("-")
            End If

            item.SubItems.Add(updateItem.NewVersion.ToString())
            item.SubItems.Add(VellaZa.Suite.FileSystem.IO.File.FormattedFilesize(updateItem.Filesize))
            item.SubItems.Add(updateItem.Status)

            Me.lvwUpdates.Items.Add(item)
        Next

        Me.lvwUpdates.EndUpdate()
        ' Totals are computed once the list is filled because the checks set above come before
        ' UserFired is turned on and so do not trigger a recount.
        Me.UpdateDownloadTotals()
    End Sub

    ''' <summary>
    ''' Counts only checked items. For example, two checked items of 1,000 and 2,500 bytes give
    ''' total 2 and totalFilesize 3,500, so the "items totalling" wording is used. With none
    ''' checked, the label reports that nothing is selected.
    ''' </summary>
    Private Sub UpdateDownloadTotals()
        Dim total As Integer
        Dim totalFilesize As Long
        Dim updateItem As Updates.UpdateItem

        For Each item As ListViewItem In Me.lvwUpdates.Items
            If item.Checked then
                updateItem = DirectCast(item.Tag, Updates.UpdateItem)

                total = total + 1
                totalFilesize = totalFilesize + updateItem.Filesize
            End If
        Next

        Select Case total
            Case 0
                Me.labTotalToDownload.Text = "No items selected for updating."
            Case 1
                Me.labTotalToDownload.Text = "1 item totalling " & VellaZa.Suite.FileSystem.IO.File.FormattedFilesize(totalFilesize) & "."
            Case Else
                Me.labTotalToDownload.Text = total.ToString("N0") & " items totalling " & VellaZa.Suite.FileSystem.IO.File.FormattedFilesize(totalFilesize) & "."
        End Select
    End Sub

    Private Sub PrepareDownloads()
        ' Disabled so a second click cannot start another download thread while one is running.
        Me.graFooter.Button2.Enabled = False

        Me.DownloadThread = New Thread(AddressOf StartDownloads)
        Me.DownloadThread.Name = "Update Downloader"
        Me.DownloadThread.Priority = ThreadPriority.BelowNormal
        ' As a background thread it does not keep the process alive after the forms close.
        Me.DownloadThread.IsBackground = True
        Me.DownloadThread.Start()
    End Sub

    Private Sub StartDownloads()
        Dim updateItem As Updates.UpdateItem
        Dim downloadCount As Integer
        Dim downloadPath As String
        Dim downloadFilename As String

        ' When called from the worker thread, the method posts itself to the UI thread and returns
        ' at once; the download loop then runs in the Else branch on the thread that owns the
        ' list.
        If Me.lvwUpdates.InvokeRequired Then
            Dim callback As New StartDownloadsCB(AddressOf StartDownloads)
            Me.lvwUpdates.BeginInvoke(callback)
        Else
            downloadPath = ""

            For Each item As ListViewItem In Me.lvwUpdates.Items
                If item.Checked Then
                    updateItem = DirectCast(item.Tag, Updates.UpdateItem)

                    downloadPath = ""

                    ' A File value with a colon, such as a full URL, is used as given; any other
                    ' value is appended to the fixed update download location.
                    If Not updateItem.File.Contains(":") Then
                        downloadPath = "https://software.example/downloads/updates/TheImageCollector/"
                    End If

                    downloadPath = downloadPath & updateItem.File

                    ' The local name comes from RealFilename when set; otherwise it is the last
                    ' path part of File. For example, File "sub/pack.zip" is saved as pack.zip in
                    ' the updates folder.
                    If updateItem.RealFilename.IsEmpty Then
                        downloadFilename = Path.Combine(TIC.Main.Common.Locations.Path.ApplicationUpdates, Path.GetFileName(updateItem.File))
                    Else
                        downloadFilename = Path.Combine(TIC.Main.Common.Locations.Path.ApplicationUpdates, updateItem.RealFilename)
                    End If

                    Dim downloadFileInfo As New Http.DownloadFileInfo
                    ' The ListViewItem rides on the download info so the progress handlers can
                    ' find both the row and its UpdateItem through two Tag casts.
                    downloadFileInfo.Tag = item

                    AddHandler downloadFileInfo.DownloadStarting, AddressOf DownloadFileInfo_DownloadStarting
                    AddHandler downloadFileInfo.DownloadPercentage, AddressOf DownloadFileInfo_DownloadPercentage
                    AddHandler downloadFileInfo.DownloadFinishing, AddressOf DownloadFileInfo_DownloadFinishing

                    Dim downloaded As Boolean = Http.DownloadFileWithProgress(New Uri(downloadPath), downloadFilename, downloadFileInfo, Nothing)

                    ' Handlers are detached after each file because a new DownloadFileInfo is made
                    ' for every item.
                    RemoveHandler downloadFileInfo.DownloadStarting, AddressOf DownloadFileInfo_DownloadStarting
                    RemoveHandler downloadFileInfo.DownloadPercentage, AddressOf DownloadFileInfo_DownloadPercentage
                    RemoveHandler downloadFileInfo.DownloadFinishing, AddressOf DownloadFileInfo_DownloadFinishing

                    If downloaded Then
                        ' The hash is checked only when an expected MD5 is given and one could be
                        ' computed; a mismatch deletes the file and marks the row dark red.
                        If updateItem.Md5.IsNotEmpty() Then
                            Dim md5 As String = Cryptography.Hashing.MD5Hash(downloadFilename)
                            If md5.IsNotEmpty() AndAlso updateItem.Md5 <> md5 Then
                                updateItem.Status = "Corrupted download."
                                updateItem.DownloadComplete = False
                                ' Removed, so the next start does not install it.
                                VellaZa.Suite.FileSystem.IO.File.Delete(downloadFilename)

                                item.ForeColor = Color.DarkRed
                                Me.UpdateItemStatus(item)

                                ' A corrupted application update ends the whole run, while any
                                ' other corrupted item is skipped and the loop goes on.
                                If Me.AppUpdateAvailable AndAlso updateItem.IsApplicationUpdate Then
                                    TIC.Main.Common.Messages.Updater_ApplicationDownloadCorrupted()
                                    Exit Sub
                                Else
                                    Continue For
                                End If
                            End If
                        End If

                        ' Successful items are unchecked and turned green, with UserFired cleared
                        ' so the handler neither applies the application-update rule nor recolours
                        ' the row.
                        Me.UserFired = False
                        item.Checked = False
                        item.ForeColor = Color.Green
                        Me.UserFired = True

                        ' A downloaded application update is launched right away and both forms
                        ' are closed, so later items are not processed.
                        If Me.AppUpdateAvailable AndAlso updateItem.IsApplicationUpdate Then
                            TIC.Main.Common.Messages.Updater_ApplicationDownloadedLaunching()

                            VellaZa.Suite.FileSystem.Shell.Launch(downloadFilename)

                            ' Shutdown
                            Me.Close()
                            TIC.Main.Common.Forms.Main.Close()

                            Exit Sub
                        End If

                        ' Counts only successful items that are not application updates, since an
                        ' application update leaves the method before this point.
                        downloadCount = downloadCount + 1
                    End If
                End If
            Next

            If downloadCount > 0
                Me.labTotalToDownload.Text = "Restart to finish updating."

                ' Declining the restart turns the button into a Restart button (see
                ' graFooter_Button2Clicked) and enables it again.
                If TIC.Main.Common.Messages.Updater_UpdatesReadyForInstallationRestartApp() = DialogResult.Yes
                    TIC.Main.Common.Forms.PrepareForRestart(True)
                Else
                    Me.graFooter.Button2Text = "Restart"
                    Me.graFooter.Button2.Enabled = True
                End If
            End If
        End If
    End Sub

    Private Sub UpdateItemStatus(item As ListViewItem)
        ' Index 4 is the status column added last in PopulateUpdates; Refresh repaints the list so
        ' the new status shows while a download is in progress.
        item.SubItems(4).Text =  DirectCast(item.Tag, Updates.UpdateItem).Status
        Me.lvwUpdates.Refresh()
    End Sub

    Private Sub DownloadFileInfo_DownloadStarting(ByRef downloadFileInfo As Http.DownloadFileInfo, localFileName As String, webResponse As WebResponse)
        DirectCast(DirectCast(downloadFileInfo.Tag, ListViewItem).Tag, Updates.UpdateItem).Status = "Downloading..."
        Me.UpdateItemStatus(DirectCast(downloadFileInfo.Tag, ListViewItem))
    End Sub

    Private Sub DownloadFileInfo_DownloadPercentage(ByRef downloadFileInfo As Http.DownloadFileInfo, localFileName As String, webResponse As WebResponse, bytesRead As Long)
        ' The status shows the download info's Progress value converted to a whole number followed
        ' by a percent sign.
        DirectCast(DirectCast(downloadFileInfo.Tag, ListViewItem).Tag, Updates.UpdateItem).Status = "Downloading: " & Convert.ToInt64(downloadFileInfo.Progress).ToString() & "%"
        Me.UpdateItemStatus(DirectCast(downloadFileInfo.Tag, ListViewItem))
    End Sub

    Private Sub DownloadFileInfo_DownloadFinishing(ByRef downloadFileInfo As Http.DownloadFileInfo, localFileName As String, webResponse As WebResponse)
        Dim updateItem As Updates.UpdateItem = DirectCast(DirectCast(downloadFileInfo.Tag, ListViewItem).Tag, Updates.UpdateItem)

        ' An empty LastError means success. An error text containing "404" is reported as missing
        ' on the server, and any other error as a general download error; in both error cases
        ' DownloadComplete is False.
        If downloadFileInfo.LastError.IsEmpty() Then
            updateItem.Status = "Download complete."
            updateItem.DownloadComplete = True
        Else
            If downloadFileInfo.LastError.Contains("404") Then
                updateItem.Status = "Not found on server."
            Else
                updateItem.Status = "Download error."
            End If

            updateItem.DownloadComplete = False
        End If

        Me.UpdateItemStatus(DirectCast(downloadFileInfo.Tag, ListViewItem))
    End Sub

    Private Sub labNotice_Click(sender As Object, e As EventArgs) Handles graNotice.Click, labNotice.Click
        ' The notice link is opened in the browser only when it is set and contains neither ".exe"
        ' nor "\system".
        If Me.UpdateInfo.NoticeUrl.IsNotEmpty() AndAlso Not Me.UpdateInfo.NoticeUrl.Contains(".exe") AndAlso Not Me.UpdateInfo.NoticeUrl.Contains("\system")
            VellaZa.Suite.FileSystem.Shell.LaunchBrowser(Me.UpdateInfo.NoticeUrl)
        End If
    End Sub

#End Region
End Class

End Namespace
