Imports TIC.Main
Imports TIC.Main.Plugins
Imports TIC.Main.Types
Imports HtmlAgilityPack
Imports System.IO

''' <summary>
''' Defines the Service class for Imgur
''' </summary>
Public Class Imgur
    Implements IService

    '/////////////////////////////////////////////////////////////////////////////////////////////
#Region "Service: Member Variables"
    '/////////////////////////////////////////////////////////////////////////////////////////////

    Private _serviceInformation As ServiceInformation
    Private _supportedFeatures As ServiceFeatures
    Private _serviceOptions As List(Of ToolStripItem)

    ''' <summary>
    ''' Image sources matched by this list are skipped in Backend_GetItems.
    ''' </summary>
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
        _serviceInformation = New ServiceInformation("Imgur", My.Resources.ServiceLogo_Imgur, "B416CF42-4F67-482B-B2E5-AA9A3532A154", Rating.Adult, "http://imgur.com/gallery/hot", "Sample Author", "tic@author.example", "http://www.author.example/")
        _serviceInformation.ServiceWebsite = "http://imgur.com/"
        ' Define the features that this service supports
        _supportedFeatures = New ServiceFeatures(True, False, False)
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
        ' This service has no settings object and never sets SupportsEditableSettings.
        Return Nothing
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
        ' Create the web client
        Dim client As New HtmlWeb
        client.UseCookies = True

        ' Attempt to load the URL. If something went wrong, return nothing.
        Dim hDoc As HtmlDocument
        Try
            ' Loads ServiceUrl. A failure is shown to the user and Nothing is returned instead
            ' of a list.
            hDoc = client.Load(_serviceInformation.ServiceUrl)
        Catch ex As Exception
            MessageBox.Show("There was a problem contacting the " & _serviceInformation.Name & " server." & vbCrLf & vbTab & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try

        ' Create our list to store the images
        Dim images As New List(Of Item)

        ' The XPath keeps only images with a src, so the attribute lookup below always finds
        ' one.
        Dim imgNodes As HtmlNodeCollection = hDoc.DocumentNode.SelectNodes("//img[@src]")
        If imgNodes Is Nothing Then Return images
        For Each img As HtmlNode In imgNodes
            Dim imgAtt As HtmlAttribute = img.Attributes("src")
            ' Ignored sources are dropped before any URL is built from them.
            If imgAtt.Value Is Nothing OrElse IPack.TicSystem.Utility.IsIgnoredItem(imgAtt.Value, IgnoreList) Then Continue For

            Dim imgUrlExt As String = System.IO.Path.GetExtension(imgAtt.Value)
            Dim itemName As String = System.IO.Path.GetFileNameWithoutExtension(imgAtt.Value)

            ' Prefixing "http:" assumes each src starts with "//" and has no scheme of its
            ' own. The full-size link drops a "b." from the thumbnail, so "abcb.jpg" becomes
            ' "abc.jpg". Replace acts on every "b.", so one elsewhere in the source is removed
            ' too. There is no count limit, so every remaining image is returned.
            Dim item = New Item("http:" & imgAtt.Value, "http:" & imgAtt.Value.Replace("b.", "."), _serviceInformation.Guid)
            images.Add(item)
        Next
        ' Return the items to the system
        Return images
    End Function
    '/////////////////////////////////////////////////////////////////////////////////////////////
#End Region
    '/////////////////////////////////////////////////////////////////////////////////////////////

    '/////////////////////////////////////////////////////////////////////////////////////////////
#Region "Service Settings - N/A"
    '/////////////////////////////////////////////////////////////////////////////////////////////


    '/////////////////////////////////////////////////////////////////////////////////////////////
#End Region
    '/////////////////////////////////////////////////////////////////////////////////////////////

End Class
