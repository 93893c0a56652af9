' Startup settings: a first-run flag that starts True, and the number of days between automatic
' update checks, seven by default.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Types.SettingsClasses

''' <summary>
''' XmlType fixes the element type name in the XML, whatever the class is named.
''' </summary>
<Serializable()> <XmlType("Types.SettingsClasses.Startup")>
Public Class Startup

#Region "Properties"

	Private _firstTimeRun As Boolean = True
	Private _checkForUpdatesDayFrequency As Integer = 7

#End Region


#Region "Public Properties"

	<ComponentModel.Category("")>
	<DefaultValue(True)>
	<Description("")>
	<ComponentModel.Browsable(True)>
	Public Property FirstTimeRun As Boolean
		Get
			Return _firstTimeRun
		End Get
		Set(ByVal value As Boolean)
			_firstTimeRun = value
		End Set
	End Property

	''' <summary>
	''' StartupUpdateCheck compares the whole days since the last check against this value.
	''' </summary>
	<ComponentModel.Category("")>
	<DefaultValue(7)>
	<Description("")>
	<ComponentModel.Browsable(True)>
	Public Property CheckForUpdatesDayFrequency As Integer
		Get
			Return _checkForUpdatesDayFrequency
		End Get
		Set(ByVal value As Integer)
			_checkForUpdatesDayFrequency = value
		End Set
	End Property

#End Region

End Class

End Namespace
