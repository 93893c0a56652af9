' Declares the plugin kinds, the content ratings and an older plugin contract whose members cover
' setup with the system and settings, disposal, menu options, settings, and fetching items.
Namespace Plugins

    Public Enum PluginType
        Service
        System
    End Enum

    Public Enum Rating
        NA
        All
        Teen
        Adult
        Safe
        Moderate
        Lewd
    End Enum

    Public Interface IPluginDEPRECATED
        Function Information() As PluginInformation
        Function SupportedFeatures() As PluginFeatures

        Sub Initialize(system As TicSystem, settings As Types.Settings)
        Sub Dispose()

        Function Options() As List(Of ToolStripItem)

        Function Settings() As PluginSettings

        Function GetItems() As List(Of Item)
        Function GetItem(item As Item) As Item

    End Interface

End Namespace
