Namespace Forms
''' <summary>
''' Lists the session log: the entries so far when it opens, then each new one as it is added.
''' </summary>
Friend Class Log

    Private Delegate Sub AddSingleLogEntryCB(ByVal entry As Common.Logging.LogEntry)

    ''' <summary>
    ''' Called by Logging.Add for every entry while the window is open, from any thread.
    ''' </summary>
    Friend Sub AddSingleLogEntry(ByVal entry As Common.Logging.LogEntry)
        If InvokeRequired Then
            BeginInvoke(New AddSingleLogEntryCB(AddressOf AddSingleLogEntry), entry)
        Else
            AddLogItem(entry).EnsureVisible()
        End If
    End Sub

    Private Sub Log_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Image index = LogEntryType value: Information, Warning, Error.
        imlLog.Images.Add(My.Resources.about)
        imlLog.Images.Add(My.Resources.sign_warning)
        imlLog.Images.Add(My.Resources.delete)

        Common.Settings.Main.Metrics.Log.Apply(Me)
        Common.Settings.Main.Metrics.LogOpen = True

        ' Entries added before the window loaded are in the log list too, so the list view is
        ' filled from that list alone.
        lvwLog.BeginUpdate()
        lvwLog.Items.Clear()
        For Each entry As Common.Logging.LogEntry In Common.Logging.Log.ToArray()
            AddLogItem(entry)
        Next
        lvwLog.EndUpdate()
        lvwLog.AutoSizeLastColumn()
        If lvwLog.Items.Count > 0 Then lvwLog.Items(lvwLog.Items.Count - 1).EnsureVisible()
    End Sub

    Private Sub Log_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        lvwLog.AutoSizeLastColumn()
    End Sub

    Private Sub Log_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Common.Settings.Main.Metrics.Log.Update(Me)
        ' As with Bots: closing along with the owner keeps LogOpen, so the window opens again at
        ' the next start.
        If e.CloseReason <> CloseReason.FormOwnerClosing Then Common.Settings.Main.Metrics.LogOpen = False
        Common.Forms.Log = Nothing
    End Sub

    Private Sub lvwLog_KeyUp(sender As Object, e As KeyEventArgs) Handles lvwLog.KeyUp
        If e.KeyCode = Keys.Escape Then Close() : Exit Sub

        Core.Keyboard.HandleInput(e)
    End Sub

    Private Function AddLogItem(ByVal entry As Common.Logging.LogEntry) As ListViewItem
        Dim listViewItem As New ListViewItem(entry.Time.ToLongTimeString, CInt(entry.Type))
        listViewItem.SubItems.Add(entry.Type.ToString)
        listViewItem.SubItems.Add(entry.Text)
        listViewItem.Tag = entry
        Return lvwLog.Items.Add(listViewItem)
    End Function

End Class
End Namespace
