' Scrapes the currently selected board page for thumbnail images and turns each one into an Item
' that pairs the thumbnail URL with the link wrapped around it. GetItems loads the page from the
' shared CurrentLocationThumb and filters img tags through IgnoreItem. The menu handler, wired up
' by Plugin, replaces that shared location and checks only the chosen item, so the next GetItems
' call reads the new board.
Imports TIC.Main.Plugins
Imports TIC.Main
Imports System
Imports System.IO
Imports System.Windows.Forms
Imports HtmlAgilityPack
Imports System.Linq

Class Core

    ''' <summary>
    ''' Entries match as case-insensitive substrings of an image src, and any match drops that
    ''' image.
    ''' </summary>
    Private Shared IgnoreList As String() = {"1303750724965", "1300999117557", "1300849100364", "1203622889390"}
    ''' <summary>
    ''' Starts at the same board as the menu item Plugin checks by default.
    ''' </summary>
    Private Shared Property CurrentLocationThumb As String = "http://boards.4chan.org/a/"
    Private Shared Property CurrentLocationFull As String = "http://images.4chan.org/a/src/"


    Friend Shared Function GetItems() As List(Of Item)
        Dim web As New HtmlWeb()
        Dim doc As HtmlAgilityPack.HtmlDocument
        Dim debug As Boolean = False

        web.UseCookies = True

        If debug Then
            doc = New HtmlAgilityPack.HtmlDocument

            If Not File.Exists("C:\tic_4chan_debug.txt") Then
                doc = web.Load(CurrentLocationThumb)
                doc.Save("C:\tic_4chan_debug.txt")
            Else
                doc.Load("C:\tic_4chan_debug.txt")
            End If
        Else
            doc = web.Load(CurrentLocationThumb)
        End If

        Dim lstItems As New List(Of Item)

        Dim nodes As HtmlNodeCollection = doc.DocumentNode.SelectNodes("//img")
        ' SelectNodes gives Nothing rather than an empty collection when the page has no img,
        ' hence the early empty result.
        If nodes Is Nothing Then Return lstItems
        For Each nodeImage As HtmlNode In nodes
            Dim attSRC As HtmlAttribute = nodeImage.Attributes("src")

            ' Only images whose src contains thumb/ count, so logos and other page images are
            ' skipped.
            If attSRC IsNot Nothing AndAlso (Not attSRC.Value Is Nothing) AndAlso attSRC.Value.Length > 0 AndAlso attSRC.Value.Contains("thumb/") AndAlso (Not IgnoreItem(attSRC.Value)) Then
                Dim tmpItem As New Item
                Dim fullURL As String

                ' The full-size URL comes from the href of the image's parent element, so an image
                ' not wrapped in a link is skipped.
                Dim attHREF As HtmlAttribute = attSRC.OwnerNode.ParentNode.Attributes("href")
                If attHREF Is Nothing Then Continue For
                fullURL = attHREF.Value

                ' Protocol-relative values starting with // get an http: prefix; other values pass
                ' through unchanged.
                tmpItem.ThumbUrl = If(attSRC.Value.StartsWith("//"), "http:" & attSRC.Value, attSRC.Value)
                tmpItem.FullUrl = If(fullURL.StartsWith("//"), "http:" & fullURL, fullURL)

                lstItems.Add(tmpItem)
            End If
        Next

        Return lstItems
    End Function

    Private Shared Function IgnoreItem(url As String) As Boolean
        If (url Is Nothing) OrElse url.Length = 0 Then Return True

        url = url.ToLower

        For Each item As String In IgnoreList
            If url.Contains(item.ToLower) Then Return True
        Next

        Return False
    End Function

    ''' <summary>
    ''' The sender's Tag must hold the board URL as a String, or the cast fails.
    ''' </summary>
    Friend Shared Sub ctxContext_ItemSelected(sender As Object, e As EventArgs)
        UncheckMenuItems(DirectCast(sender, ToolStripItem))

        CurrentLocationThumb = DirectCast(DirectCast(sender, ToolStripMenuItem).Tag, String)
        CurrentLocationFull = CurrentLocationThumb & "src/"
        Plugin._ticSystem.Gui.Status("The active sub-service is now " & DirectCast(sender, ToolStripItem).Text & ".")
    End Sub

    Private Shared Sub UncheckMenuItems(selectedItem As ToolStripItem)
        For Each menuItem As ToolStripItem In Plugin._options
            If TypeOf menuItem Is ToolStripMenuItem Then
                DirectCast(menuItem, ToolStripMenuItem).Checked = (menuItem Is selectedItem)
            End If
        Next
    End Sub

End Class
