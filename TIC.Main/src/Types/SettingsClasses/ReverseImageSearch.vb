' Records whether the user agreed to uploads for reverse image search. It starts False and,
' matching its DefaultValue, is written to the file only once it is True.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Types.SettingsClasses

<Serializable()> <Xml.Serialization.XmlInclude(GetType(DateTime?))> Public Class ReverseImageSearch

#Region "Properties"

	Private _agreedToUpload As Boolean

#End Region

#Region "Public Properties"

	<ComponentModel.Category("")>
	<DefaultValue(False)>
	<Description("")>
	<ComponentModel.Browsable(True)>
	Public Property AgreedToUpload As Boolean
		Get
			Return _agreedToUpload
		End Get
		Set(ByVal value As Boolean)
			_agreedToUpload = value
		End Set
	End Property

#End Region

End Class

End Namespace
