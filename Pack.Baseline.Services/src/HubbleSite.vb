Imports System.ComponentModel
Imports TIC.Main
Imports TIC.Main.Plugins
Imports TIC.Main.Types
Imports HtmlAgilityPack

''' <summary>
''' Defines the Service class for HubbleSite
''' </summary>
Public Class HubbleSite
    Implements IService

    '/////////////////////////////////////////////////////////////////////////////////////////////
#Region "Service: Member Variables"
    '/////////////////////////////////////////////////////////////////////////////////////////////

    Private _serviceInformation As ServiceInformation
    Private _supportedFeatures As ServiceFeatures
    Private _serviceOptions As List(Of ToolStripItem)
    Private _serviceSettings As ServiceSettings

    ''' <summary>
    ''' Image sources matched by this list are skipped even when they contain "-thumb".
    ''' </summary>
    Private Shared IgnoreList As String() = {".gif"}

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
        _serviceInformation = New ServiceInformation("HubbleSite", My.Resources.ServiceLogo_HubbleSite, "9354CE8F-E25E-4A0C-A939-F0C441E50700", Rating.Moderate, "http://hubblesite.org/gallery/album/entire/npp/128/", "Sample Author", "tic@author.example", "http://www.author.example/")
        ' Items are read from the ServiceUrl given to the constructor. This is only the site's
        ' home page.
        _serviceInformation.ServiceWebsite = "http://hubblesite.org/"
        ' Define the features that this service supports
        _supportedFeatures = New ServiceFeatures(True, False, False)

        ' Define the settings we use.
        _supportedFeatures.SupportsEditableSettings = True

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
        ' instance must exist first. When Load returns Nothing, fresh defaults are used
        ' instead.
        _serviceSettings = PluginSettings.Load(Of ServiceSettings)(_serviceSettings.SettingsFile)
        If _serviceSettings Is Nothing Then
            _serviceSettings = New ServiceSettings(Me)
        End If
    End Sub

    ''' <summary>
    ''' Dispose of any used resources. This method is called once when the application is closed.
    ''' </summary>
    ''' <remarks>Use this to clean up resources. No need to call GC.Collect() as it is already called.</remarks>
    Public Sub Dispose() Implements IService.Dispose
    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////
#End Region
    '/////////////////////////////////////////////////////////////////////////////////////////////

    '/////////////////////////////////////////////////////////////////////////////////////////////
#Region "Service: Get Item"
    '/////////////////////////////////////////////////////////////////////////////////////////////

    ''' <summary>
    ''' Not used. Required by Interface.
    ''' </summary>
    Public Function GetItem(item As Item) As Item Implements IService.GetItem
        ' Items are complete when built, so no per-item fetch is needed. GetItemViaPlugin is
        ' left unset to match.
        Return Nothing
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
        ' This service has no item limit, so every matching thumbnail on the page is returned.
        Return Backend_GetItems()
    End Function

    '/////////////////////////////////////////////////////////////////////////////////////////////

#End Region
    '/////////////////////////////////////////////////////////////////////////////////////////////

    '/////////////////////////////////////////////////////////////////////////////////////////////
#Region "Backend Functions"
    '/////////////////////////////////////////////////////////////////////////////////////////////

    ''' <summary>
    ''' Returns a list of images from the server.
    ''' </summary>
    Friend Function Backend_GetItems() As List(Of Item)
        ' Create the web client
        Dim client As New HtmlWeb
        client.UseCookies = True

        ' Attempt to load the URL. If something went wrong, return nothing.
        Dim hDoc As HtmlDocument
        Try
            ' Any load failure is shown to the user and Nothing is returned instead of a list.
            hDoc = client.Load(_serviceInformation.ServiceUrl)
        Catch ex As Exception
            MessageBox.Show("There was a problem contacting the " & _serviceInformation.Name & " server." & vbCrLf & vbTab & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
        ' Picks the suffix swapped in for "-thumb". Example: with Large, "m1-thumb.jpg"
        ' becomes "m1-large_web.jpg"; with Full, it becomes "m1-full_jpg.jpg".
        Dim qualitySuffix As String = If(_serviceSettings.Quality = ServiceSettings.Qualities.Full, "-full_jpg", "-large_web")
        ' Create our list to store the images
        Dim images As New List(Of Item)

        ' Parse the DOM and find each image tag that holds a thumbnail

        For Each img As HtmlNode In If(hDoc.DocumentNode.SelectNodes("//img"), New HtmlNodeCollection(Nothing))
            ' Not every img tag has a src, so the attribute is checked for Nothing.
            Dim imgAtt As HtmlAttribute = img.Attributes("src")
            If imgAtt IsNot Nothing Then
                ' Only sources containing "-thumb" are taken as thumbnails.
                If imgAtt.Value.Contains("-thumb") AndAlso Not IPack.TicSystem.Utility.IsIgnoredItem(imgAtt.Value, IgnoreList) Then
                    ' Replace swaps every "-thumb" in the source, not only the last one.
                    images.Add(New Item(imgAtt.Value, imgAtt.Value.Replace("-thumb", qualitySuffix), _serviceInformation.Guid))
                End If
            End If
        Next

        ' Return the items to the system
        Return images
    End Function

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
        ''' Large is listed first, so it is 0, the enum's default value.
        ''' </summary>
        Public Enum Qualities
            Large
            Full
        End Enum

        ''' <summary>
        ''' Must agree with the "Large" given in DefaultValueAttribute, so the property grid
        ''' shows only changed values in bold.
        ''' </summary>
        Private _quality As Qualities = Qualities.Large
        <CategoryAttribute("Images"),
        DescriptionAttribute("The resolution of the downloaded image (not the thumbnail). Large is recommended as Full images can sometimes be tens or even hundreds of megabytes in size. Default is Large."),
        DefaultValueAttribute(GetType(Qualities), "Large"),
        Browsable(True)>
        Public Property Quality As Qualities
            Get
                Return _quality
            End Get
            Set(value As Qualities)
                _quality = value
            End Set
        End Property
    End Class

    '/////////////////////////////////////////////////////////////////////////////////////////////
#End Region
    '/////////////////////////////////////////////////////////////////////////////////////////////

End Class
