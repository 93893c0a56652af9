' Describes one downloadable update, flagged as an application or plugin update, as a serializable
' record. The stored values are public properties that XmlSerializer writes as attributes, and the
' component-model attributes let a property grid show and edit them. Three Friend properties hold
' in-memory download state and are kept out of XML and JSON output.
Imports VellaZa.Suite.Core.ExtensionMethodsStringEmpty
Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization
Imports Newtonsoft.Json

Namespace Updates
''' <summary>
''' Serializable covers runtime serialization of the fields, whereas XmlSerializer and Json.NET work
''' through the public properties.
''' </summary>
<Serializable>
Public Class UpdateItem

    Private _name As String
    ''' <summary>
    ''' DefaultValue("") makes XmlSerializer leave the attribute out when Name is empty, and a
    ''' Nothing value is also not written.
    ''' </summary>
    <Category("")>
    <DefaultValue("")>
    <Description("")>
    <Browsable(True)>
    <XmlAttribute>
    Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Private _pluginGuid As String
    <Category("")>
    <DefaultValue("")>
    <Description("")>
    <Browsable(True)>
    <XmlAttribute>
    Property PluginGuid() As String
        Get
            Return _pluginGuid
        End Get
        Set(ByVal value As String)
            _pluginGuid = value
        End Set
    End Property

    Private _oldVersion As Version
    <Category("")>
    <Browsable(True)>
    <Description("")>
    <XmlAttribute>
    Property OldVersion() As Version
        Get
            Return _oldVersion
        End Get
        Set(ByVal value As Version)
            _oldVersion = value
        End Set
    End Property

    Private _newVersion As Version
    <Category("")>
    <Browsable(True)>
    <Description("")>
    <XmlAttribute>
    Property NewVersion() As Version
        Get
            Return _newVersion
        End Get
        Set(ByVal value As Version)
            _newVersion = value
        End Set
    End Property

    Private _group As String
    <Category("")>
    <DefaultValue("")>
    <Description("")>
    <Browsable(True)>
    <XmlAttribute>
    Property Group() As String
        Get
            Return _group
        End Get
        Set(ByVal value As String)
            _group = value
        End Set
    End Property

    Private _isApplicationUpdate As Boolean
    <Category("")>
    <DefaultValue(False)>
    <Description("")>
    <Browsable(True)>
    <XmlAttribute>
    Property IsApplicationUpdate() As Boolean
        Get
            Return _isApplicationUpdate
        End Get
        Set(ByVal value As Boolean)
            _isApplicationUpdate = value
        End Set
    End Property

    Private _isPlugin As Boolean
    <Category("")>
    <DefaultValue(False)>
    <Description("")>
    <Browsable(True)>
    <XmlAttribute>
    Property IsPlugin() As Boolean
        Get
            Return _isPlugin
        End Get
        Set(ByVal value As Boolean)
            _isPlugin = value
        End Set
    End Property

    Private _requiresPrevious As Boolean
    <Category("")>
    <DefaultValue(False)>
    <Description("")>
    <Browsable(True)>
    <XmlAttribute>
    Property RequiresPrevious() As Boolean
        Get
            Return _requiresPrevious
        End Get
        Set(ByVal value As Boolean)
            _requiresPrevious = value
        End Set
    End Property

    Private _requiresMinAppVersion As Version
    <Category("")>
    <Browsable(True)>
    <Description("")>
    <XmlAttribute>
    Property RequiresMinAppVersion() As Version
        Get
            Return _requiresMinAppVersion
        End Get
        Set(ByVal value As Version)
            _requiresMinAppVersion = value
        End Set
    End Property

    ''' <summary>
    ''' Starts True to match DefaultValue(True), so a new item asks for a restart and XmlSerializer
    ''' writes the attribute only when the value is False.
    ''' </summary>
    Private _requiresRestart As Boolean = True
    <Category("")>
    <DefaultValue(True)>
    <Description("")>
    <Browsable(True)>
    <XmlAttribute>
    Property RequiresRestart() As Boolean
        Get
            Return _requiresRestart
        End Get
        Set(ByVal value As Boolean)
            _requiresRestart = value
        End Set
    End Property

    Private _file As String
    <Category("")>
    <DefaultValue("")>
    <Description("")>
    <Browsable(True)>
    <XmlAttribute>
    Property File() As String
        Get
            Return _file
        End Get
        Set(ByVal value As String)
            _file = value
        End Set
    End Property

    ''' <summary>
    ''' It is the only public property without XmlAttribute, so XmlSerializer writes it as a child
    ''' element rather than as an attribute.
    ''' </summary>
    Private _realFilename As String
    <Category("")>
    <DefaultValue("")>
    <Description("")>
    <Browsable(True)>
    Property RealFilename() As String
        Get
            Return _realFilename
        End Get
        Set(ByVal value As String)
            _realFilename = value
        End Set
    End Property

    Private _filesize As Long
    <Category("")>
    <DefaultValue(0)>
    <Description("")>
    <Browsable(True)>
    <XmlAttribute>
    Property Filesize() As Long
        Get
            Return _filesize
        End Get
        Set(ByVal value As Long)
            _filesize = value
        End Set
    End Property

    ''' <summary>
    ''' Starts empty to match DefaultValue(""), so a new item holds no hash instead of Nothing, and
    ''' the attribute is not written until a hash is set.
    ''' </summary>
    Private _md5 As String = ""
    <Category("")>
    <DefaultValue("")>
    <Description("")>
    <Browsable(True)>
    <XmlAttribute>
    Property Md5() As String
        Get
            Return _md5
        End Get
        Set(ByVal value As String)
            _md5 = value
        End Set
    End Property

    ''' <summary>
    ''' Friend hides these three properties from XmlSerializer, and XmlIgnore and JsonIgnore also
    ''' keep them out of both formats.
    ''' </summary>
    <XmlIgnore>
    <JsonIgnore>
    Friend Property Logo16() As Image

    <XmlIgnore>
    <JsonIgnore>
    Friend Property DownloadComplete() As Boolean

    <XmlIgnore>
    <JsonIgnore>
    Friend Property Status() As String = "Ready."

    ''' <summary>
    ''' Falls back to Object.ToString, which returns the type's full name, when IsNotEmpty rejects
    ''' the name.
    ''' </summary>
    Public Overrides Function ToString() As String
        If _name.IsNotEmpty Then
            Return _name
        Else
            Return MyBase.ToString()
        End If
    End Function

    ''' <summary>
    ''' Only Name and Logo16 are set here, and the other members keep their initial values, such as
    ''' RequiresRestart True and Status "Ready.".
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal logo16 As Image)
        Me.Name = name
        Me.Logo16 = logo16
    End Sub
    ''' <summary>
    ''' XmlSerializer needs this public parameterless constructor to create instances while reading.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
End Namespace
