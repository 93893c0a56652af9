' Creates the shared TicSystem plugin host and gives it the main form; Dispose does nothing.
Namespace Core

    Public Class PluginSystem

        Public Shared Property TIC As Plugins.TicSystem

        Friend Shared Sub Initialize()
            TIC = New Plugins.TicSystem()
            TIC.Gui._mainForm = Common.Forms.Main
        End Sub
        Friend Shared Sub Dispose()
        End Sub
    End Class
End Namespace
