' Exposes the Imgur service to the host through IPlugin and keeps its state in shared fields, so
' Core can reach it without an instance. Initialize builds the menu of gallery addresses and
' stores the host objects. It must run before a menu click, because the handler in Core reads
' _options and _ticSystem. Information, SupportedFeatures and Options return the same shared
' objects on each call, GetItems hands the scraping to Core, and GetItem returns items unchanged.
Imports TIC.Main.Plugins
Imports TIC.Main.Types
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.Remoting.Channels

Public Class Plugin
    Implements TIC.Main.Plugins.IPlugin

    ''' <summary>
    ''' Filled by Initialize and also walked by Core.UncheckMenuItems, so entries added here take
    ''' part in the checkmark handling.
    ''' </summary>
    Friend Shared _options As List(Of ToolStripItem)
    Friend Shared _ticSettings As TIC.Main.Types.Settings
    ''' <summary>
    ''' Core uses this to post status text after a menu selection.
    ''' </summary>
    Friend Shared _ticSystem As TicSystem
    ''' <summary>
    ''' Its Guid is stamped onto every Item that Core.GetItems builds.
    ''' </summary>
    Friend Shared _pluginInfo As New PluginInformation("Imgur", _
                                                       My.Resources.ServiceLogo16, _
                                                       "9DAC95C4-71E5-40D9-97AF-7A213E3EA604", _
                                                       Rating.One, _
                                                       "http://imgur.com/gallery/hot", _
                                                       "Sam Sample", _
                                                       "plugins@plugin-maker.example", _
                                                       "http://www.plugin-maker.example/") With {.ServiceWebsite = "http://imgur.com/", _
                                                                                                  .IsPremium = False}
    Friend Shared _supportedFeatures As New PluginFeatures(True, False, False)

#Region "IPlugin Methods"

#Region "Initialize"
    Public Sub Initialize(ByVal hostSystem As TicSystem, ByVal hostSettings As TIC.Main.Types.Settings) Implements IPlugin.Initialize
        _options = New List(Of ToolStripItem)
        ' Each Tag is the address that Core.ctxContext_ItemSelected copies into Core's current
        ' location. New starts checked because Core's default location is the same New gallery
        ' address. The separator has no handler and is skipped when checkmarks are reset.
        _options.AddRange( _
            New ToolStripItem() {New ToolStripMenuItem("New", My.Resources.sun, AddressOf Core.ctxContext_ItemSelected) With {.Tag = "http://imgur.com/gallery/new", .Checked = True}, _
                                 New ToolStripMenuItem("Hot", My.Resources.fire, AddressOf Core.ctxContext_ItemSelected) With {.Tag = "http://imgur.com/gallery/hot"}, _
                                 New ToolStripSeparator(), _
                                 New ToolStripMenuItem("Top (this week)", Nothing, AddressOf Core.ctxContext_ItemSelected) With {.Tag = "http://imgur.com/gallery/top/week"}, _
                                 New ToolStripMenuItem("Top (this month)", Nothing, AddressOf Core.ctxContext_ItemSelected) With {.Tag = "http://imgur.com/gallery/top/month"}, _
                                 New ToolStripMenuItem("Top (all time)", Nothing, AddressOf Core.ctxContext_ItemSelected) With {.Tag = "http://imgur.com/gallery/top/all"}})

        _ticSettings = hostSettings
        _ticSystem = hostSystem
    End Sub
#End Region

#Region "Dispose"
    ''' <summary>
    ''' Nothing is released here, and the shared fields keep their values after this call.
    ''' </summary>
    Public Sub Dispose() Implements IPlugin.Dispose
    End Sub
#End Region

#Region "Information"
    Public Function Information() As PluginInformation Implements IPlugin.Information
        Return _pluginInfo
    End Function
#End Region

#Region "SupportedFeatures"
    Public Function SupportedFeatures() As PluginFeatures Implements IPlugin.SupportedFeatures
        Return _supportedFeatures
    End Function
#End Region

#Region "Options"
    ''' <summary>
    ''' Returns the live list, so the host shows the same items whose Checked state Core changes.
    ''' </summary>
    Public Function Options() As List(Of ToolStripItem) Implements IPlugin.Options
        Return _options
    End Function
#End Region

#Region "Settings"
    ''' <summary>
    ''' Returns Nothing, so the host receives no PluginSettings object.
    ''' </summary>
    Public Function Settings() As PluginSettings Implements IPlugin.Settings
        Return Nothing
    End Function
#End Region

#End Region

#Region "IService Methods"

#Region "GetItems"
    ''' <summary>
    ''' Loads whichever gallery was last chosen in the menu, or the New gallery before any choice.
    ''' </summary>
    Public Function GetItems() As System.Collections.Generic.List(Of TIC.Main.Plugins.Item) Implements IPlugin.GetItems
        ' Delegate the call to Core
        Return Core.GetItems()
    End Function
#End Region

#Region "GetItem"
    Public Function GetItem(ByVal item As TIC.Main.Plugins.Item) As TIC.Main.Plugins.Item Implements TIC.Main.Plugins.IPlugin.GetItem
        ' This function usually allows you to collect more information on the item and save such as full
        ' title, full description, tags, views and so on. In my case I don't need it.
        Return item
    End Function
#End Region

#End Region

End Class
