' Scrapes image links from a chosen board's pages and returns them as items for the host program
' through the IService plugin contract. GetItems clamps the page count held in ServiceSettings,
' fetches each page in parallel through Backend_GetItems, and merges the results into one list.
' Backend_GetItems loads a page with HtmlAgilityPack and pairs each accepted img source with its
' parent's href as the full-size link. The menu built during Initialize lets the user pick a
' board, and its click handler rewrites the shared CurrentLocationThumb that the next GetItems
' call reads. Initialize must run before Options or Dispose, because both use the menu list it
' creates.
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports HtmlAgilityPack
Imports TIC.Main.Plugins

Public Class FourChan : Implements IService

    Private _serviceInformation As ServiceInformation
    Private _supportedFeatures As ServiceFeatures
    Private _serviceOptions As List(Of ToolStripItem)
    Private _serviceSettings As ServiceSettings

    ''' <summary>
    ''' Entries handed to IsIgnoredItem along with each image source; a source it flags is not
    ''' turned into an item. The list is Shared, so every instance uses the same one.
    ''' </summary>
    Private Shared IgnoreList As String() = {"modicon", "sticky", "closed", "filedeleted", "/temp/", "1300999117557", "1300849100364", "1203622889390"}
    ''' <summary>
    ''' GetItems builds every page URL from this board root. It is Shared, so a board picked through
    ''' any instance's menu applies to all instances, and its default matches the menu entry that
    ''' starts checked.
    ''' </summary>
    Private Shared Property CurrentLocationThumb As String = "http://boards.4chan.org/a/"
    Private Shared Property CurrentLocationFull As String = "http://images.4chan.org/a/src/"

    Public Sub New()
        _serviceInformation = New ServiceInformation("4Chan", My.Resources.ServiceLogo_4Chan, "2E84EEC2-CF68-4E3A-A776-9F17BE7889A0", Rating.Adult, "http://boards.4chan.org/a/", "Plugin Author", "tic@author.example", "http://www.author.example/") With {
                                              .ServiceWebsite = "http://boards.4chan.org/"
                                          }
        _supportedFeatures = New ServiceFeatures(True, False, False) With {
                                          .SupportsEditableSettings = True
                                      }
        ' A default settings object exists from construction, so Initialize can read its
        ' SettingsFile before replacing it with the loaded copy.
        _serviceSettings = New ServiceSettings(Me)
    End Sub

    ''' <summary>
    ''' Serializable holder for the one user setting; Initialize rebuilds it from file through
    ''' PluginSettings.Load.
    ''' </summary>
    <Serializable>
    Public Class ServiceSettings : Inherits PluginSettings
        ''' <summary>
        ''' The default of 2 matches the DefaultValue attribute. The setter accepts any value, and
        ''' the range is enforced only when GetItems runs.
        ''' </summary>
        Private _totalPages As Integer = 2

        <Category("")>
        <Browsable(True)>
        <Description("The total number of pages of images that should be fetched at one time. Default is 2 (approx 69 images).")>
        <DefaultValue(2)>
        Public Property TotalPages As Integer
            Get
                Return _totalPages
            End Get
            Set(value As Integer)
                _totalPages = value
            End Set
        End Property

        Public Sub New(owner As IService)
            MyBase.New(owner)
        End Sub
    End Class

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
        Return _serviceSettings
    End Function

    Public Sub Initialize(system As TicSystem, settings As TIC.Main.Types.Settings) Implements IService.Initialize
        ' If loading yields Nothing, a fresh default is used instead, so _serviceSettings is never
        ' left Nothing after Initialize.
        _serviceSettings = PluginSettings.Load(Of ServiceSettings)(_serviceSettings.SettingsFile)
        If _serviceSettings Is Nothing Then
            _serviceSettings = New ServiceSettings(Me)
        End If

        ' The menu is built here rather than in the constructor, so Options returns Nothing until
        ' Initialize has run.
        Backend_SetupGui()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Handlers are detached from the menu entries before the list is cleared, so clicking an
        ' entry after disposal no longer changes the board location.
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
        Dim parallelResultStream As ConcurrentBag(Of Item)

        ' The count is clamped to the range 1 to 11 and written back into the settings, so the
        ' correction also holds for later calls. For example, 0 becomes 1 and 15 becomes 11.
        If _serviceSettings.TotalPages < 1 Then _serviceSettings.TotalPages = 1
        If _serviceSettings.TotalPages > 11 Then _serviceSettings.TotalPages = 11

        Dim itemBag As New List(Of Item)
        ' A ConcurrentBag collects the items because the page lambdas run on several threads at
        ' once. As a result, the final list follows no page order.
        parallelResultStream = New ConcurrentBag(Of Item)()
        ' The upper bound is exclusive, so pageNumber runs from 1 to TotalPages. Page 1 is the
        ' board root, and the others are appended to it. With TotalPages = 3 the URLs are root,
        ' root & "2" and root & "3".
        System.Threading.Tasks.Parallel.For(1, _serviceSettings.TotalPages + 1, Sub(pageNumber)
                                                                                    Dim pageUrl As String
                                                                                    If pageNumber > 1 Then
                                                                                        pageUrl = CurrentLocationThumb & pageNumber.ToString
                                                                                    Else
                                                                                        pageUrl = CurrentLocationThumb
                                                                                    End If

                                                                                    ' A page that fails to load or has no img elements
                                                                                    ' yields Nothing, and that page adds nothing to the
                                                                                    ' result.
                                                                                    Dim pageItems As List(Of Item) = Backend_GetItems(pageUrl)
                                                                                    If pageItems IsNot Nothing AndAlso pageItems.Count > 0 Then
                                                                                        For i As Integer = 0 To pageItems.Count - 1
                                                                                            If Not parallelResultStream.Contains(pageItems(i)) Then parallelResultStream.Add(pageItems(i))
                                                                                        Next
                                                                                    End If
                                                                                End Sub)
        ' Parallel.For returns only after every page has finished, so the bag is complete when it
        ' is copied.
        itemBag.AddRange(parallelResultStream)
        Return itemBag
    End Function

#Region "Backend"

    ''' <summary>
    ''' Each entry's Tag holds the board root that ctxContext_ItemSelected copies into
    ''' CurrentLocationThumb. The first entry starts checked to match the default location.
    ''' </summary>
    Friend Sub Backend_SetupGui()
        _serviceOptions = New List(Of ToolStripItem)
        ' A doubled ampersand shows as a single "&" in a ToolStrip label, because a single one
        ' marks a mnemonic key.
        _serviceOptions.AddRange(New ToolStripItem() {New ToolStripMenuItem("Anime && Manga", Nothing, AddressOf ctxContext_ItemSelected) With {.Tag = "http://boards.4chan.org/a/", .Checked = True},
                                                    New ToolStripMenuItem("Anime Wallpapers", Nothing, AddressOf ctxContext_ItemSelected) With {.Tag = "http://boards.4chan.org/w/"},
                                                    New ToolStripMenuItem("Artwork", Nothing, AddressOf ctxContext_ItemSelected) With {.Tag = "http://boards.4chan.org/ic/"},
                                                    New ToolStripMenuItem("Comics && Cartoons", Nothing, AddressOf ctxContext_ItemSelected) With {.Tag = "http://boards.4chan.org/co/"},
                                                    New ToolStripMenuItem("Cosplay", Nothing, AddressOf ctxContext_ItemSelected) With {.Tag = "http://boards.4chan.org/cgl/"},
                                                    New ToolStripMenuItem("Food && Cooking", My.Resources.lemon, AddressOf ctxContext_ItemSelected) With {.Tag = "http://boards.4chan.org/ck/"},
                                                    New ToolStripMenuItem("International", My.Resources.flag_generic, AddressOf ctxContext_ItemSelected) With {.Tag = "http://boards.4chan.org/int/"},
                                                    New ToolStripMenuItem("Mecha", Nothing, AddressOf ctxContext_ItemSelected) With {.Tag = "http://boards.4chan.org/m/"},
                                                    New ToolStripMenuItem("Music", My.Resources.music_yellow, AddressOf ctxContext_ItemSelected) With {.Tag = "http://boards.4chan.org/mu/"},
                                                    New ToolStripMenuItem("Otaku Culture", Nothing, AddressOf ctxContext_ItemSelected) With {.Tag = "http://boards.4chan.org/jp/"},
                                                    New ToolStripMenuItem("Photography", My.Resources.camera2, AddressOf ctxContext_ItemSelected) With {.Tag = "http://boards.4chan.org/p/"},
                                                    New ToolStripMenuItem("Sports", My.Resources.soccer_ball, AddressOf ctxContext_ItemSelected) With {.Tag = "http://boards.4chan.org/sp/"},
                                                    New ToolStripMenuItem("Technology", Nothing, AddressOf ctxContext_ItemSelected) With {.Tag = "http://boards.4chan.org/g/"},
                                                    New ToolStripMenuItem("Television && Film", My.Resources.plasma_tv, AddressOf ctxContext_ItemSelected) With {.Tag = "http://boards.4chan.org/tv/"},
                                                    New ToolStripMenuItem("Video Games", My.Resources.joypad, AddressOf ctxContext_ItemSelected) With {.Tag = "http://boards.4chan.org/v/"},
                                                    New ToolStripMenuItem("Wallpaper/General", Nothing, AddressOf ctxContext_ItemSelected) With {.Tag = "http://boards.4chan.org/wg/"},
                                                    New ToolStripMenuItem("Weapons", My.Resources.gun, AddressOf ctxContext_ItemSelected) With {.Tag = "http://boards.4chan.org/k/"}})
    End Sub

    ''' <summary>
    ''' Retrieve images from a desired Url.
    ''' </summary>
    ''' <param name="pageUrl">The url of the website to retrieve the images</param>
    Friend Function Backend_GetItems(pageUrl As String) As List(Of Item)
        ' Each call creates its own HtmlWeb, so the parallel page fetches in GetItems do not share
        ' one.
        Dim web As New HtmlWeb With {.UseCookies = True}
        Dim doc As HtmlDocument

        Try
            doc = web.Load(pageUrl)
        Catch ex As Exception
            ' A load failure shows a modal error box and returns Nothing, which GetItems treats as
            ' an empty page. When several pages fail in parallel, one box can appear per page.
            MessageBox.Show("There was a problem contacting the " & _serviceInformation.Name & " server." & vbNewLine & vbTab & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try

        Dim itemBag As New List(Of Item)
        Dim linkNodes As HtmlNodeCollection = doc.DocumentNode.SelectNodes("//img")

        ' A page with no img elements yields Nothing rather than an empty list.
        If linkNodes Is Nothing OrElse linkNodes.Count = 0 Then Return Nothing

        For Each linkNode As HtmlNode In linkNodes
            Dim ilink As HtmlAttribute = linkNode.Attributes("src")

            If ilink Is Nothing OrElse ilink.Value Is Nothing OrElse ilink.Value.Length = 0 Then
                Continue For
            End If
            Console.WriteLine(ilink.Value)

            ' A source is kept only if it contains "s." somewhere and IsIgnoredItem does not flag
            ' it against IgnoreList.
            If ilink.Value.Contains("s.") AndAlso Not IPack.TicSystem.Utility.IsIgnoredItem(ilink.Value, IgnoreList) Then
                Dim _item As New Item
                ' The full-size link is the href of the image's parent, so an image that does not
                ' sit directly inside an element carrying href is skipped.
                Dim hrefAttribute As HtmlAttribute = ilink.OwnerNode.ParentNode.Attributes("href")
                If hrefAttribute Is Nothing OrElse hrefAttribute.Value Is Nothing Then Continue For
                Dim itemLink As String = hrefAttribute.Value
                _item.ThumbUrl = If(ilink.Value.StartsWith("//"), "http:" & ilink.Value, ilink.Value)
                _item.FullUrl = If(itemLink.StartsWith("//"), "http:" & itemLink, itemLink)
                itemBag.Add(_item)
            End If
        Next

        ' If img elements exist but none pass the filters, the result is an empty list rather than
        ' Nothing.
        Return itemBag
    End Function

    ''' <summary>
    ''' Event raised when a sub-service toolstrip item has been selected
    ''' </summary>
    ''' <param name="sender">the <see cref="ToolStripMenuItem">ToolStripMenuItem</see> that was clicked</param>
    ''' <param name="e">The event args for this event</param>
    Friend Sub ctxContext_ItemSelected(ByVal sender As Object, ByVal e As EventArgs)
        ' The casts below assume sender is a ToolStripMenuItem whose Tag is a string, which holds
        ' for every entry built in Backend_SetupGui.
        UncheckMenuItems(sender)

        CurrentLocationThumb = CType(CType(sender, ToolStripMenuItem).Tag, String)
        CurrentLocationFull = CurrentLocationThumb & "src/"
        IPack.TicSystem.Gui.Status("The active sub-service is now " & CType(sender, ToolStripItem).Text & ".")
    End Sub

    ''' <summary>
    ''' After this runs, exactly one menu entry is checked: the one that is the same object as
    ''' selectedItem, compared by reference.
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
