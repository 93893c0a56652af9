Imports System.ComponentModel
Imports TIC.Main
Imports TIC.Main.Plugins
Imports TIC.Main.Types
Imports HtmlAgilityPack

''' <summary>
''' Defines the Service class for Funny Junk
''' </summary>
Public Class FunnyJunk
    Implements IService

    '/////////////////////////////////////////////////////////////////////////////////////////////
#Region "Service: Member Variables"
    '/////////////////////////////////////////////////////////////////////////////////////////////

    Private _serviceInformation As ServiceInformation
    Private _supportedFeatures As ServiceFeatures
    Private _serviceOptions As List(Of ToolStripItem)
    Private _serviceSettings As ServiceSettings

    ''' <summary>
    ''' Shared, so a board picked from the menu applies to every instance of this class. It is
    ''' also the prefix joined with each image's parent href in Backend_GetItems.
    ''' </summary>
    Private Shared Property CurrentLocationThumb As String = "http://www.funnyjunk.com/"

    ''' <summary>
    ''' Rewritten on every menu pick as CurrentLocationThumb plus "src/".
    ''' </summary>
    Private Shared Property CurrentLocationFull As String = "http://images.4chan.org/a/src/"

    ''' <summary>
    ''' Image sources matched by this list are skipped when items are built.
    ''' </summary>
    Private Shared IgnoreList As String() = {"transparent_pixel"}
    '/////////////////////////////////////////////////////////////////////////////////////////////
#End Region
    '/////////////////////////////////////////////////////////////////////////////////////////////

    '/////////////////////////////////////////////////////////////////////////////////////////////
#Region "Service: Constructor & Deconstructor"
    '/////////////////////////////////////////////////////////////////////////////////////////////

    Public Sub New()

        ' Provide some information about this service
        ' The 'ServiceLogo' resource in My.Resources is the icon.
        ' You can find more icons in the 'Resources' directory in the project solution.
        _serviceInformation = New ServiceInformation("Funny Junk", My.Resources.ServiceLogo_FunnyJunk, "4CAE8376-63F8-4C8A-8C2D-77D0F0DF40CE", Rating.Adult, "http://www.funnyjunk.com/", "Sample Author", "tic@author.example", "http://www.author.example/")
        _serviceInformation.ServiceWebsite = "http://www.funnyjunk.com/"
        ' Define the features that this service supports
        _supportedFeatures = New ServiceFeatures(True, False, False)

        ' Define the settings we use.
        _supportedFeatures.SupportsEditableSettings = True
        ' Set because GetItem below turns the page link stored in FullUrl into the image link.
        ' The other services here leave it unset and return Nothing from GetItem.
        _supportedFeatures.GetItemViaPlugin = True

        ' Create the default settings.
        _serviceSettings = New ServiceSettings(Me)
    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////
#End Region
    '/////////////////////////////////////////////////////////////////////////////////////////////

    '/////////////////////////////////////////////////////////////////////////////////////////////
#Region "Service: Service Details"
    '/////////////////////////////////////////////////////////////////////////////////////////////

    ''' <summary>
    ''' Returns the version, name etc of this service class in the form of a ServiceInformation class.
    ''' </summary>
    Public Function Information() As ServiceInformation Implements IService.Information
        Return _serviceInformation
    End Function

    ''' <summary>
    ''' Returns a list of which features this service class supports in the form of a ServiceFeatures class.
    ''' </summary>
    Public Function SupportedFeatures() As ServiceFeatures Implements IService.SupportedFeatures
        Return _supportedFeatures
    End Function

    ''' <summary>
    ''' Returns a List of ToolStripItem that the system should display as options to the user.
    ''' </summary>
    Public Function Options() As List(Of ToolStripItem) Implements IService.Options
        Return _serviceOptions
    End Function

    ''' <summary>
    ''' Returns an instance to this service class' setting class
    ''' </summary>
    Public Function Settings() As PluginSettings Implements IService.Settings
        Return _serviceSettings
    End Function

    '/////////////////////////////////////////////////////////////////////////////////////////////
#End Region
    '/////////////////////////////////////////////////////////////////////////////////////////////

    '/////////////////////////////////////////////////////////////////////////////////////////////
#Region "Setup & Teardown"
    '/////////////////////////////////////////////////////////////////////////////////////////////

    ''' <summary>
    ''' Use this to Initialize anything you need for this service. This method is called
    ''' once during Start-Up.
    ''' </summary>
    ''' <param name="system">Instance of the System.</param>
    ''' <param name="settings">Instance of the System.Settings.</param>
    ''' <remarks>You can use this to initialize your class.</remarks>
    Public Sub Initialize(system As TicSystem, settings As Settings) Implements IService.Initialize
        ' Load reads the file named by the default instance made in the constructor, so that
        ' instance must exist before Initialize runs. When Load returns Nothing, fresh
        ' defaults are used instead.
        _serviceSettings = PluginSettings.Load(Of ServiceSettings)(_serviceSettings.SettingsFile)
        If _serviceSettings Is Nothing Then
            _serviceSettings = New ServiceSettings(Me)
        End If
        ' The board menu exists only after this call, so Options returns Nothing until
        ' Initialize has run.
        Backend_SetupGui()
    End Sub

    ''' <summary>
    ''' Dispose of any used resources. This method is called once when the application is closed.
    ''' </summary>
    ''' <remarks>Use this to clean up resources. No need to call GC.Collect() as it is already called.</remarks>
    Public Sub Dispose() Implements IService.Dispose
        ' Remove handlers
        For Each t As ToolStripItem In _serviceOptions
            ' Only menu items had the click handler attached in Backend_SetupGui, so other
            ' item types are skipped.
            If TypeOf t Is ToolStripMenuItem Then
                RemoveHandler t.Click, AddressOf Me.ctxContext_ItemSelected
            End If
        Next
        ' After clearing, Options returns an empty list rather than Nothing.
        _serviceOptions.Clear()

        ' Destroy the service information instance
        _serviceInformation.Dispose()
    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////
