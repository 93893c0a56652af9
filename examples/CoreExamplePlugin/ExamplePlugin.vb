Imports VellaZa.Suite.Core.AppFramework
Imports VellaZa.Suite.Core.AppFramework.Plugins

''' <summary>
''' The example's plugin: AppPlugins finds it by its file name (Plugin.CoreExample.dll) and its
''' PluginAttribute, creates it, reads its settings and initialises it.
''' </summary>
<Plugin("3f1d2c5e-7a4b-4c1e-9b0a-5e6f7a8b9c01", "Core Example Plugin", Category:="Examples", SettingsType:=GetType(ExamplePluginSettings))>
Public Class ExamplePlugin
    Implements IPlugin

    ''' <summary>
    ''' Kept from Initialize because ShuttingDown gets only a sender and event args and still logs
    ''' through the App.
    ''' </summary>
    Private _app As App

    Public Function Initialize(app As App, host As PluginHost, plugin As Plugin, settings As Object, reserved As Object) As PluginInitializationResults Implements IPlugin.Initialize
        _app = app
        ' The object passed in is an instance of the attribute's SettingsType, so the cast holds;
        ' the count goes up by one on each Initialize.
        Dim pluginSettings = DirectCast(settings, ExamplePluginSettings)
        pluginSettings.TimesInitialized += 1
        app.Logging.Add($"{plugin.Name} initialised ({pluginSettings.TimesInitialized}. time, settings file {IO.Path.GetFileName(plugin.SettingsFilename)}).", Logging.Levels.Information, "Plugin")
        Return PluginInitializationResults.OK
    End Function

    Public Sub ShuttingDown(sender As Object, e As EventArgs) Implements IPlugin.ShuttingDown
        _app.Logging.Add("Core Example Plugin: shutting down.", Logging.Levels.Information, "Plugin")
    End Sub

End Class

''' <summary>
''' The type named in SettingsType; its one property is the counter that Initialize raises.
''' </summary>
Public Class ExamplePluginSettings
    Public Property TimesInitialized As Integer
End Class
