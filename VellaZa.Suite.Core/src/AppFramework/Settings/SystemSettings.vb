' Holds the app's OS-level settings: metric, column and splitter-container settings and a property
' collection, each starting as a fresh instance, plus a RestartRequired flag that is never
' serialized. Load reads the object from a file with the XML or JSON loader chosen by its
' serializer argument. Save prunes empty metric entries and empty collections, writes with the
' App's serializer and then rebuilds them. The file thus stays small while in-memory callers still
' see non-null collections.
Imports VellaZa.Suite.Core.AppFramework
Imports VellaZa.Suite.FileSystem
Imports Newtonsoft

Namespace AppFramework.Settings
    ''' <summary>
    ''' Represents a set of OS-level settings that will be used by the application.
    ''' </summary>
    <ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
    Public Class SystemSettings

        ''' <summary>
        ''' Excluded from all three serializers, so every loaded instance starts with False.
        ''' </summary>
        <Xml.Serialization.XmlIgnore>
        <Json.JsonIgnore>
        <Runtime.Serialization.IgnoreDataMember>
        Private _restartRequired As Boolean

        ''' <summary>
        ''' Not serialized and not set by Load, so a loaded instance needs its parent assigned
        ''' before Save, which reads the serializer choice from it.
        ''' </summary>
        <Xml.Serialization.XmlIgnore>
        <Json.JsonIgnore>
        <Runtime.Serialization.IgnoreDataMember>
        Friend _parent As App

        ''' <summary>
        ''' These start as new instances so a freshly built object has non-null settings.
        ''' </summary>
        Private _metrics As New MetricsSettings
        Private _columns As New ColumnSettings
        Private _splitterContainers As New SplitterContainerSettings
        Private _properties As New PropertyCollection
        ''' <summary>
        ''' Creates a new instance of the <see cref="SystemSettings" /> class.
        ''' </summary>
        Public Sub New(app As App)
            _parent = app
        End Sub

        ''' <summary>
        ''' Creates a new instance of the <see cref="SystemSettings" /> class.
        ''' </summary>
        Public Sub New()
            'Nothing
        End Sub

        ''' <summary>
        ''' Indicates that the application must be restarted for settings to take effect.
        ''' </summary>
        <ComponentModel.Category("")>
        <ComponentModel.DefaultValue(False)>
        <ComponentModel.Description("")>
        <ComponentModel.Browsable(True)>
        <Runtime.Serialization.IgnoreDataMember()>
        <Json.JsonIgnore()>
        Public Property RestartRequired As Boolean
            Get
                Return _restartRequired
            End Get
            Set(value As Boolean)
                _restartRequired = value
            End Set
        End Property

        ''' <summary>
        ''' Gets the parent of this SystemSettings object.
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
        ''' Gets or sets the application's metric settings.
        ''' </summary>
        <ComponentModel.Category("")>
        <ComponentModel.Description("")>
        <ComponentModel.Browsable(True)>
        Public Property Metrics As MetricsSettings
            Get
                Return _metrics
            End Get
            Set(value As MetricsSettings)
                _metrics = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the App's column settings.
        ''' </summary>
        <ComponentModel.Category("")>
        <ComponentModel.Description("")>
        <ComponentModel.Browsable(True)>
        <Json.JsonProperty>
        Public Property Columns As ColumnSettings
            Get
                Return _columns
            End Get
            Set(value As ColumnSettings)
                _columns = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the App's splitter container settings.
        ''' </summary>
        <ComponentModel.Category("")>
        <ComponentModel.Description("")>
        <ComponentModel.Browsable(True)>
        <ComponentModel.DefaultValue(GetType(SplitterContainerSettings), Nothing)>
        <Json.JsonProperty>
        Public Property SplitterContainers As SplitterContainerSettings
            Get
                Return _splitterContainers
            End Get
            Set(value As SplitterContainerSettings)
                _splitterContainers = value
            End Set
        End Property

        <ComponentModel.Category("")>
        <ComponentModel.Description("")>
        <ComponentModel.Browsable(True)>
        Public ReadOnly Property Properties As PropertyCollection
            Get
                Return _properties
            End Get
        End Property

        ''' <summary>
        ''' Throws ArgumentException for any serializer other than MicrosoftXml or Json; otherwise
        ''' it returns what the chosen loader produced, without setting _parent.
        ''' </summary>
        Friend Shared Function Load(app As App, ByVal fileName As String, serializer As App.Serializers) As SystemSettings
            Dim settings As SystemSettings
            If serializer = App.Serializers.MicrosoftXml Then
                settings = IO.File.Xml.Load(Of SystemSettings)(fileName)
            ElseIf serializer = App.Serializers.Json Then
                settings = IO.File.Serializer.LoadJson(Of SystemSettings)(fileName)
            Else
                Throw New ArgumentException("The serializer parameter is not of a supported type.", "serializer")
            End If
            Return settings
        End Function

        Friend Sub Save(Of T)(ByVal fileName As String)
            If Metrics IsNot Nothing Then
                ' Walks backwards so RemoveAt does not shift entries still to be checked; with
                ' entries 0 and 1 both empty, removing 1 and then 0 skips neither.
                For i = _metrics.List.Count - 1 To 0 Step -1
                    If _metrics.List(i).IsEmpty Then _metrics.List.RemoveAt(i)
                Next
                ' An emptied metric list is written as Nothing and rebuilt after saving.
                If _metrics.List.Count = 0 Then _metrics.List = Nothing
            End If
            ' Unlike metrics and properties, an empty column list is swapped for a new empty list
            ' rather than Nothing.
            If _columns IsNot Nothing AndAlso _columns.List.Count = 0 Then _columns.List = New List(Of Column)
            ' Cleared to Nothing only for the write; the read-only Properties getter returns
            ' Nothing until the restore below.
            If _properties.Count = 0 Then _properties = Nothing
            ' The serializer comes from the parent App, not from an argument.
            If _parent.Serializer = App.Serializers.MicrosoftXml Then
                IO.File.Xml.Save(Me, fileName)
            ElseIf _parent.Serializer = App.Serializers.Json Then
                IO.File.Serializer.SaveJson(Me, fileName)
            Else
                Throw New ArgumentException("The App.Serializer parameter is not of a supported type.", "serializer")
            End If
            ' Restores the collections cleared above; if the write threw, these lines are not
            ' reached and the cleared fields stay Nothing. A restored metric list is a new
            ' collection, not the one held before Save.
            If _metrics IsNot Nothing AndAlso _metrics.List Is Nothing Then _metrics.List = New ObjectModel.Collection(Of Metric)
            If _columns IsNot Nothing AndAlso _columns.List Is Nothing Then _columns.List = New List(Of Column)
            If _properties Is Nothing Then _properties = New PropertyCollection
        End Sub
    End Class
End Namespace
