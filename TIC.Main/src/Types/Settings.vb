' Gathers every settings section of the application into one root object for XML serialization,
' and the XmlInclude attributes name the section types for the serializer. The constructor gives
' each section a fresh instance carrying that section's own defaults, so a new Settings holds the
' defaults for everything. Dispose drops the section references and disposes the window metrics.
Imports System.Xml.Serialization
Imports TIC.Main.Plugins


Namespace Types

<Serializable()>
<Xml.Serialization.XmlInclude(GetType(SettingsClasses.Startup))>
<Xml.Serialization.XmlInclude(GetType(SettingsClasses.Gui))>
<Xml.Serialization.XmlInclude(GetType(SettingsClasses.Categories))>
<Xml.Serialization.XmlInclude(GetType(SettingsClasses.Items))>
<Xml.Serialization.XmlInclude(GetType(SettingsClasses.Network))>
<Xml.Serialization.XmlInclude(GetType(SettingsClasses.Viewer))>
<Xml.Serialization.XmlInclude(GetType(SettingsClasses.Notifications))>
<Xml.Serialization.XmlInclude(GetType(SettingsClasses.Metrics))>
<Xml.Serialization.XmlInclude(GetType(List(Of TIC.Main.Plugins.Category)))>
Public Class Settings
	Implements IDisposable

#Region "Properties"

	Private _Startup As SettingsClasses.Startup
	Private _Gui As SettingsClasses.Gui
	Private _Categories As SettingsClasses.Categories
	Private _Items As SettingsClasses.Items
	Private _Network As SettingsClasses.Network
	Private _Viewer As SettingsClasses.Viewer
	Private _ReverseImageSearch As SettingsClasses.ReverseImageSearch
	Private _Notifications As SettingsClasses.Notifications
	Private _Metrics As SettingsClasses.Metrics

#End Region

#Region "Public Properties"

	''' <summary>
	''' Every section is created here so callers can reach any section without a Nothing check.
	''' XmlSerializer runs this constructor before it reads the file, so a section missing from the
	''' XML keeps its default instance.
	''' </summary>
	Public Sub New()
		Me.Metrics = New SettingsClasses.Metrics
		Me.Categories = New SettingsClasses.Categories
		Me.Startup = New SettingsClasses.Startup
		Me.Gui = New SettingsClasses.Gui
		Me.Items = New SettingsClasses.Items
		Me.Network = New SettingsClasses.Network
		Me.Viewer = New SettingsClasses.Viewer
		Me.ReverseImageSearch = New SettingsClasses.ReverseImageSearch
		Me.Notifications = New SettingsClasses.Notifications
	End Sub

	Public Property Startup() As SettingsClasses.Startup
		Get
			Return Me._Startup
		End Get
		Set(ByVal value As SettingsClasses.Startup)
			Me._Startup = value
		End Set
	End Property

	Public Property Gui() As SettingsClasses.Gui
		Get
			Return Me._Gui
		End Get
		Set(ByVal value As SettingsClasses.Gui)
			Me._Gui = value
		End Set
	End Property

	Public Property Categories() As SettingsClasses.Categories
		Get
			Return Me._Categories
		End Get
		Set(ByVal value As SettingsClasses.Categories)
			Me._Categories = value
		End Set
	End Property

	Public Property Items() As SettingsClasses.Items
		Get
			Return Me._Items
		End Get
		Set(ByVal value As SettingsClasses.Items)
			Me._Items = value
		End Set
	End Property

	Public Property Network() As SettingsClasses.Network
		Get
			Return Me._Network
		End Get
		Set(ByVal value As SettingsClasses.Network)
			Me._Network = value
		End Set
	End Property

	Public Property Viewer() As SettingsClasses.Viewer
		Get
			Return Me._Viewer
		End Get
		Set(ByVal value As SettingsClasses.Viewer)
			Me._Viewer = value
		End Set
	End Property

	Public Property ReverseImageSearch() As SettingsClasses.ReverseImageSearch
		Get
			Return Me._ReverseImageSearch
		End Get
		Set(value As SettingsClasses.ReverseImageSearch)
			Me._ReverseImageSearch = value
		End Set
	End Property

	Public Property Notifications() As SettingsClasses.Notifications
		Get
			Return Me._Notifications
		End Get
		Set(value As SettingsClasses.Notifications)
			Me._Notifications = value
		End Set
	End Property

	Public Property Metrics() As SettingsClasses.Metrics
		Get
			Return Me._Metrics
		End Get
		Set(ByVal value As SettingsClasses.Metrics)
			Me._Metrics = value
		End Set
	End Property

#End Region

#Region "IDisposable Support"

	''' <summary>
	''' Once True, later Dispose calls skip the cleanup block; it is set even when disposing is
	''' False.
	''' </summary>
	Private disposedValue As Boolean ' To detect redundant calls

	' IDisposable
	Protected Overridable Sub Dispose(disposing As Boolean)
		If Not Me.disposedValue Then
			' Cleanup runs only through the public Dispose, which passes True. Metrics is disposed
			' rather than cleared, so it must still be set at this point.
			If disposing Then
				Me.Startup = Nothing
				Me.Gui = Nothing
				Me.Categories = Nothing
				Me.Items = Nothing
				Me.Network = Nothing
				Me.Viewer = Nothing
				Me.Notifications = Nothing
				' Metrics is IDisposable and drops its own window Metric references when disposed.
				Me.Metrics.Dispose()
			End If
		End If
		Me.disposedValue = True
	End Sub

	Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

#End Region

End Class


End Namespace
