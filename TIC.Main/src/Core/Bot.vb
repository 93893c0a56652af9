' Runs one download worker. A bot takes a plugin item, marks itself Downloading, and fetches the
' item's thumbnail or full image on a thread-pool thread through its Http.Downloader. The
' downloader's start, progress and finish events feed the bot's progress value, the status bar,
' the taskbar progress and plugin item events. When the work ends, the bot returns to Idle,
' refreshes its row through Executive.UpdateBotDisplay and raises Complete, which Executive uses
' to hand it the next queued item. Item must be set before Start, and only the indexed constructor
' attaches the downloader handlers.
Imports System.IO
Imports System.Threading


Imports VellaZa.Suite.Network
Imports VellaZa.Suite.Core
Imports VellaZa.Suite.Core.ExtensionMethods
Imports VellaZa.Suite.Core.ExtensionMethodsStringEmpty
Imports VellaZa.Suite.FileSystem

Namespace Core

    Public Class Bot : Implements IDisposable

        Private _index As Integer
        ''' <summary>
        ''' Percent of the current download as reported by the downloader. It is reset to 0 when a
        ''' download starts and forced to 100 when it finishes.
        ''' </summary>
        Private _downloadProgress As Integer
        ''' <summary>
        ''' Idle means Executive.GetFreeBot may hand this bot a new item; Downloading means it is
        ''' busy.
        ''' </summary>
        Private _state As States = Bot.States.Idle

        Public Enum States As Integer

            Idle = 0
            Downloading

        End Enum

        ''' <summary>
        ''' Index is the number shown in the bot list and in ToString; Executive numbers bots from
        ''' 1. The three handlers attached here are the same ones Dispose removes.
        ''' </summary>
        Public Sub New(ByVal botIndex As Integer)

            _index = botIndex
            _Downloader = New Http.Downloader()
            AddHandler Downloader.DownloadStarting, AddressOf DownloadStarting
            AddHandler Downloader.DownloadProgress, AddressOf DownloadPercentage
            AddHandler Downloader.DownloadFinished, AddressOf DownloadFinished
        End Sub
        ''' <summary>
        ''' Creates a downloader without attaching the event handlers, so downloads through this
        ''' instance update neither progress nor status.
        ''' </summary>
        Public Sub New()

            Me._Downloader = New Http.Downloader()
        End Sub

        Public ReadOnly Property Index As Integer
            Get
                Return _index
            End Get
        End Property
        Public ReadOnly Property DownloadProgress As Integer
            Get
                Return _downloadProgress
            End Get
        End Property
        Public ReadOnly Property State As States
            Get
                Return _state
            End Get
        End Property
        ' Complete callback definition
        Friend Delegate Sub CompleteEventHandler(ByVal downloadBot As Bot)
        ' Complete event
        Friend Event Complete As CompleteEventHandler
        Public Property ListViewItem As System.Windows.Forms.ListViewItem
        Public Property Item As Plugins.Item
        Public Property Downloader As Http.Downloader

        ''' <summary>
        ''' Same as setting Item first and then calling Start().
        ''' </summary>
        Friend Overloads Sub Start(ByVal newItem As Plugins.Item)

            Me.Item = newItem
            Me.Start()
        End Sub
        ''' <summary>
        ''' With no item, the bot raises Complete at once without changing state. Otherwise the
        ''' state becomes Downloading before the work is queued. This way a loop over free bots,
        ''' such as Executive.ProcessQueue, does not pick this bot again before the thread-pool work
        ''' begins.
        ''' </summary>
        Friend Overloads Sub Start()

            If Me.Item Is Nothing Then
                ' Finish
                RaiseEvent Complete(Me)
            Else
                ' Reset progress
                _downloadProgress = 0
                ' Toggle status to processing
                _state = Bot.States.Downloading
                ' Update display
                Executive.UpdateBotDisplay(Me)

                ' Queue a worker thread
                ThreadPool.QueueUserWorkItem(New WaitCallback(AddressOf Me.Download))
            End If
        End Sub
        ''' <summary>
        ''' Runs on a thread-pool thread; stateInfo is unused. Images are cleared first so an item
        ''' downloaded earlier does not keep its old images. The bot is set back to Idle before
        ''' Complete is raised, so the Complete handler can hand this same bot the next item.
        ''' </summary>
        Public Sub Download(ByVal stateInfo As Object)

            If PluginSystem.TIC.System.IsShuttingDown Then Exit Sub

            Me.Item.ThumbnailImage = Nothing
            Me.Item.FullImage = Nothing

            ' Process the item
            If Me.Item.DownloadFullImage Then
                Me.DoDownloadFullImage()
            Else
                Me.DoDownloadThumbnail()
            End If
            ' Update bot display
            _state = Bot.States.Idle
            Executive.UpdateBotDisplay(Me)

            RaiseEvent Complete(Me)
        End Sub

