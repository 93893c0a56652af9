Imports System.ComponentModel
Imports TIC.Main
Imports TIC.Main.Plugins
Imports TIC.Main.Types

Imports System.ServiceModel.Syndication
Imports System.Xml
Imports System.Xml.Linq

''' <summary>
''' Defines the Service class for Picasa
''' </summary>
Public Class Picasa
    Implements IService

    '/////////////////////////////////////////////////////////////////////////////////////////////
#Region "Service: Member Variables"
    '/////////////////////////////////////////////////////////////////////////////////////////////

    Private _serviceInformation As ServiceInformation
    Private _supportedFeatures As ServiceFeatures
    Private _serviceOptions As List(Of ToolStripItem)
    Private _serviceSettings As ServiceSettings

    Private Shared IgnoreList As String() = {"images", "quant"}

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
        _serviceInformation = New ServiceInformation("Picasa", My.Resources.ServiceLogo_Picasa, "4DFCE9F9-EBE0-4808-8DCE-36063D31B40E", Rating.Moderate, "http://picasaweb.google.com/data/feed/base/featured?alt=rss&kind=photo&access=public&slabel=featured&hl=en_US", "Sample Author", "tic@author.example", "http://www.author.example/")
        _serviceInformation.ServiceWebsite = "http://picasaweb.google.com/"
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

        ' A value of zero or below would make the loop stop before the first entry, so at
        ' least one image is always allowed.
        If _serviceSettings.MaximumImages <= 0 Then
            _serviceSettings.MaximumImages = 1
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
        ' Feed entries already carry both the thumbnail and the full link, so no per-item
        ' fetch is needed.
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
        Dim ReturnList As New List(Of Item)

        ' Media RSS namespace. The thumbnail and content elements are looked up in it.
        Dim ns As XNamespace = "http://search.yahoo.com/mrss/"
        ' Errors while loading or parsing the feed are not caught here and reach the caller.
        Dim feed As SyndicationFeed
        Using reader As XmlReader = XmlReader.Create(_serviceInformation.ServiceUrl)
            feed = SyndicationFeed.Load(reader)
        End Using
        Dim thumbnailUrl As String = Nothing
        Dim itemUrl As String = Nothing

        Dim counter As Integer

        For Each syItem As SyndicationItem In feed.Items
            ' Checked before each entry, so at most MaximumImages items are returned. counter
            ' rises only when an item is actually added.
            If counter >= _serviceSettings.MaximumImages Then Exit For
            thumbnailUrl = Nothing
            itemUrl = Nothing
            ' The entry's first link is a fallback full-size link. It is overwritten by the
            ' content url when a thumbnail is found.
            If syItem.Links.Count > 0 Then itemUrl = syItem.Links(0).Uri.ToString
            For Each extension As SyndicationElementExtension In syItem.ElementExtensions
                ' Element looks only at direct children, so thumbnail and content must be
                ' children of the extension element, not the extension itself.
                Dim element As XElement = extension.GetObject(Of XElement)()
                Dim thumbnail As XElement = element.Element(ns + "thumbnail")
                If thumbnail IsNot Nothing Then
                    Dim attrib As XAttribute = thumbnail.Attribute("url")
                    thumbnailUrl = attrib.Value
                    ' A content element must sit beside the thumbnail. CStr gives Nothing when
                    ' it has no url attribute, and then the check below skips the entry.
                    itemUrl = CStr(element.Element(ns + "content").Attribute("url"))
                End If
            Next
            ' Both values are cleared at the start of each entry, so a value from an entry that
            ' lacked its partner does not carry into the next entry.
            If thumbnailUrl IsNot Nothing AndAlso itemUrl IsNot Nothing Then
                ReturnList.Add(New Item(thumbnailUrl, itemUrl, _serviceInformation.Guid))
                counter += 1
            End If
        Next

        Return ReturnList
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
        ''' Default 100. Initialize raises values below 1 to 1.
        ''' </summary>
        Private _maximumImages As Integer = 100
        <DescriptionAttribute("The maximum number of images that should be fetched. Default is 100."),
        DefaultValueAttribute(100),
        CategoryAttribute(""),
        Browsable(True)>
        Public Property MaximumImages As Integer
            Get
                Return _maximumImages
            End Get
            Set(value As Integer)
                _maximumImages = value
            End Set
        End Property
    End Class

    '/////////////////////////////////////////////////////////////////////////////////////////////
#End Region
    '/////////////////////////////////////////////////////////////////////////////////////////////

End Class
