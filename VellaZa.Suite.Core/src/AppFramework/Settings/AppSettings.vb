Imports VellaZa.Suite.FileSystem

Namespace AppFramework.Settings

    ''' <summary>
    ''' The App's settings: application options, about texts, logging, startup, the system
    ''' settings and the caller's own (custom) settings, which are saved to Locations.File.Settings.
    ''' </summary>
    Public Class AppSettings

        Friend _parent As App
        Friend _isCustomFromDisk As Boolean

        Public Sub New(app As App)
            _parent = app
            Startup = New StartupSettings(app)
            System = New SystemSettings(app)
        End Sub

        Public ReadOnly Property Application As New ApplicationSettings
        Public ReadOnly Property About As New AboutSettings
        Public ReadOnly Property Logging As New LoggingSettings
        Public ReadOnly Property Startup As StartupSettings
        Public Property System As SystemSettings

        ''' <summary>
        ''' The custom settings object given to Initialize(Of T).
        ''' </summary>
        Public Property Custom As Object

        ''' <summary>
        ''' Whether Exit saves the custom settings.
        ''' </summary>
        Public Property SaveSettings As Boolean = True

        ''' <summary>
        ''' Writes the custom settings with the App's serializer.
        ''' </summary>
        Public Sub Save()
            If _parent.Serializer = App.Serializers.MicrosoftXml Then
                IO.File.Xml.Save(Custom, _parent.Locations.File.Settings)
            Else
                IO.File.Serializer.SaveJson(Custom, _parent.Locations.File.Settings, IO.File.Serializer.SerializerOptions.JsonFormatEnabled)
            End If
        End Sub

        ''' <summary>
        ''' The custom settings read from Locations.File.Settings; Nothing when there is no file.
        ''' </summary>
        Public Shared Function Load(Of T)(app As App) As T
            If app.Serializer = App.Serializers.MicrosoftXml Then
                Return IO.File.Xml.Load(Of T)(app.Locations.File.Settings)
            Else
                Return IO.File.Serializer.LoadJson(Of T)(app.Locations.File.Settings)
            End If
        End Function

    End Class

    ''' <summary>
    ''' Application options. Name, visual styles, font rendering and single instance are read by
    ''' App's constructor; the rest are read by Initialize, so set them before it.
    ''' </summary>
    Public Class ApplicationSettings

        Friend _name As String = ""
        Friend _nameAppPath As String = ""

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        ''' <summary>
        ''' The folder name of the application data.
        ''' </summary>
        Public ReadOnly Property NameAppPath As String
            Get
                Return _nameAppPath
            End Get
        End Property

        Public Property EnableVisualStyles As Boolean = True
        Public Property SetCompatibleFontRendering As Boolean = False
        Public Property SingleInstance As Boolean = True
        Public Property EnableLanguages As Boolean
        Public Property EnableTheming As Boolean
        Public Property EnableEvents As Boolean = True
        ''' <summary>
        ''' Milliseconds without input before UserIdle is raised; 0 raises no idle events.
        ''' </summary>
        Public Property UserIdleEventInterval As Integer
        Public Property EnablePlugins As PluginModes = PluginModes.None

        Public Enum PluginModes
            ''' <summary>Plugins are off.</summary>
            None = 0
            ScanInstantiate
            ScanInstantiateInitialize
            ''' <summary>As ScanInstantiate, but plugin settings are neither read nor written.</summary>
            ScanInstantiateInitializeNoSettings
        End Enum

    End Class

    Public Class AboutSettings
        Public Property Title As String = ""
    End Class

    Public Class LoggingSettings
        Public Property EnableLogging As Boolean = True
    End Class

End Namespace
