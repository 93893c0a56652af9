Imports VellaZa.Suite.Core.AppFramework
Imports VellaZa.Suite.FileSystem
Imports Newtonsoft

Namespace AppFramework.Settings
    ''' <summary>
    ''' Represents a set of statistical data that will be used by the application.
    ''' </summary>
    <ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
    Public Class StatisticalSettings

        <Xml.Serialization.XmlIgnore>
        <Json.JsonIgnore>
        <Runtime.Serialization.IgnoreDataMember>
        Friend _parent As App

        Protected Friend _trackStatistics As Boolean = True
        ''' <summary>
        ''' Set to the construction time, so a deserialized object keeps this value unless the file
        ''' supplies one.
        ''' </summary>
        Protected Friend _lastLaunched As Date? = Date.Now
        Protected Friend _lastExited As Date?
        Protected Friend _lastDuration As TimeSpan = TimeSpan.Zero
        Protected Friend _totalDuration As TimeSpan = TimeSpan.Zero
        Protected Friend _launchCount As Integer
        Private _customItems As Dictionary(Of String, String)

        Public Sub New(ByVal app As App)
            _parent = app
            _customItems = New Dictionary(Of String, String)
        End Sub

        ''' <summary>
        ''' Creates a new instance of the <see cref="StatisticalSettings" /> class.
        ''' </summary>
        Public Sub New()
            _customItems = New Dictionary(Of String, String)
        End Sub

        ''' <summary>
        ''' Gets the parent of this StatisticalSettings object.
        ''' </summary>
        <Xml.Serialization.XmlIgnore>
        <Json.JsonIgnore>
        <Runtime.Serialization.IgnoreDataMember>
        Protected Friend ReadOnly Property Parent As App
            Get
                Return _parent
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets whether to track statistics on the next run.
        ''' </summary>
        <ComponentModel.Category("")>
        <ComponentModel.DefaultValue(True)>
        <ComponentModel.Description("")>
        <ComponentModel.Browsable(True)>
        <Json.JsonIgnore()>
        Public Property TrackStatistics As Boolean
            Get
                Return _trackStatistics
            End Get
            Set(value As Boolean)
                ' Not part of the JSON output, so a JSON-loaded object always starts at True; XML
                ' keeps the saved value.
                _trackStatistics = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets when the application was launched.
        ''' </summary>
        <ComponentModel.Category("")>
        <ComponentModel.DefaultValue(GetType(Date?), Nothing)>
        <ComponentModel.Description("")>
        <ComponentModel.Browsable(True)>
        Public Property LastLaunched As Date?
            Get
                Return _lastLaunched
            End Get
            Set(value As Date?)
                _lastLaunched = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets when the application was closed (most recently).
        ''' </summary>
        <ComponentModel.Category("")>
        <ComponentModel.DefaultValue(GetType(Date?), Nothing)>
        <ComponentModel.Description("")>
        <ComponentModel.Browsable(True)>
        Public Property LastExited As Date?
            Get
                Return _lastExited
            End Get
            Set(value As Date?)
                _lastExited = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets how much time the application was open, when using the most recent run.
        ''' </summary>
        <ComponentModel.Category("")>
        <ComponentModel.Description("")>
        <ComponentModel.Browsable(True)>
        Public Property LastDuration As TimeSpan
            Get
                Return _lastDuration
            End Get
            Set(value As TimeSpan)
                _lastDuration = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the total time for which the application was openned over any runs so far.
        ''' </summary>
        <ComponentModel.Category("")>
        <ComponentModel.Description("")>
        <ComponentModel.Browsable(True)>
        Public Property TotalDuration As TimeSpan
            Get
                Return _totalDuration
            End Get
            Set(value As TimeSpan)
                _totalDuration = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets how many times the application has been started.
        ''' </summary>
        <Json.JsonProperty>
        Public Property LaunchCount As Integer
            Get
                Return _launchCount
            End Get
            Set(value As Integer)
                _launchCount = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets any other custom items.
        ''' </summary>
        <ComponentModel.Category("")>
        <ComponentModel.Description("")>
        <ComponentModel.Browsable(True)>
        Public Property CustomItems As Dictionary(Of String, String)
            Get
                Return _customItems
            End Get
            Set(value As Dictionary(Of String, String))
                _customItems = value
            End Set
        End Property

        ''' <summary>
        ''' Chooses the reader by serializer and throws ArgumentException for any other value.
        ''' Nothing from the reader is returned as is.
        ''' </summary>
        Friend Shared Function Load(ByVal fileName As String, serializer As App.Serializers) As StatisticalSettings
            Dim settings As StatisticalSettings
            If serializer = App.Serializers.MicrosoftXml Then
                settings = IO.File.Xml.Load(Of StatisticalSettings)(fileName)
            ElseIf serializer = App.Serializers.Json Then
                settings = IO.File.Serializer.LoadJson(Of StatisticalSettings)(fileName)
            Else
                Throw New ArgumentException("The serializer parameter is not of a supported type.", "serializer")
            End If
            If settings Is Nothing Then Return Nothing
            ' A file saved with no custom items has no dictionary in it, so an empty one is
            ' recreated here and callers never see Nothing.
            If settings._customItems Is Nothing Then settings._customItems = New Dictionary(Of String, String)
            Return settings
        End Function

        ''' <summary>
        ''' Checks TrackStatistics on the App's Statistics object, not on this instance. When it is
        ''' off, the file is deleted instead of written.
        ''' </summary>
        Friend Sub Save(Of T)(ByVal fileName As String)
            If Not _parent.Statistics.TrackStatistics Then
                IO.File.Delete(fileName)
            Else
                Dim resetCustomItems As Boolean
                ' An empty dictionary is swapped for Nothing so the file leaves it out, and it is
                ' put back after writing. For example, 0 items are omitted and 2 items are
                ' written. If the write throws, the field is left as Nothing.
                If _customItems IsNot Nothing AndAlso _customItems.Count = 0 Then
                    _customItems = Nothing
                    resetCustomItems = True
                End If
                If _parent.Serializer = App.Serializers.MicrosoftXml Then
                    IO.File.Xml.Save(Me, fileName)
                ElseIf _parent.Serializer = App.Serializers.Json Then
                    IO.File.Serializer.SaveJson(Me, fileName)
                Else
                    Throw New ArgumentException("The App.Serializer parameter is not of a supported type.", "serializer")
                End If
                If resetCustomItems Then _customItems = New Dictionary(Of String, String)
            End If
        End Sub

    End Class
End Namespace