#End Region
    '/////////////////////////////////////////////////////////////////////////////////////////////

    '/////////////////////////////////////////////////////////////////////////////////////////////
#Region "Service: Get Item"
    '/////////////////////////////////////////////////////////////////////////////////////////////

    ''' <summary>
    ''' Returns a complete item with data from the one provided if able.
    ''' </summary>
    ''' <param name="item">An item with at least the Thumbnail url filled in</param>
    ''' <returns>The item with the FullUrl filled in (if applicable).</returns>
    Public Function GetItem(item As Item) As Item Implements IService.GetItem
        ' Stops the page from being fetched twice. The flag is set only when an image link was
        ' found.
        If item.ProcessedViaServiceGetItem Then
            Return item
        End If

        ' Here FullUrl still holds the page link built in Backend_GetItems, not an image. The
        ' page is loaded to find the real image.
        Dim pageUrl As String = item.FullUrl

        Dim client As New HtmlWeb
        client.UseCookies = True
        Dim hDoc As HtmlDocument
        Try
            hDoc = client.Load(pageUrl)
        Catch ex As Exception
            ' A failed load returns Nothing, not the unchanged item.
            Return Nothing
        End Try

        ' contains() matches any rel value holding "image_src" as a substring. SelectNodes
        ' gives Nothing, not an empty collection, when nothing matches.
        Dim nodeCol As HtmlNodeCollection = hDoc.DocumentNode.SelectNodes("//link[contains(@rel,'image_src')]")
        If nodeCol Is Nothing Then Return Nothing

        For Each img As HtmlNode In nodeCol
            Dim imgAtt As HtmlAttribute = img.Attributes("href")
            If imgAtt IsNot Nothing Then
                ' The first link with a usable href wins and later ones are ignored. If no
                ' node has an href, the item comes back unflagged with its page link, so a
                ' later call will fetch the page again.
                If imgAtt.Value Is Nothing Then Continue For
                item.FullUrl = imgAtt.Value
                item.ProcessedViaServiceGetItem = True
                Exit For
            End If
        Next

        Return item
    End Function

    '/////////////////////////////////////////////////////////////////////////////////////////////
#End Region
    '/////////////////////////////////////////////////////////////////////////////////////////////

    '/////////////////////////////////////////////////////////////////////////////////////////////
#Region "Service: Get Items"
    '/////////////////////////////////////////////////////////////////////////////////////////////

    ''' <summary>
    ''' Gets items from the web and returns them as a list of items to the system.
    ''' </summary>
    Public Function GetItems() As List(Of Item) Implements IService.GetItems
        ' Values below 1 are stored back as 1. For such values the loop in Backend_GetItems
        ' would already stop after the first item, so this mainly keeps the saved setting
        ' meaningful.
        If _serviceSettings.TotalItems < 1 Then
            _serviceSettings.TotalItems = 1
        End If
        ' Uses whichever page the last menu pick set.
        Return Backend_GetItems(CurrentLocationThumb)
    End Function

    '/////////////////////////////////////////////////////////////////////////////////////////////

#End Region
    '/////////////////////////////////////////////////////////////////////////////////////////////

    '/////////////////////////////////////////////////////////////////////////////////////////////
