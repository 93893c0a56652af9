' Network settings: the number of download threads, five by default, and the time of the last
' automatic update check, which stays Nothing until one is recorded.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Types.SettingsClasses

<Serializable()> <Xml.Serialization.XmlInclude(GetType(DateTime?))> Public Class Network

#Region "Properties"

	Private _downloadThreads As Integer = 5
	Private _lastAutoUpdateCheck As DateTime?

#End Region

#Region "Public Properties"

	''' <summary>
	''' DefaultValue(5) matches the field's initial value of 5, so an omitted value reloads as five.
	''' </summary>
	<ComponentModel.Category("")>
	<DefaultValue(5)>
	<Description("")>
	<ComponentModel.Browsable(True)>
	Public Property DownloadThreads As Integer
		Get
			Return _downloadThreads
		End Get
		Set(ByVal value As Integer)
			_downloadThreads = value
		End Set
	End Property

	<ComponentModel.Category("")>
	<Description("")>
	<ComponentModel.Browsable(True)>
	Public Property LastAutoUpdateCheck As DateTime?
		Get
			Return _lastAutoUpdateCheck
		End Get
		Set(ByVal value As DateTime?)
			_lastAutoUpdateCheck = value
		End Set
	End Property

#End Region

End Class


End Namespace
