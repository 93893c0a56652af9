' Holds the shared pool of download bots and the queue of items waiting for them. Add puts an item
' in the queue and calls ProcessQueue, which gives queued items to idle bots in order until the
' queue is empty or no bot is idle. Each bot's Complete event calls DownloadComplete, which may
' play a sound and then runs ProcessQueue again, so the queue drains as bots free up. Initialize
' must run before Add, and DisplayBots must run before bot rows update on screen.
Imports System.IO
Imports VellaZa.Suite.Controls
Imports VellaZa.Suite.Controls.ExtensionMethods
Imports VellaZa.Suite.Network

Namespace Core

    Friend Class Executive

        ''' <summary>
        ''' Rebuilt by Initialize; GetFreeBot locks this list while scanning it.
        ''' </summary>
        Friend Shared Property Bots As List(Of Bot)
        ''' <summary>
        ''' First-in, first-out list of items waiting for a bot; it is also the lock object for Add
        ''' and ProcessQueue.
        ''' </summary>
        Friend Shared Property ItemQueue As List(Of Plugins.Item)


        ''' <summary>
        ''' Keeps any items already queued but replaces the bots. The old ones are disposed first,
        ''' and DownloadThreads new bots are created, numbered from 1. With a setting of 0 no bots
        ''' exist, and queued items wait.
        ''' </summary>
        Friend Shared Sub Initialize()

            ' Initialize the queue list object
            If ItemQueue Is Nothing Then ItemQueue = New List(Of Plugins.Item)
            ' Ensure there are no bots remaining
            If Bots IsNot Nothing AndAlso Bots.Count > 0 Then Dispose()

            ' Create new list object for the bots
            Bots = New List(Of Bot)(Common.Settings.Main.Network.DownloadThreads)

            ' Create the specified number of bots
            For i = 1 To Common.Settings.Main.Network.DownloadThreads
                ' Create the Bot
                Dim newBot = New Bot(i)
                ' Assign the complete event
                AddHandler newBot.Complete, AddressOf DownloadComplete
                ' Add the bot to our list
                Bots.Add(newBot)
            Next
        End Sub
        ''' <summary>
        ''' Detaches Executive's Complete handler from each bot and disposes the bot; the list
        ''' itself is left for Initialize to replace.
        ''' </summary>
        Friend Shared Sub Dispose()
            ' Check to see if the bot list has been created
            If Not Bots.IsEmpty() Then
                ' Disconnect military complex
                For Each currentBot In Bots
                    ' Dispose the event handler
                    RemoveHandler currentBot.Complete, AddressOf DownloadComplete
                    ' Dispose Bot
                    currentBot.Dispose()
                Next
            End If
        End Sub

        ''' <summary>
        ''' An item already in the queue is ignored. ProcessQueue runs while this lock is still
        ''' held, which works because the lock is re-entrant on the same thread.
        ''' </summary>
        Friend Shared Sub Add(ByVal item As Plugins.Item)
            SyncLock ItemQueue
                If Not ItemQueue.Contains(item) Then
                    ' Add new item to the queue
                    ItemQueue.Add(item)
                    ' Initialize item processing
                    ProcessQueue(Nothing)
                End If
            End SyncLock
        End Sub

        ''' <summary>
        ''' A bot passed in is used first unless it is already busy. Each pass takes the head item,
        ''' removes it and starts a bot; Start sets Downloading synchronously, so the next pass
        ''' finds a different idle bot. Example: three idle bots and five items start three
        ''' downloads and leave two items queued.
        ''' </summary>
        Friend Shared Sub ProcessQueue(Optional ByVal freeBot As Bot = Nothing)
            SyncLock ItemQueue
                Do
                    If ItemQueue.Count = 0 Then Exit Sub
                    If freeBot IsNot Nothing AndAlso freeBot.State = Bot.States.Downloading Then freeBot = Nothing
                    If freeBot Is Nothing Then freeBot = GetFreeBot()
                    If freeBot Is Nothing Then Exit Sub

                    freeBot.Item = ItemQueue(0)
                    ItemQueue.RemoveAt(0)
                    freeBot.Start()
                Loop
            End SyncLock
        End Sub
        ''' <summary>
        ''' Raised on the bot's worker thread after the bot is back to Idle. The sound plays only
        ''' for full images, only when the setting is on, and only when no form of the application
        ''' is active; sound errors are ignored.
        ''' </summary>
        Private Shared Sub DownloadComplete(ByVal downloadBot As Bot)
            If downloadBot.Item Is Nothing Then Exit Sub
            ' Play completion sound if we're done and are downloading a full image
            If downloadBot.Item.DownloadFullImage AndAlso Common.Settings.Main.Items.PlaySoundOnDownload AndAlso Form.ActiveForm Is Nothing Then
                Try
                    System.Media.SystemSounds.Asterisk.Play()
                Catch ex As Exception
                End Try
            End If
            ' Called without a bot, so GetFreeBot picks whichever idle bot comes first.
            ProcessQueue()
        End Sub

        ''' <summary>
        ''' Rebuilds one row per bot with its index and a status column, tagging each row with its
        ''' bot so UpdateBotDisplay can find it.
        ''' </summary>
        Friend Shared Sub DisplayBots(ByVal listView As VellaZa.Suite.Controls.ListView)
            ' Clear and update the download bots
            listView.BeginUpdate()
            listView.Items.Clear()

            For Each currentBot In Bots
                ' Create the bot list view item
                currentBot.ListViewItem = New ListViewItem(currentBot.Index.ToString())
                currentBot.ListViewItem.Tag = currentBot
                currentBot.ListViewItem.SubItems.Add(currentBot.State.ToString())
                ' Add the bot to the list
                listView.Items.Add(currentBot.ListViewItem)
                ' Update the bot's display
                Executive.UpdateBotDisplay(currentBot)
            Next

            listView.EndUpdate()
            listView.AutoSizeLastColumn()
        End Sub
        Private Delegate Sub UpdateBotDisplayCB(ByVal downloadBot As Bot)
        ''' <summary>
        ''' Can be called from worker threads: off the UI thread it re-posts itself with BeginInvoke
        ''' and returns at once. It exits when the bot has no row or the bots window is not open.
        ''' </summary>
        Friend Shared Sub UpdateBotDisplay(ByVal downloadBot As Bot)
            If downloadBot.ListViewItem Is Nothing OrElse Common.Forms.Bots Is Nothing Then Exit Sub

            If Common.Forms.Bots.lvwBots.InvokeRequired Then
                Dim d As New UpdateBotDisplayCB(AddressOf Executive.UpdateBotDisplay)
                Common.Forms.Bots.lvwBots.BeginInvoke(d, New Object() {downloadBot})
            Else
                SyncLock Common.Forms.Bots.lvwBots
                    ' Finds the row by reference to the bot in Tag and rewrites column 1. A
                    ' thumbnail shows only its file name; a full image shows the percent and file
                    ' name, for example Downloading:  [42%] img.jpg.
                    For Each lvi As ListViewItem In Common.Forms.Bots.lvwBots.Items
                        If lvi.Tag Is downloadBot Then
                            ' Update this bot
                            Select Case downloadBot.State
                                Case Bot.States.Idle
                                    lvi.SubItems(1).Text = "Idle."
                                Case Bot.States.Downloading
                                    lvi.SubItems(1).Text = "Downloading: " _
                                     & If(Not downloadBot.Item.DownloadFullImage, Path.GetFileName(downloadBot.Item.ThumbUrl), " [" & downloadBot.DownloadProgress.ToString() & "%] " & Path.GetFileName(downloadBot.Item.FullUrl))
                            End Select
                            ' Updated
                            Exit Sub
                        End If
                    Next
                End SyncLock
            End If
        End Sub
        ''' <summary>
        ''' Returns the first Idle bot in list order, or Nothing if every bot is busy.
        ''' </summary>
        Private Shared Function GetFreeBot() As Bot
            SyncLock Bots
                For Each freeBot As Bot In Bots
                    If freeBot.State = Bot.States.Idle Then Return freeBot
                Next
                Return Nothing
            End SyncLock
        End Function
    End Class
End Namespace
