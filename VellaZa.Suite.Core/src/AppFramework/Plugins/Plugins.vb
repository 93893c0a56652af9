Imports Newtonsoft.Json

Namespace AppFramework.Plugins

    ''' <summary>
    ''' The host object an application hands to its plugins through Initialize(Of T)(pluginHost).
    ''' </summary>
    Public Class PluginHost
    End Class

    ''' <summary>
    ''' Implemented by a plugin class, which also carries a <see cref="PluginAttribute"/>.
    ''' </summary>
    Public Interface IPlugin
        Function Initialize(app As App, host As PluginHost, plugin As Plugin, settings As Object, reserved As Object) As PluginInitializationResults
        Sub ShuttingDown(sender As Object, e As EventArgs)
    End Interface

    Public Enum PluginInitializationResults
        NotInitialized = 0
        OK
        Failed
    End Enum

    ''' <summary>
    ''' Names a plugin class: its Guid and name, and optionally its category and the type of its
    ''' settings (read from and saved to Locations.Path.PluginSettings).
    ''' </summary>
    <AttributeUsage(AttributeTargets.Class, AllowMultiple:=False)>
    Public Class PluginAttribute
        Inherits Attribute

        Public Sub New(guid As String, name As String)
            Me.Guid = guid
            Me.Name = name
        End Sub

        Public ReadOnly Property Guid As String
        Public ReadOnly Property Name As String
        Public Property Category As String = ""
        Public Property SettingsType As Type
    End Class

    ''' <summary>
    ''' A plugin found by AppPlugins.ScanPlugins.
    ''' </summary>
    <JsonObject(MemberSerialization.OptIn)>
    Public Class Plugin

        Friend _guid As String = ""
        Friend _name As String = ""
        Friend _path As String = ""
        Friend _category As String = ""
        Friend _settingsFilename As String = ""
        Friend _settingsType As Type
        Friend _settings As Object
        Friend _iplugin As IPlugin
        Friend _initializationResult As PluginInitializationResults

        Public Sub New(attribute As PluginAttribute, modulePath As String)
            _guid = attribute.Guid
            _name = attribute.Name
            _path = modulePath
        End Sub

        Public Sub New()
        End Sub

        <JsonProperty>
        Public ReadOnly Property Guid As String
            Get
                Return _guid
            End Get
        End Property

        <JsonProperty>
        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        <JsonProperty>
        Public ReadOnly Property Path As String
            Get
                Return _path
            End Get
        End Property

        Public ReadOnly Property SettingsFilename As String
            Get
                Return _settingsFilename
            End Get
        End Property

        Public ReadOnly Property IPlugin As IPlugin
            Get
                Return _iplugin
            End Get
        End Property

        <JsonProperty>
        Public ReadOnly Property InitializationResult As PluginInitializationResults
            Get
                Return _initializationResult
            End Get
        End Property

    End Class

End Namespace