#Region " Downloader Functions "
        Private Sub DoDownloadThumbnail()

            If PluginSystem.TIC.System.IsShuttingDown Then Exit Sub

            ' An empty thumbnail URL means there is nothing to fetch, and Items.ThumbDownloaded is
            ' not called.
            If Item.ThumbUrl.IsEmpty Then Exit Sub

            ' A URL containing :\ is treated as a local file path and read from disk instead of
            ' being downloaded.
            If Not Item.ThumbUrl.Contains(":\") Then
                Dim localFileName As String = Path.Combine(Common.Locations.Path.TemporaryDownloads, Path.ChangeExtension(Path.GetFileNameWithoutExtension(Item.ThumbUrl) & "_th", Path.GetExtension(Item.ThumbUrl)))
                Try
                    If localFileName.Contains("?") Then localFileName = localFileName.Substring(0, localFileName.IndexOf("?"c))
                Catch ex As Exception

                End Try

                ' Download the thumbnail to the temp directory
                Try
                    ' When Download returns False, the item keeps no thumbnail and ThumbDownloaded
                    ' is not called.
                    If Downloader.Download(Item.ThumbUrl, localFileName) Then
                        ' Dispose can clear Item while the download runs; in that case the result
                        ' is dropped.
                        If Me.Item Is Nothing Then Exit Try
                        Item.ThumbnailImage = localFileName.LoadAsImage()
                        Items.ThumbDownloaded(Item)
                    End If
                Catch ex As Exception
                    If Me.Item IsNot Nothing Then Common.Gui.Status("Error downloading " & Path.GetFileName(Item.ThumbUrl) & ": " & ex.Message & ".", Common.Gui.StatusType.Error)
                End Try
            Else
                Try
                    ' The image is scaled to the configured list thumbnail size, and the Using
                    ' block releases the source bitmap. Any load error is swallowed, and
                    ' ThumbDownloaded is still called with ThumbnailImage left as Nothing.
                    Using bmp As New Bitmap(Item.ThumbUrl)
                        Item.ThumbnailImage = bmp.GetThumbnailImage(Common.Settings.Main.Items.ItemListThumbnailSize.Width, Common.Settings.Main.Items.ItemListThumbnailSize.Height, Nothing, IntPtr.Zero)
                    End Using
                Catch ex As Exception
                End Try
                Items.ThumbDownloaded(Item)

            End If
        End Sub
        Private Sub DoDownloadFullImage()
            ' Ensure we have a download category if we're not downloading to temporary downloads
            If Item.DownloadCategory IsNot Nothing AndAlso Not VellaZa.Suite.FileSystem.IO.Directory.Exists(Item.DownloadCategory.RealDirectory) Then
                Common.Gui.Status("The directory for the " & Item.DownloadCategory.Name & " category doesn't exist.", Common.Gui.StatusType.Warning)
                Exit Sub
            End If

            ' Generate the local file name based on the item's full name
            Dim localFileName As String = Nothing
            Dim fileIsCached As Boolean

            Try
                localFileName = Math.Abs(Item.FullUrl.GetHashCode()).ToString & "-" & Path.GetFileName(Item.FullUrl)
                If localFileName.Contains("?") Then localFileName = localFileName.Substring(0, localFileName.IndexOf("?"c))
            Catch ex As Exception
                ' Any failure while building the name shows an error and returns without
                ' downloading.
                Common.Gui.Status("Error downloading item.", Common.Gui.StatusType.Error)
                Exit Sub
            End Try

            ' Ensure we download to the temporary downloads directory or to the appropriate category directory
            If Item.DownloadCategory Is Nothing Then
                localFileName = Path.Combine(Common.Locations.Path.TemporaryDownloads, localFileName)
            Else
                localFileName = Path.Combine(Item.DownloadCategory.RealDirectory, localFileName)
            End If

            ' Ensure we don't already have the file, if we're downloading to a category
            fileIsCached = VellaZa.Suite.FileSystem.IO.File.Exists(localFileName)
            ' DownloadStarting, which records the file otherwise, does not run for a cached file.
            If fileIsCached Then Item.LocalFileName = localFileName

            ' Download the image
            Try
                ' A cached file skips the network entirely, so DownloadStarting and
                ' DownloadFinished do not fire for it.
                If fileIsCached OrElse Downloader.Download(Item.FullUrl, localFileName) Then
                    ' The file was downloaded successfully
                    If Item.DownloadCategory Is Nothing Then
                        ' Load the downloaded image to our PictureBox
                        If fileIsCached Then Common.Gui.Status("Displaying from cache: " & Path.GetFileName(localFileName))

                        ' A .webm URL goes to the webm viewer and returns without loading an
                        ' image.
                        If Item.FullUrl.EndsWith(".webm") Then
                            Common.Forms.ViewWebmItem(Item)
                            Exit Sub
                        Else
                            ' If LoadAsImage returns Nothing, a viewing error is reported instead
                            ' of opening the viewer.
                            Item.FullImage = localFileName.LoadAsImage()

                            If Item.FullImage Is Nothing Then
                                Common.Gui.Status("There was an error viewing the selected item.", Common.Gui.StatusType.Error)
                            Else
                                Common.Forms.ShowViewer(Item)
                            End If

                            If Not fileIsCached Then Common.Gui.Status("Complete.")

                        End If

                    Else
                        ' The file was downloaded to a specified download category directory
                        Common.Gui.Status("Complete.")
                    End If
                Else
                    ' The file couldn't be downloaded. It either was not found or we failed to obtain remote file information
                    If Not fileIsCached AndAlso Downloader.WebException IsNot Nothing AndAlso Downloader.WebException.Message.Contains("404") Then
                        ' The 404 test looks only at the text of the downloader's last
                        ' WebException message; any other failure gets the generic message.
                        Common.Gui.Status("Couldn't download the selected item as it was not found on the service's server.", Common.Gui.StatusType.Error)
                    Else
                        Common.Gui.Status("Couldn't download the selected item.", Common.Gui.StatusType.Error)
                    End If
                    Exit Sub
                End If
            Catch ex As Exception
                ' An exception during the download resets the status bar and taskbar progress so
                ' they do not stay at a partial value.
                Common.Gui.Status("Error downloading " & Path.GetFileName(Item.FullUrl) & ": " & ex.Message & ".", Common.Gui.StatusType.Error)
                ' Reset display layout
                Common.Gui.Progress(-1, -1)
                ' Reset display layout Window 7 progress
                Common.ShellPack.SetProgressValue(0, 0)
                Common.ShellPack.SetProgressState(Microsoft.WindowsAPICodePack.Taskbar.TaskbarProgressBarState.NoProgress)
            End Try
        End Sub

        ''' <summary>
        ''' Clears the item and list row and detaches the downloader handlers. Afterwards
        ''' UpdateBotDisplay ignores this bot, because its ListViewItem is Nothing.
        ''' </summary>
        Friend Sub Dispose() Implements IDisposable.Dispose

            _Item = Nothing
            _ListViewItem = Nothing
            ' Reset download progress for interface use
            _downloadProgress = 0

            RemoveHandler Downloader.DownloadFinished, AddressOf DownloadFinished
            RemoveHandler Downloader.DownloadProgress, AddressOf DownloadPercentage
            RemoveHandler Downloader.DownloadStarting, AddressOf DownloadStarting
        End Sub
        ''' <summary>
        ''' Fired by the downloader when a transfer begins. It records the actual local file name on
        ''' the item, which is how a fresh download sets LocalFileName, and sets up the progress
        ''' displays. Status text appears for full images and category downloads, but not for plain
        ''' thumbnails.
        ''' </summary>
        Private Sub DownloadStarting(sender As Object, e As Http.Downloader.DownloadStartedEventArgs)

            If _Item.DownloadCategory Is Nothing Then
                ' Display
                If _Item.DownloadFullImage Then Common.Gui.Status("Downloading: " & Path.GetFileName(e.Downloader.LocalFileName) & "...")
            Else
                ' Display
                Common.Gui.Status("Downloading " & Path.GetFileName(e.Downloader.LocalFileName) & " to the " & _Item.DownloadCategory.Name & " category...")
            End If

            _Item.LocalFileName = e.Downloader.LocalFileName

            ' Reset download progress for interface use
            _downloadProgress = 0
            ' Raise download start event
            PluginSystem.TIC.Items.RaiseEvent_ItemDownloadStarting(Me)

            ' With a known positive length and a full image, the bars use that byte count as their
            ' maximum. With no length, the status bar and taskbar become indeterminate, thumbnails
            ' included.
            If e.WebResponse IsNot Nothing AndAlso e.WebResponse.ContentLength > 0 Then

                If _Item.DownloadFullImage Then
                    ' Update the progress in the interface
                    Common.Gui.Progress(CInt(e.WebResponse.ContentLength), 0)
                    ' Update our Window 7 thumbbar progress
                    Common.ShellPack.SetProgressState(Microsoft.WindowsAPICodePack.Taskbar.TaskbarProgressBarState.Normal)
                    Common.ShellPack.SetProgressValue(0, CInt(e.WebResponse.ContentLength))
                End If
            Else

                Common.Gui.Progress(-1, 0)

                ' Update our Window 7 thumbbar progress
                Common.ShellPack.SetProgressState(Microsoft.WindowsAPICodePack.Taskbar.TaskbarProgressBarState.Indeterminate)
            End If
        End Sub

        ''' <summary>
        ''' Fired as bytes arrive. It stores the percentage for the bot list, passes bytes read,
        ''' total and percent to plugins, and moves the main bars only for full images with a known
        ''' length. Example: 512000 of 1024000 bytes reported as 50 sets DownloadProgress to 50.
        ''' </summary>
        Private Sub DownloadPercentage(sender As Object, e As Http.Downloader.DownloadProgressEventArgs)
            ' Set the current download progress for the retured percentage
            _downloadProgress = CInt(e.TotalPercentage)

            ' Update the bot display
            Executive.UpdateBotDisplay(Me)
            ' Raise the progress event
            PluginSystem.TIC.Items.RaiseEvent_ItemDownloading(Me, CInt(e.TotalRead), CInt(e.WebResponse.ContentLength), _downloadProgress)
            If _Item.DownloadFullImage AndAlso e.WebResponse.ContentLength > 0 Then
                ' Update the download display
                Common.Gui.Progress(CInt(e.WebResponse.ContentLength), CInt(e.TotalRead))
                ' Update our Window 7 thumbbar progress
                Common.ShellPack.SetProgressValue(CInt(e.TotalRead), CInt(e.WebResponse.ContentLength))
            End If
        End Sub

        ''' <summary>
        ''' Fired when a transfer ends. Progress is set to 100 before the item check, so the bot row
        ''' reads complete even after Dispose has cleared the item.
        ''' </summary>
        Private Sub DownloadFinished(sender As Object, e As Http.Downloader.DownloadFinishedEventArgs)

            ' Ensure the progress reads 100% as it can sometimes look like it only completes later on
            _downloadProgress = 100
            ' Update the bot display
            Executive.UpdateBotDisplay(Me)

            If Me.Item Is Nothing Then Exit Sub

            If Me.Item.DownloadFullImage Then
                ' Reset download progress display
                Common.Gui.Progress(-1, -1)
                ' Reset progress for the display
                Common.ShellPack.SetProgressValue(0, 0)
                Common.ShellPack.SetProgressState(Microsoft.WindowsAPICodePack.Taskbar.TaskbarProgressBarState.NoProgress)

                ' Category downloads also report where the file went and refresh that category's
                ' item count.
                If Me.Item.DownloadCategory IsNot Nothing Then
                    Common.Gui.Status("Downloaded " & Path.GetFileName(e.Downloader.LocalFileName) & " to the " & _Item.DownloadCategory.Name & " category.")
                    ' Update the download category file count
                    Categories.UpdateItemCount(Me.Item.DownloadCategory)
                End If
            End If

            ' Raise complete event
            PluginSystem.TIC.Items.RaiseEvent_ItemDownloadComplete(Me, Me.Item.DownloadCategory IsNot Nothing)
        End Sub
#End Region

        ''' <summary>
        ''' Gives, for example, Bot #2 (Downloading).
        ''' </summary>
        Public Overrides Function ToString() As String
            Return "Bot #" & _index.ToString() & " (" & _state.ToString() & ")"
        End Function

    End Class

End Namespace