#Region "Backend Functions"
    '/////////////////////////////////////////////////////////////////////////////////////////////
    ''' <summary>
    ''' Sets up anything extra that the service should handle (Menus Etc.)
    ''' </summary>
    Friend Sub Backend_SetupGui()
        _serviceOptions = New List(Of ToolStripItem)

        ' "&&" shows as a single "&" in the menu, since a lone "&" marks a mnemonic key. Each
        ' Tag is the page loaded once that item is picked. ctxContext_ItemSelected casts it
        ' back to String, so it must stay a String.
        _serviceOptions.AddRange({
                                  New ToolStripMenuItem("Anime && Manga", Nothing, AddressOf ctxContext_ItemSelected) With {.Tag = "http://boards.4chan.org/a/", .Checked = True},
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
                                      New ToolStripMenuItem("Weapons", My.Resources.gun, AddressOf ctxContext_ItemSelected) With {.Tag = "http://boards.4chan.org/k/"}
                                  })
    End Sub

    ''' <summary>
    ''' Returns a list of images from the FunnyJunk server.
    ''' </summary>
    Friend Function Backend_GetItems(pageUrl As String) As List(Of Item)
        ' Create the web client
        Dim client As New HtmlWeb
        client.UseCookies = True

        ' Attempt to load the URL. If something went wrong, return nothing.
        Dim hDoc As HtmlDocument
        Try
            hDoc = client.Load(pageUrl)
        Catch ex As Exception
            ' The error is shown to the user and Nothing is returned, so callers must handle
            ' Nothing as well as a list.
            MessageBox.Show("There was a problem contacting the " & _serviceInformation.Name & " server." & vbCrLf & vbTab & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try

        ' Create our list to store the images
        Dim images As New List(Of Item)

        ' Parse the DOM and find each image that has an 'original' attribute
        Dim nodeCol As HtmlNodeCollection = hDoc.DocumentNode.SelectNodes("//img[@original]")

        ' Returns Nothing, not an empty list, when the page has no image with an original
        ' attribute.
        If nodeCol Is Nothing OrElse nodeCol.Count = 0 Then
            Return Nothing
        End If

        ' Iterate though each image found.
        Dim counter As Integer
        For Each img As HtmlNode In nodeCol
            ' Get the value of the 'original' attribute which contains the URL to the image
            Dim imgAtt As HtmlAttribute = img.Attributes("original")
            ' imgAtt cannot be Nothing here, because the XPath only selects images that have
            ' an original attribute.
            If IPack.TicSystem.Utility.IsIgnoredItem(imgAtt.Value, IgnoreList) Then Continue For

            ' Create a new item.
            Dim i As Item
            Try
                ' The parent node must carry an href, or the lookup throws and is caught
                ' below. The second argument is the page link that GetItem later resolves. Any
                ' failure here skips only this image.
                i = New Item(imgAtt.Value, CurrentLocationThumb & img.ParentNode.Attributes("href").Value, _serviceInformation.Guid)
            Catch ex As Exception
                ' File was already downloaded or Item is ignored through Banned File Protection, or another ignored reason.
                Continue For
            End Try
            ' Add the item to the list
            images.Add(i)
            ' counter rises only for added items, so ignored or skipped images do not count
            ' toward TotalItems.
            counter += 1
            ' Stop if we have enough items
            If counter >= _serviceSettings.TotalItems Then
                Exit For
            End If
        Next
        ' Return the items to the system
        Return images
    End Function

    ''' <summary>
    ''' Called when the user clicks on an item in the context menu
    ''' </summary>
    Friend Sub ctxContext_ItemSelected(sender As Object, e As EventArgs)
        ' Unchecks the others first so only the clicked item ends up checked. sender must be a
        ' ToolStripMenuItem whose Tag is a String, or the casts below throw.
        UncheckMenuItems(DirectCast(sender, ToolStripItem))

        CurrentLocationThumb = DirectCast(DirectCast(sender, ToolStripMenuItem).Tag, String)
        ' Example: a Tag ending in "/a/" gives a full location ending in "/a/src/".
        CurrentLocationFull = CurrentLocationThumb & "src/"

        IPack.TicSystem.Gui.Status("The active sub-service is now " & DirectCast(sender, ToolStripItem).Text & ".")
    End Sub

    ''' <summary>
    ''' Keeps exactly one menu item checked, like a radio group. Items that are not menu items,
    ''' such as separators, are left alone.
    ''' </summary>
    Private Sub UncheckMenuItems(selectedItem As ToolStripItem)
        For Each t As ToolStripItem In _serviceOptions
            If TypeOf t Is ToolStripMenuItem Then
                DirectCast(t, ToolStripMenuItem).Checked = (t Is selectedItem)
            End If
        Next
    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////
#End Region
    '/////////////////////////////////////////////////////////////////////////////////////////////

    '/////////////////////////////////////////////////////////////////////////////////////////////
#Region "Service Settings"
    '/////////////////////////////////////////////////////////////////////////////////////////////

    <Serializable>
    Public Class ServiceSettings : Inherits PluginSettings

        Public Sub New(ByVal owner As IService)
            MyBase.New(owner)
        End Sub

        ''' <summary>
        ''' Default 100. No upper bound is enforced here, and GetItems raises values below 1 to
        ''' 1.
        ''' </summary>
        Private _totalItems As Integer = 100
        <CategoryAttribute(""),
        DescriptionAttribute("The total number of items that should be fetched at one time. Default is 100. Maxiumum is typically 298."),
        DefaultValueAttribute(100),
        Browsable(True)>
        Public Property TotalItems As Integer
            Get
                Return _totalItems
            End Get
            Set(value As Integer)
                _totalItems = value
            End Set
        End Property
    End Class

    '/////////////////////////////////////////////////////////////////////////////////////////////
#End Region
    '/////////////////////////////////////////////////////////////////////////////////////////////

End Class
