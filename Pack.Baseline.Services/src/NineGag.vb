' Scrapes image links from a single listing page and returns them as items through the IService
' plugin contract, with no settings object. Initialize builds a two-entry menu whose click handler
' rewrites the shared CurrentLocationThumb. GetItems hands off to Backend_GetItems, which loads
' that location once and turns each acceptable img source into an item. The full-size link comes
' from a text substitution on the thumbnail URL, not from a second request. Initialize must run
' before Options or Dispose, because both use the menu list it creates.
Imports HtmlAgilityPack
Imports TIC.Main.Plugins

Public Class NineGag : Implements IService

    Private _serviceInformation As ServiceInformation
    Private _supportedFeatures As ServiceFeatures
    Private _serviceOptions As List(Of ToolStripItem)

    ''' <summary>
    ''' Entries handed to IsIgnoredItem along with each image source; a source it flags is skipped.
    ''' </summary>
    Private Shared IgnoreList As String() = {"loading", "nsfw", "quantserve", "Landing"}
    ''' <summary>
    ''' The page Backend_GetItems loads. It is Shared across instances, and its default matches the
    ''' "Hot" entry that starts checked.
    ''' </summary>
    Private Shared Property CurrentLocationThumb As String = "http://9gag.com/hot"
    Private Shared Property CurrentLocationFull As String = "http://9gag.com/hot"

    Public Sub New()
        _serviceInformation = New ServiceInformation("9Gag", My.Resources.ServiceLogo_9Gag, "60444376-7CA8-40D1-914C-CE9B229D3C72", Rating.Adult, "http://9gag.com/hot/", "Plugin Author", "tic@author.example", "http://www.author.example/") With {
                                          .ServiceWebsite = "http://9gag.com/"
                                      }
        _supportedFeatures = New ServiceFeatures(True, False, False)
    End Sub

    Public Function Information() As ServiceInformation Implements IService.Information
        Return _serviceInformation
    End Function

    Public Function SupportedFeatures() As ServiceFeatures Implements IService.SupportedFeatures
        Return _supportedFeatures
    End Function

    Public Function Options() As List(Of ToolStripItem) Implements IService.Options
        Return _serviceOptions
    End Function

    Public Function Settings() As PluginSettings Implements IService.Settings
        ' This service has no settings object, so Nothing is returned.
        Return Nothing
    End Function

    Public Sub Initialize(system As TicSystem, settings As TIC.Main.Types.Settings) Implements IService.Initialize
        _serviceOptions = New List(Of ToolStripItem)
        ' Each Tag holds the page its entry selects, and ctxContext_ItemSelected copies it into
        ' CurrentLocationThumb.
        _serviceOptions.AddRange(New ToolStripItem() {New ToolStripMenuItem("Hot", My.Resources.fire, AddressOf ctxContext_ItemSelected) With {.Tag = "http://9gag.com/hot", .Checked = True},
                                                      New ToolStripMenuItem("Trending", Nothing, AddressOf ctxContext_ItemSelected) With {.Tag = "http://9gag.com/trending"}})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Handlers are detached before the list is cleared, so clicking an entry after disposal no
        ' longer changes the location.
        For Each item As ToolStripItem In _serviceOptions
            If TypeOf item Is ToolStripMenuItem Then
                RemoveHandler item.Click, AddressOf ctxContext_ItemSelected
            End If
        Next
        _serviceOptions.Clear()
        _serviceInformation.Dispose()
    End Sub

    Public Function GetItem(item As Item) As Item Implements IService.GetItem
        ' Single-item lookup returns Nothing for any input.
        Return Nothing
    End Function

    Public Function GetItems() As List(Of Item) Implements IService.GetItems
        ' There is no paging, so each call fetches exactly one page.
        Return Backend_GetItems()
    End Function

#Region "Backend"

    Friend Function Backend_GetItems() As List(Of Item)
        Dim web As New HtmlWeb() With {.UseCookies = True}
        Dim doc As HtmlDocument

        Try
            doc = web.Load(CurrentLocationThumb)
        Catch ex As Exception
            ' A load failure shows a modal error box and returns Nothing instead of a list.
            MessageBox.Show("There was a problem contacting the " & _serviceInformation.Name & " server." & vbNewLine & vbTab & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try

        Dim itemBag As New List(Of Item)

        Dim imgNodes As HtmlNodeCollection = doc.DocumentNode.SelectNodes("//img")
        ' When the page has no img elements, the result is an empty list, not Nothing.
        If imgNodes Is Nothing Then Return itemBag

        For Each linkNode As HtmlNode In imgNodes
            Dim ilink As HtmlAttribute = linkNode.Attributes("src")

            ' Missing, empty and ignored sources are skipped.
            If ilink IsNot Nothing AndAlso ilink.Value IsNot Nothing AndAlso ilink.Value.Length > 0 AndAlso Not IPack.TicSystem.Utility.IsIgnoredItem(ilink.Value, IgnoreList) Then
                Dim _item As New Item
                ' The source is stored exactly as written; no scheme is added to protocol-relative
                ' links.
                _item.ThumbUrl = ilink.Value
                ' Every occurrence of "460s" is replaced, so ".../abc_460s.jpg" becomes
                ' ".../abc_700b.jpg". A source without "460s" gets its thumbnail URL as its full
                ' URL.
                _item.FullUrl = ilink.Value.Replace("460s", "700b")
                itemBag.Add(_item)
            End If
        Next

        Return itemBag
    End Function

    Friend Sub ctxContext_ItemSelected(ByVal sender As Object, ByVal e As EventArgs)
        ' The casts below assume sender is one of the ToolStripMenuItem entries built in
        ' Initialize, whose Tag is a string.
        UncheckMenuItems(sender)

        CurrentLocationThumb = CType(CType(sender, ToolStripMenuItem).Tag, String)
        CurrentLocationFull = CurrentLocationThumb & "src/"
        IPack.TicSystem.Gui.Status("The active sub-service is now " & CType(sender, ToolStripItem).Text & ".")
    End Sub

    ''' <summary>
    ''' After this runs, exactly one menu entry is checked: the one that is the same object as
    ''' selectedItem.
    ''' </summary>
    Private Sub UncheckMenuItems(ByVal selectedItem As ToolStripItem)
        For Each item As ToolStripItem In _serviceOptions
            If TypeOf item Is ToolStripMenuItem Then
                CType(item, ToolStripMenuItem).Checked = (item Is selectedItem)
            End If
        Next
    End Sub

#End Region

End Class
