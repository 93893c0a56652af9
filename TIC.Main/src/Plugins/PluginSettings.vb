' Base settings object for a plugin that saves itself as JSON. Built from an IService, it derives
' its file path from the service's Guid inside the plugin application-data folder; built from a
' path, it uses that path as given. Save writes the current object to that file, and the shared
' Load reads a file back into a caller-chosen type.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports VellaZa.Suite.Core.ExtensionMethods
Imports VellaZa.Suite.FileSystem
Imports VellaZa.Suite.FileSystem.IO
Imports Newtonsoft.Json
Imports TIC.Main.Common

Namespace Plugins

    <Serializable()>
    Public Class PluginSettings

        Private _service As IService
        Friend _settingsFile As String

        Sub New(ByVal owner As IService)
            _service = owner
            If owner IsNot Nothing Then
                ' The Guid is made filesystem-legal and given a .jso extension, so each service
                ' maps to its own file; a null owner leaves the path Nothing.
                _settingsFile = System.IO.Path.Combine(Locations.Path.ApplicationDataPlugins, File.MakeFilesystemLegal(_service.Information.Guid, False) & ".jso")
            End If
        End Sub

        Sub New(ByVal settingsFile As String)
            _settingsFile = settingsFile
        End Sub

        Sub New()
        End Sub

        ''' <summary>
        ''' Hidden from property grids and excluded from XML and JSON so the owner and path are not
        ''' written into the settings file itself.
        ''' </summary>
        <Browsable(False), XmlIgnore(), JsonIgnore()>
        Public ReadOnly Property Service As IService
            Get
                Return _service
            End Get
        End Property

        <Browsable(False), XmlIgnore(), JsonIgnore()>
        Public ReadOnly Property SettingsFile As String
            Get
                Return _settingsFile
            End Get
        End Property

        Public Shared Function Load(Of T)(settingsFilename As String) As T
            Return File.Serializer.LoadJson(Of T)(settingsFilename, Nothing)
        End Function

        Public Sub Save()
            ' With no path, as after the parameterless constructor or a null owner, Save writes
            ' nothing.
            If SettingsFile IsNot Nothing Then
                Me.SaveAsJson(SettingsFile, Nothing)
            End If
        End Sub


    End Class


End Namespace
