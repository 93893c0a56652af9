Namespace Plugins

    ''' <summary>
    ''' Service add-on contract. It has the same members as IPluginDEPRECATED but reports
    ''' ServiceInformation and ServiceFeatures.
    ''' </summary>
    Public Interface IService
        Inherits IDisposable

        ''' <summary>
        ''' The kind of service. The services list shows the Booru services.
        ''' </summary>
        Enum ServiceType
            Booru = 0
        End Enum

        Sub Initialize(system As TicSystem, settings As Types.Settings)

        Function Information() As ServiceInformation
        Function SupportedFeatures() As ServiceFeatures

        Function Options() As List(Of ToolStripItem)

        Function Settings() As PluginSettings

        Function GetItems() As List(Of Item)
        Function GetItem(item As Item) As Item

    End Interface

End Namespace
