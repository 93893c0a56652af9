' Image viewer settings: whether animation controls are shown, whether the viewer appears without
' taking focus, and how images are positioned, fitting the view ratio by default.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports VellaZa.Suite.Controls

Namespace Types.SettingsClasses

''' <summary>
''' XmlInclude registers the enum type from the control library so the serializer can write and read
''' Mode.
''' </summary>
<Serializable()> <XmlInclude(GetType(VellaZa.Suite.Controls.PictureBoxEx.ImagePositionFlags))> Public Class Viewer

#Region "Properties"

	Private _showAnimationControls As Boolean = True
	Private _showWithoutActivation As Boolean = True
	Private _mode As PictureBoxEx.ImagePositionFlags = PictureBoxEx.ImagePositionFlags.FitToViewRatio

#End Region


#Region "Public Properties"

	<ComponentModel.Category("")>
	<DefaultValue(True)>
	<Description("")>
	<ComponentModel.Browsable(True)>
	Public Property ShowAnimationControls As Boolean
		Get
			Return _showAnimationControls
		End Get
		Set(ByVal value As Boolean)
			_showAnimationControls = value
		End Set
	End Property

	<ComponentModel.Category("")>
	<DefaultValue(True)>
	<Description("")>
	<ComponentModel.Browsable(True)>
	Public Property ShowWithoutActivation As Boolean
		Get
			Return _showWithoutActivation
		End Get
		Set(ByVal value As Boolean)
			_showWithoutActivation = value
		End Set
	End Property

	<ComponentModel.Category("")>
	<DefaultValue(GetType(PictureBoxEx.ImagePositionFlags), "FitToViewRatio")>
	<Description("")>
	<ComponentModel.Browsable(True)>
	Public Property Mode As PictureBoxEx.ImagePositionFlags
		Get
			Return _mode
		End Get
		Set(ByVal value As PictureBoxEx.ImagePositionFlags)
			_mode = value
		End Set
	End Property

#End Region

End Class


End Namespace
