Imports System.Xml.Serialization

Namespace AppFramework.Theming.BaseControls.Custom

    ''' <summary>
    ''' Theme entries for the VellaZa.Suite.Controls controls, as listed in ControlPool.
    ''' </summary>
    <Serializable, XmlType("AppFramework.Theming.BaseControls.Custom.GradientPanel")>
    Public Class GradientPanel
        Inherits BaseControl
        ''' <summary>
        ''' Each class gives BaseControl the Controls type it themes and marks itself Custom. Unlike
        ''' Separator, none of them passes an entry image.
        ''' </summary>
        Public Sub New()
            MyBase.New(GetType(Controls.GradientPanel))
            _origin = Origins.Custom
        End Sub
    End Class

    ''' <summary>
    ''' The full dotted XmlType name keeps this entry separate in XML from other types named
    ''' ListView, such as Controls.ListView.
    ''' </summary>
    <Serializable, XmlType("AppFramework.Theming.BaseControls.Custom.ListView")>
    Public Class ListView
        Inherits BaseControl
        Public Sub New()
            MyBase.New(GetType(Controls.ListView))
            _origin = Origins.Custom
        End Sub
    End Class

    <Serializable, XmlType("AppFramework.Theming.BaseControls.Custom.PictureBoxEx")>
    Public Class PictureBoxEx
        Inherits BaseControl
        Public Sub New()
            MyBase.New(GetType(Controls.PictureBoxEx))
            _origin = Origins.Custom
        End Sub
    End Class

    ''' <summary>
    ''' This follows the same pattern for the simpler gradient panel control.
    ''' </summary>
    <Serializable, XmlType("AppFramework.Theming.BaseControls.Custom.SimpleGradientPanel")>
    Public Class SimpleGradientPanel
        Inherits BaseControl
        Public Sub New()
            MyBase.New(GetType(Controls.SimpleGradientPanel))
            _origin = Origins.Custom
        End Sub
    End Class

End Namespace
