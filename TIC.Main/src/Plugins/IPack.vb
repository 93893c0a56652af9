' Members a pack provides: initialisation, disposal and its information.
Namespace Plugins
    Public Interface IPack
        Sub Initialize(system As TicSystem, settings As Types.Settings)
        Sub Dispose()
        Function Information() As PackInformation
    End Interface
End Namespace
