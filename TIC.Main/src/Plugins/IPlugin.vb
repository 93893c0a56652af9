' Defines the contract a plugin implements: it reports information, features and settings,
' receives the system and settings through Initialize, and supplies menu items and Item objects.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports VellaZa.Suite

Namespace Plugins

    Public Interface IPlugin

        Function Information() As PluginInformation

        Function SupportedFeatures() As PluginFeatures

        Sub Initialize(system As TicSystem, settings As Global.TIC.Main.Types.Settings)

        ''' <summary>
        ''' IPlugin does not inherit IDisposable, so a Using block cannot call Dispose.
        ''' </summary>
        Sub Dispose()

        Function Options() As List(Of ToolStripItem)

        Function Settings() As PluginSettings

        Function GetItems() As List(Of Item)

        Function GetItem(item As Item) As Item

    End Interface

End Namespace
