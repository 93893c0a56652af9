' Holds the saved window metrics: one Metric each for the main, viewer, categories, browser, bots
' and log windows, plus whether the bots and log panes are open and two splitter distances. The
' constructor fills all six Metric slots so callers can apply or update them directly, and Dispose
' sets them to Nothing.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Types.SettingsClasses

<Serializable()> <Xml.Serialization.XmlInclude(GetType(Types.Metric))>
Public Class Metrics
	Implements IDisposable

#Region "Properties"

	Private _Main As Metric
	Public Property Main() As Metric
		Get
			Return Me._Main
		End Get
		Set(ByVal value As Metric)
			Me._Main = value
		End Set
	End Property

	Private _Viewer As Metric
	Public Property Viewer() As Metric
		Get
			Return Me._Viewer
		End Get
		Set(ByVal value As Metric)
			Me._Viewer = value
		End Set
	End Property

	Private _Categories As Metric
	Public Property Categories() As Metric
		Get
			Return Me._Categories
		End Get
		Set(ByVal value As Metric)
			Me._Categories = value
		End Set
	End Property

	Public Property Browser As Metric
	Public Property Bots As Metric
	Public Property Log As Metric

	Private _botsOpen As Boolean
	''' <summary>
	''' XmlSerializer leaves out a value that equals its DefaultValue, and on reload the field keeps
	''' its initial value. The attribute must therefore match the field's initial value, False here.
	''' </summary>
	<ComponentModel.Category("")>
	<DefaultValue(False)>
	<Description("")>
	<ComponentModel.Browsable(True)>
	Public Property BotsOpen As Boolean
		Get
			Return _botsOpen
		End Get
		Set(ByVal value As Boolean)
			_botsOpen = value
		End Set
	End Property

	Private _logOpen As Boolean
	<ComponentModel.Category("")>
	<DefaultValue(False)>
	<Description("")>
	<ComponentModel.Browsable(True)>
	Public Property LogOpen As Boolean
		Get
			Return _logOpen
		End Get
		Set(ByVal value As Boolean)
			_logOpen = value
		End Set
	End Property

	Private _splitter1Distance As Integer
	''' <summary>
	''' Zero is both the field's initial value and the declared default, so a zero distance is not
	''' written and reloads as zero.
	''' </summary>
	<ComponentModel.Category("")>
	<DefaultValue(0)>
	<Description("")>
	<ComponentModel.Browsable(True)>
	Public Property Splitter1Distance As Integer
		Get
			Return _splitter1Distance
		End Get
		Set(ByVal value As Integer)
			_splitter1Distance = value
		End Set
	End Property

	Private _splitter2Distance As Integer
	<ComponentModel.Category("")>
	<DefaultValue(0)>
	<Description("")>
	<ComponentModel.Browsable(True)>
	Public Property Splitter2Distance As Integer
		Get
			Return _splitter2Distance
		End Get
		Set(ByVal value As Integer)
			_splitter2Distance = value
		End Set
	End Property

	''' <summary>
	''' A new Metric has an empty Size, so the first Apply records the form's starting bounds
	''' instead of moving it.
	''' </summary>
	Public Sub New()
		Me.Main = New Metric
		Me.Viewer = New Metric
		Me.Categories = New Metric
		Me.Browser = New Metric
		Me.Bots = New Metric
		Me.Log = New Metric
	End Sub

#End Region

#Region "IDisposable Support"

	Private disposedValue As Boolean ' To detect redundant calls

	' IDisposable
	Protected Overridable Sub Dispose(disposing As Boolean)
		If Not Me.disposedValue Then
			If disposing Then
				Me.Main = Nothing
				Me.Viewer = Nothing
				Me.Categories = Nothing
				Me.Browser = Nothing
				Me.Bots = Nothing
				Me.Log = Nothing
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
