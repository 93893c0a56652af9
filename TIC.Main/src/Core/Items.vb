' Fetches the active service's items and shows them in the main item list view. Ordinary items
' appear as thumbnails grouped by media type. Items of custom services appear as text rows in
' Details view. GetItemsForActiveService fills the shared List and then either draws custom rows
' at once or passes the items to DownloadThumbnails, which puts them on the shared Executive
' queue. Downloaded thumbnails come back through ThumbDownloaded, possibly on another thread. That
' method marshals to the UI thread, redraws the image at list size with an optional border and
' format label, then adds it to ThumbnailsImageList and a row to the view. Full images come back
' through FullDownloaded and open the viewer.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports VellaZa.Suite.Core.ExtensionMethods
Imports VellaZa.Suite.Core.ExtensionMethodsStringEmpty

Namespace Core
    Friend Class Items
        Private Shared OverlayFont As Font
        Private Shared OverlayBackBrush As SolidBrush
        ''' <summary>
        ''' Group header names used when thumbnails are sorted into groups by the full URL's
        ''' extension.
        ''' </summary>
        Private Shared GROUP_MOVIES As String = "Movies"
        Private Shared GROUP_ANIMATED As String = "Animated Images"
        Private Shared GROUP_STILL As String = "Still Images"

        ''' <summary>
        ''' Holds the thumbnails shown by lvwItems. Each image is keyed by its item's ThumbUrl,
        ''' which is also the image key of the row.
        ''' </summary>
        Friend Shared Property ThumbnailsImageList As ImageList
        Friend Shared Property List As List(Of Plugins.Item)
        Friend Shared Property SelectedItem As Plugins.Item


        Private Delegate Sub ThumbDownloadedCB(item As Plugins.Item)
        Private Delegate Sub FullDownloadedCB(item As Plugins.Item)

        ''' <summary>
        ''' Returns True when items were fetched and their display was started. Returns False when
        ''' no service is active or the service returned nothing.
        ''' </summary>
        Friend Shared Function GetItemsForActiveService() As Boolean
            If Services.Active Is Nothing Then Return False
            Common.Gui.Status($"Getting available items for {Services.Active.Information.Name}...")

            Common.Forms.Main.tbrService_Download.Enabled = False
            Common.Forms.Main.tbrService.Refresh()
            ' Lets the disabled Download button repaint before the possibly slow GetItems call
            ' blocks the UI thread.
            Application.DoEvents()

            Try
                If Services.Active Is Nothing Then
                    Return False
                End If

                ' An exception from the plugin leaves List empty and falls through to the
                ' emptiness check.
                List = Services.Active.GetItems()

            Catch ex As Exception
                List = New List(Of Plugins.Item)
            End Try

            ' The button is enabled again whether or not fetching succeeded.
            Common.Forms.Main.tbrService_Download.Enabled = True

            If List.IsEmpty Then
                Common.Gui.Status($"The {If(Services.Active IsNot Nothing, Services.Active.Information.Name, "")} service hasn't returned any items. Service site may be down.")
                Return False
            End If

            ' The rows go before their groups: Mono lays out rows of removed groups with no columns.
            Common.Forms.Main.lvwItems.Items.Clear()
            If Common.Forms.Main.lvwItems.Groups.Count > 0 Then Common.Forms.Main.lvwItems.Groups.Clear()

            ' Custom services skip thumbnails completely and are shown as text rows.
            If Services.Active.Information.ItemsType = Plugins.Item.ItemsListTypeFlag.Custom Then
                Common.Forms.Main.lvwItems.View = View.Details
                DisplayCustomItems(List)
                Return True

            End If

            Common.Forms.Main.lvwItems.CheckBoxes = False

            ' The three groups are created up front, so they exist before the first thumbnail
            ' arrives and picks its group.
            Common.Forms.Main.lvwItems.GetOrCreateGroup("Movies")
            Common.Forms.Main.lvwItems.GetOrCreateGroup("Animated Images")
            Common.Forms.Main.lvwItems.GetOrCreateGroup("Still Images")

            Common.Forms.Main.lvwItems.View = Common.Settings.Main.Items.ViewMode
            DownloadThumbnails(List)
            Return True

        End Function

        ''' <summary>
        ''' Changes the caller's list: items whose thumbnail URL contains "|" are removed before
        ''' queueing. The loop runs backwards so RemoveAt does not shift indexes not yet visited.
        ''' </summary>
        Friend Shared Sub DownloadThumbnails(items As List(Of Plugins.Item))
            ThumbnailsImageList.Images.Clear()
            Common.Forms.Main.lvwItems.Items.Clear()

            Dim thumbUrls = New List(Of String)
            For i = items.Count - 1 To 0 Step -1
                If items(i).ThumbUrl.IsNotEmpty AndAlso items(i).ThumbUrl.Contains("|") Then items.RemoveAt(i)
            Next

            ' The queue is shared with other threads, so items are added under its lock before
            ' processing is started.
            SyncLock Executive.ItemQueue
                Executive.ItemQueue.AddRange(items)
            End SyncLock
            Executive.ProcessQueue(Nothing)

        End Sub

        Friend Shared Sub ThumbDownloaded(item As Plugins.Item)
            ' Items without a thumbnail image are ignored, and so are calls made after the main
            ' form or its list is gone.
            If item Is Nothing OrElse item.ThumbnailImage Is Nothing Then Exit Sub

            If Common.Forms.Main Is Nothing OrElse Common.Forms.Main.lvwItems Is Nothing Then Exit Sub

            ' May be raised from a download thread. The call is queued on the UI thread, and then
            ' the method runs again there.
            If Common.Forms.Main.lvwItems.InvokeRequired Then
                Dim CB As New ThumbDownloadedCB(AddressOf ThumbDownloaded)
                Common.Forms.Main.lvwItems.BeginInvoke(CB, New Object() {item})
            Else

                SyncLock Common.Forms.Main
                    If Common.Forms.Main Is Nothing OrElse Common.Forms.Main.lvwItems Is Nothing Then Exit Sub
                End SyncLock

                ' The first thumbnail to arrive hides the "no items" graphic.
                If Common.Gui.GraNoItemsVisible OrElse Not Common.Forms.Main.Visible Then
                    Common.Gui.GraNoItemsVisible = False
                End If

                ' Must run before the image is added, because it replaces item.ThumbnailImage with
                ' the resized copy.
                PrepareThumbnailImage(item)

                If ThumbnailsImageList Is Nothing Then Exit Sub
                SyncLock ThumbnailsImageList
                    ' The key must equal the image key given to the row below, or the row shows no
                    ' picture.
                    ThumbnailsImageList.Images.Add(item.ThumbUrl, item.ThumbnailImage)
                End SyncLock

                Dim lvi As New ListViewItem(IO.Path.GetFileName(item.ThumbUrl), item.ThumbUrl) With {
                     .ToolTipText = IO.Path.GetFileName(item.FullUrl),
                     .Tag = item
                }

                ' Group by the lowercased full URL ending. For example, "a.GIF" goes to Animated
                ' Images, "b.webm" to Movies, and everything else, including a null URL, to Still
                ' Images.
                If Services.Active Is Nothing OrElse Services.Active.Information.ItemsType <> Plugins.Item.ItemsListTypeFlag.Custom Then
                    If item.FullUrl IsNot Nothing AndAlso item.FullUrl.ToLower.EndsWith(".gif") Then
                        lvi.Group = Common.Forms.Main.lvwItems.GetOrCreateGroup(GROUP_ANIMATED)
                    ElseIf item.FullUrl IsNot Nothing AndAlso item.FullUrl.ToLower.EndsWith(".webm") Then
                        lvi.Group = Common.Forms.Main.lvwItems.GetOrCreateGroup(GROUP_MOVIES)
                    Else
                        lvi.Group = Common.Forms.Main.lvwItems.GetOrCreateGroup(GROUP_STILL)
                    End If
                End If

                SyncLock Common.Forms.Main.lvwItems
                    Common.Forms.Main.lvwItems.Items.Add(lvi)
                    Common.Forms.Main.lvwItems.Refresh()
                End SyncLock

                ' The count shown is the number of rows now in the list, not the number still
                ' queued.
                Common.Gui.Status($"Downloaded {Common.Forms.Main.lvwItems.Items.Count.ToString("N0")} thumbnails.")
            End If
        End Sub

        Friend Shared Sub FullDownloaded(item As Plugins.Item)
            ' Same UI-thread marshalling as ThumbDownloaded. The viewer opens only if the full
            ' image actually loaded.
            If Common.Forms.Main.lvwItems.InvokeRequired Then
                Dim CB As New FullDownloadedCB(AddressOf FullDownloaded)
                Common.Forms.Main.lvwItems.BeginInvoke(CB, New Object() {item})
            Else
                If Not item.FullImage Is Nothing Then
                    Common.Forms.ShowViewer(item)
                End If
            End If
        End Sub

        Friend Shared Sub Clear()
            Common.Forms.Main.lvwItems.Items.Clear()
            ThumbnailsImageList.Images.Clear()

        End Sub

        ''' <summary>
        ''' Custom items are grouped by their own ItemGroup name. A null ItemText becomes an empty
        ''' row text.
        ''' </summary>
        Friend Shared Sub DisplayCustomItems(items As List(Of Plugins.Item))
            Dim list = Common.Forms.Main.lvwItems
            list.BeginUpdate()
            list.Items.Clear()
            list.AutoSizeLastColumn()

            For Each item In items
                list.Items.Add(New ListViewItem(item.ItemText.GetStringOrEmpty) With
                                {.Group = Common.Forms.Main.lvwItems.GetOrCreateGroup(item.ItemGroup), .Tag = item}
                                )
            Next

            list.EndUpdate()
            list = Nothing

            ' The "no items" graphic shows only when the custom service produced no rows.
            Common.Gui.GraNoItemsVisible = Common.Forms.Main.lvwItems.Items.Count = 0

        End Sub

        ''' <summary>
        ''' Builds a new premultiplied 32-bit bitmap at the configured thumbnail size and stretches
        ''' the original into it without keeping its aspect ratio. It can draw a one-pixel border
        ''' and an upper-case file format label in the bottom right corner. The item's old thumbnail
        ''' is disposed afterwards.
        ''' </summary>
        Private Shared Sub PrepareThumbnailImage(ByRef item As Plugins.Item)
            Dim newImage As New Bitmap(Common.Settings.Main.Items.ItemListThumbnailSize.Width, Common.Settings.Main.Items.ItemListThumbnailSize.Height, Imaging.PixelFormat.Format32bppPArgb)
            Dim gfx = Graphics.FromImage(newImage)

            gfx.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
            gfx.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            gfx.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            gfx.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit

            gfx.DrawImage(item.ThumbnailImage, 0, 0, newImage.Width, newImage.Height)

            If Common.Settings.Main.Items.ItemListDrawBorder Then gfx.DrawRectangle(Pens.Black, 0, 0, newImage.Width - 1, newImage.Height - 1)

            If Common.Settings.Main.Items.ItemListDisplayFileFormatOverlay Then
                ' The overlay font and brush are created once, on the first thumbnail that needs
                ' them, and reused after that.
                If OverlayFont Is Nothing Then
                    OverlayFont = New Font(Common.Forms.Main.lvwItems.Font.Name, 8)
                    OverlayBackBrush = New SolidBrush(Color.FromArgb(200, Color.Black))
                End If

                Dim fileFormat = IO.Path.GetExtension(item.FullUrl)
                ' Path.GetExtension gives Nothing for a null URL and "" when there is no
                ' extension. A bare "." has a length of 1. All three cases draw no label.
                If fileFormat IsNot Nothing AndAlso fileFormat.Length > 1 Then
                    fileFormat = fileFormat.Replace(".", "").ToUpper

                    Dim textSize = TextRenderer.MeasureText(fileFormat, OverlayFont)
                    ' With a 150x150 thumbnail and "JPG" measuring 30x13, the box starts at x=121
                    ' and y=135 and is 27x13. The text is drawn at that same point.
                    gfx.FillRectangle(OverlayBackBrush, newImage.Width - textSize.Width + 1, newImage.Height - textSize.Height - 2, textSize.Width - 3, textSize.Height)
                    TextRenderer.DrawText(gfx, fileFormat, OverlayFont, New Point(newImage.Width - textSize.Width + 1, newImage.Height - textSize.Height - 2), Color.Yellow)
                End If

            End If

            gfx.Dispose()

            ' The new image is stored before the old one is disposed, so item never refers to a
            ' disposed bitmap.
            Dim oldImage = item.ThumbnailImage
            item.ThumbnailImage = newImage
            oldImage.Dispose()
        End Sub
    End Class

End Namespace
