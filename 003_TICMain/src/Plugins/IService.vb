Namespace Plugins

    ''' <summary>
    ''' Service add-on contract. It has the same members as IPluginDEPRECATED but reports
    ''' ServiceInformation and ServiceFeatures.
    ''' </summary>
    Public Interface IService

        Sub Initialize(system As TicSystem, settings As Types.Settings)
        Sub Dispose()

        Function Information() As ServiceInformation
        Function SupportedFeatures() As ServiceFeatures

        Function Options() As List(Of ToolStripItem)

        Function Settings() As PluginSettings

        Function GetItems() As List(Of Item)
        Function GetItem(item As Item) As Item

    End Interface

End Namespace
