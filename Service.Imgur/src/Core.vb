' Scrapes the gallery page at the currently selected address and turns each usable img tag into an
' Item. GetItems downloads the page with cookies enabled, filters each src through IgnoreItem and
' tags each Item with the plugin Guid. Menu clicks go through ctxContext_ItemSelected, which
' checks only the chosen entry and swaps the shared address that the next GetItems call loads.
Imports System.IO
Imports System.Windows.Forms
Imports HtmlAgilityPack
Imports TIC.Main
Imports TIC.Main.Plugins

Friend Class Core

    ''' <summary>
    ''' Any src that contains one of these, compared case-insensitively, is dropped by IgnoreItem.
    ''' </summary>
    Private Shared IgnoreList() As String = {"images", "quant"}
    ''' <summary>
    ''' Starts on the New gallery, which matches the menu entry that Initialize pre-checks; only
    ''' ctxContext_ItemSelected changes it.
    ''' </summary>
    Private Shared Property CurrentLocation As String = "http://imgur.com/gallery/new"

    Friend Shared Function GetItems() As List(Of Item)
        ' Download and parse the page
        Dim hw As New HtmlWeb
        Dim shouldGoDeeper As Boolean = False
        hw.UseCookies = True
        Dim doc As HtmlAgilityPack.HtmlDocument = hw.Load(CurrentLocation)

        Dim Items As List(Of Item) = New List(Of Item)
        Dim nodes As HtmlNodeCollection = doc.DocumentNode.SelectNodes("//img[@src]")
        ' SelectNodes returns Nothing rather than an empty collection when no img has a src, so an
        ' empty list comes back.
        If nodes Is Nothing Then Return Items
        For Each Node As HtmlNode In nodes
            Dim itemSrc As HtmlAttribute = Node.Attributes("src")

            ' If itemSrc is null then continue to the next item.
            If itemSrc.Value Is Nothing OrElse IgnoreItem(itemSrc.Value) Then
                Continue For
            End If

            Dim itemExtension As String = Path.GetExtension(itemSrc.Value)
            Dim itemName As String = Path.GetFileNameWithoutExtension(itemSrc.Value)

            ' The second URL replaces every "b." with ".", so ".../abcb.jpg" becomes
            ' ".../abc.jpg".
            Dim newItem As New Item(itemSrc.Value, _
                                    itemSrc.Value.Replace("b.", "."), _
                                    Plugin._pluginInfo.Guid)

            ' Add item to list
            Items.Add(newItem)
        Next

        Return Items
    End Function

    ''' <summary>
    ''' Null or empty URLs count as ignored; ".../Images/x.png" lowercases to contain "images" and
    ''' returns True.
    ''' </summary>
    Private Shared Function IgnoreItem(ByVal url As String) As Boolean
        If url Is Nothing OrElse url.Length = 0 Then
            Return True
        End If

        url = url.ToLower()
        For Each match As String In IgnoreList
            If url.Contains(match.ToLower()) Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Tag must hold the gallery address as a String. The checkmarks are updated before the address
    ''' changes, and the status line names the clicked entry's text.
    ''' </summary>
    Friend Shared Sub ctxContext_ItemSelected(ByVal sender As Object, ByVal e As System.EventArgs)
        UncheckMenuItems(CType(sender, ToolStripItem))
        CurrentLocation = DirectCast(CType(sender, ToolStripMenuItem).Tag, String)
        Plugin._ticSystem.Gui.Status("The active sub-service is now " & CType(sender, ToolStripItem).Text & ".")
    End Sub

    ''' <summary>
    ''' The type test skips separators, and the reference comparison leaves only the clicked entry
    ''' checked.
    ''' </summary>
    Private Shared Sub UncheckMenuItems(ByVal selectedItem As ToolStripItem)
        For Each Items As ToolStripItem In Plugin._options
            If TypeOf Items Is ToolStripMenuItem Then
                CType(Items, ToolStripMenuItem).Checked = (Items Is selectedItem)
            End If
        Next
    End Sub

End Class
