Imports System.Xml.Serialization

Namespace AppFramework.Theming.BaseControls.WinForms

    ''' <summary>
    ''' Theme entries for the standard Windows Forms controls, as listed in ControlPool.
    ''' </summary>
    <Serializable, XmlType("AppFramework.Theming.BaseControls.WinForms.Form")>
    Public Class Form
        Inherits BaseControl
        ''' <summary>
        ''' Public and parameterless, as XmlSerializer needs to create the entry when reading a
        ''' theme back; the control type is fixed here rather than passed in.
        ''' </summary>
        Public Sub New()
            ' Global anchors the lookup at the root namespace, so System here cannot bind to a
            ' namespace of the same name nested in the project.
            MyBase.New(GetType(Global.System.Windows.Forms.Form))
            ' Set after the base constructor has run, so it stands over any origin the base set.
            _origin = Origins.WinForms
        End Sub
    End Class

    ''' <summary>
    ''' Explicit full XML type names keep these entries apart from other classes named Button, Label
    ''' and so on, which XmlSerializer would otherwise name the same.
    ''' </summary>
    <Serializable, XmlType("AppFramework.Theming.BaseControls.WinForms.Button")>
    Public Class Button
        Inherits BaseButtonControl
        Public Sub New()
            MyBase.New(GetType(Global.System.Windows.Forms.Button))
            _origin = Origins.WinForms
        End Sub
    End Class

    <Serializable, XmlType("AppFramework.Theming.BaseControls.WinForms.CheckBox")>
    Public Class CheckBox
        Inherits BaseButtonControl
        Public Sub New()
            MyBase.New(GetType(Global.System.Windows.Forms.CheckBox))
            _origin = Origins.WinForms
        End Sub
    End Class

    ''' <summary>
    ''' Button, CheckBox and RadioButton derive from BaseButtonControl; the other four entries
    ''' derive from BaseControl.
    ''' </summary>
    <Serializable, XmlType("AppFramework.Theming.BaseControls.WinForms.RadioButton")>
    Public Class RadioButton
        Inherits BaseButtonControl
        Public Sub New()
            MyBase.New(GetType(Global.System.Windows.Forms.RadioButton))
            _origin = Origins.WinForms
        End Sub
    End Class

    <Serializable, XmlType("AppFramework.Theming.BaseControls.WinForms.Label")>
    Public Class Label
        Inherits BaseControl
        Public Sub New()
            MyBase.New(GetType(Global.System.Windows.Forms.Label))
            _origin = Origins.WinForms
        End Sub
    End Class

    <Serializable, XmlType("AppFramework.Theming.BaseControls.WinForms.LinkLabel")>
    Public Class LinkLabel
        Inherits BaseControl
        Public Sub New()
            MyBase.New(GetType(Global.System.Windows.Forms.LinkLabel))
            _origin = Origins.WinForms
        End Sub
    End Class

    <Serializable, XmlType("AppFramework.Theming.BaseControls.WinForms.RichTextBox")>
    Public Class RichTextBox
        Inherits BaseControl
        Public Sub New()
            MyBase.New(GetType(Global.System.Windows.Forms.RichTextBox))
            _origin = Origins.WinForms
        End Sub
    End Class

End Namespace
