Imports TIC.Main.Plugins

''' <summary>
''' The pack entry of the baseline services. The host finds it in Pack.Baseline.dll, and its
''' Initialize registers the eight services. The services reach the host through
''' IPack.TicSystem.Utility and IPack.TicSystem.Gui.
''' </summary>
Public Class IPack
    Implements TIC.Main.Plugins.IPack

    Private _packInformation As PackInformation
    Private ReadOnly _services As New List(Of IService)

    ''' <summary>
    ''' Holds the host object that Initialize was given.
    ''' </summary>
    Public NotInheritable Class TicSystem
        Friend Shared Property Host As TIC.Main.Plugins.TicSystem

        Public Shared ReadOnly Property Utility As TicSystemBackend.Utility
            Get
                Return Host.Utility
            End Get
        End Property

        Public Shared ReadOnly Property Gui As TicSystemBackend.Gui
            Get
                Return Host.Gui
            End Get
        End Property
    End Class

    Public Sub New()
        _packInformation = New PackInformation With {.Name = "Baseline Services", .Guid = "8BB8F70E-F606-4485-9AD9-B9099193A462", .IsPremium = False, .Logo16 = My.Resources.photo_landscape2}
    End Sub

    Public Function Information() As PackInformation Implements TIC.Main.Plugins.IPack.Information
        Return _packInformation
    End Function

    Public Sub Initialize(system As TIC.Main.Plugins.TicSystem, settings As TIC.Main.Types.Settings) Implements TIC.Main.Plugins.IPack.Initialize
        TicSystem.Host = system
        _services.AddRange(New IService() {New Imgur, New FourChan, New Picasa, New Flickr, New FunnyJunk, New HubbleSite, New DeviantArt, New NineGag})
        For Each service As IService In _services
            system.Services.Register(Me, service)
        Next
    End Sub

    Public Sub Dispose() Implements TIC.Main.Plugins.IPack.Dispose
        For Each service As IService In _services
            service.Dispose()
        Next
        _services.Clear()
    End Sub

End Class
