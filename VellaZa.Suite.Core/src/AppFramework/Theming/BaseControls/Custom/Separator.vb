' Theme entry for the Separator control. It targets Controls.Separator with its toolbox icon,
' marks itself Custom, and adds a custom color and a style to the base settings. Apply copies the
' base values first, then these two.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace AppFramework.Theming.BaseControls.Custom

    <Serializable>
    <XmlType("AppFramework.Theming.BaseControls.Custom.Separator")>
    Public Class Separator
        Inherits BaseControl

#Region " private variables "

        Private _customColor As Color = SystemColors.ActiveCaption
        Private _style As Controls.Separator.Styles

#End Region

#Region " constructors "

        Public Sub New()
            MyBase.New(GetType(Controls.Separator), My.Resources._16_VSToolBox_Separator)
            _origin = Origins.Custom
            ' Sets the same colors that the base field initializers already hold.
            BackColor = SystemColors.Control
            ForeColor = SystemColors.ControlText
        End Sub

#End Region

#Region " properties "

        <Category("Appearance (Separator)")>
        <DefaultValue(GetType(Color), "ActiveCaption")>
        <Description("")>
        <Browsable(True)>
        <XmlIgnore>
        Public Property CustomColor() As Color
            Get
                Return _customColor
            End Get
            Set(value As Color)
                _customColor = value
            End Set
        End Property

        <Category("Appearance (Separator)")>
        <DefaultValue(GetType(Controls.Separator.Styles), "System")>
        <Description("")>
        <Browsable(True)>
        <XmlAttribute>
        Public Property Style() As Controls.Separator.Styles
            Get
                Return _style
            End Get
            Set(value As Controls.Separator.Styles)
                _style = value
            End Set
        End Property

#End Region

#Region " methods "

        ''' <summary>
        ''' The argument must be a Controls.Separator: any other type throws InvalidCastException.
        ''' Nothing, which the base call skips, throws on the first member access below.
        ''' </summary>
        Public Overrides Sub Apply(control As Object)
            MyBase.Apply(control)
            Dim separatorControl As Controls.Separator = DirectCast(control, Controls.Separator)

            ' As in the base, each value is compared before assigning, so unchanged values are
            ' left alone.
            If _customColor <> separatorControl.SeparatorCustomColor Then
                separatorControl.SeparatorCustomColor = _customColor
            End If

            If _style <> separatorControl.SeparatorStyle Then
                separatorControl.SeparatorStyle = _style
            End If

        End Sub

#End Region

    End Class

End Namespace
