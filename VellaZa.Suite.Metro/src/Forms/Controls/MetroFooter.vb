' Implements a footer strip that hosts up to three right-aligned buttons (Okay, Cancel, Auxillary)
' and relays their clicks as its own events. Each button stays hidden until its text property is
' set to a non-empty value, and only a change in that visibility triggers a layout pass.
' ThemeColor resolves a colour from the active theme and uses it as the footer's fill. When the
' handle is created, the footer looks up its hosting MetroForm. SetupDefaultButtons then uses that
' form to wire the Enter and Escape keys, so call it after the button texts are set.
Option Explicit On
Option Infer On
Imports System.ComponentModel
Imports System.Drawing.Text
Imports VellaZa.Suite.Metro.Themes
Namespace Forms.Controls
<DefaultProperty("ButtonOkayText"), DefaultEvent("OkayClicked")> _
Public Class MetroFooter


#Region " Control Events "

    ''' <summary>
    ''' Raised with the footer, not the inner button, as sender; the argument classes carry no data
    ''' and only tell the three events apart.
    ''' </summary>
    Public Event OkayClicked(ByVal sender As Object, ByVal e As OkayClickedEventArgs)
    Public Class OkayClickedEventArgs
        Inherits EventArgs

    End Class

    Public Event CancelClicked(ByVal sender As Object, ByVal e As CancelClickedEventArgs)
    Public Class CancelClickedEventArgs
        Inherits EventArgs

    End Class

    Public Event AuxillaryClicked(ByVal sender As Object, ByVal e As AuxillaryClickedEventArgs)
    Public Class AuxillaryClickedEventArgs
        Inherits EventArgs

    End Class

#End Region


#Region " Variable Declarations "

    ''' <summary>
    ''' Set only in the HandleCreated handler, and only when the containing form is a MetroForm;
    ''' otherwise it stays Nothing.
    ''' </summary>
    Private _metroForm As MetroForm
    Protected Friend _themeColor As AccentedColors = AccentedColors.Accent
    Protected Friend _themeForeColor As Color
    ''' <summary>
    ''' Rebuilt whenever ThemeColor changes and disposed with the control; OnPaint clears with the
    ''' colour itself rather than this brush.
    ''' </summary>
    Protected Friend _themeForeColorBrush As SolidBrush

    ''' <summary>
    ''' An empty text means the matching button is hidden, so all three buttons start invisible.
    ''' </summary>
    Private _buttonOkayText As String = ""
    Private _buttonCancelText As String = ""
    Private _buttonAuxillaryText As String = ""

#End Region


#Region " Constructor "

    Public Sub New()
        InitializeComponent()
        ' Opaque plus AllPaintingInWmPaint means OnPaint must fill the whole surface itself, which
        ' it does with Graphics.Clear.
        MyBase.SetStyle(ControlStyles.ContainerControl Or ControlStyles.UserPaint Or ControlStyles.Opaque Or ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        ' Anchored top-right so buttons follow the right edge on resize; horizontal positions are
        ' only assigned in RecalculateButtons.
        _buttonOkay = New MetroButton With {.Visible = False, .Top = 7, .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        _buttonCancel = New MetroButton With {.Visible = False, .Top = 7, .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        _buttonAuxillary = New MetroButton With {.Visible = False, .Top = 7, .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        Me.Controls.AddRange(New MetroButton() {_buttonOkay, _buttonCancel, _buttonAuxillary})
        ' Assigned after the buttons exist so the brush and back colour are built once through the
        ' setter.
        ThemeColor = AccentedColors.Accent
    End Sub

#End Region


#Region " Form Properties "

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Xml.Serialization.XmlIgnore>
    <Newtonsoft.Json.JsonIgnore>
    Public ReadOnly Property MetroForm As MetroForm
        Get
            Return _metroForm
        End Get
    End Property

#End Region


#Region " Theme Properties "

    <Category("Appearance"), Description(""), Browsable(True), DefaultValue(GetType(AccentedColors), "Accent")> _
    Public Property ThemeColor As AccentedColors
        Get
            Return _themeColor
        End Get
        Set(value As AccentedColors)
            ' Maps the enum to a theme colour and uses it both as the paint colour and as the
            ' control's BackColor. For the BackColor choice it keeps the current back colour;
            ' ControlText is taken from SystemColors rather than the theme.
            _themeColor = value
            Select Case _themeColor
                Case AccentedColors.Accent : _themeForeColor = MetroBackend.ActiveTheme.Colors.Accent
                Case AccentedColors.AccentDark : _themeForeColor = MetroBackend.ActiveTheme.Colors.AccentDark
                Case AccentedColors.AccentDarkDark : _themeForeColor = MetroBackend.ActiveTheme.Colors.AccentDarkDark
                Case AccentedColors.AccentLight : _themeForeColor = MetroBackend.ActiveTheme.Colors.AccentLight
                Case AccentedColors.AccentLightest : _themeForeColor = MetroBackend.ActiveTheme.Colors.AccentLightest
                Case AccentedColors.AccentLightLight : _themeForeColor = MetroBackend.ActiveTheme.Colors.AccentLightLight
                Case AccentedColors.AccentText : _themeForeColor = MetroBackend.ActiveTheme.Colors.AccentText
                Case AccentedColors.Control : _themeForeColor = MetroBackend.ActiveTheme.Colors.Control
                Case AccentedColors.ControlDark : _themeForeColor = MetroBackend.ActiveTheme.Colors.ControlDark
                Case AccentedColors.ControlGreyText : _themeForeColor = MetroBackend.ActiveTheme.Colors.ControlGreyText
                Case AccentedColors.ControlText : _themeForeColor = SystemColors.ControlText
                Case AccentedColors.BackColor : _themeForeColor = MyBase.BackColor
            End Select
            ' The previous brush is disposed before replacement so repeated assignments do not
            ' leak GDI handles.
            If _themeForeColorBrush IsNot Nothing Then _themeForeColorBrush.Dispose()
            _themeForeColorBrush = New SolidBrush(_themeForeColor)
            MyBase.BackColor = _themeForeColor
        End Set
    End Property

#End Region


#Region " Buttons Properties "

    <Category(""), Description(""), Browsable(True), DefaultValue("")> _
    Public Property ButtonOkayText As String
        Get
            Return _buttonOkayText
        End Get
        Set(value As String)
            ' Layout is recalculated only when the text flips between empty and non-empty;
            ' renaming a visible button just updates its caption.
            Dim wasShown As Boolean = _buttonOkayText.IsNotEmpty
            _buttonOkayText = value
            _buttonOkay.Text = _buttonOkayText
            If _buttonOkayText.IsNotEmpty <> wasShown Then RecalculateButtons()
        End Set
    End Property

    <Category(""), Description(""), Browsable(True), DefaultValue("")> _
    Public Property ButtonCancelText As String
        Get
            Return _buttonCancelText
        End Get
        Set(value As String)
            Dim wasShown As Boolean = _buttonCancelText.IsNotEmpty
            _buttonCancelText = value
            _buttonCancel.Text = _buttonCancelText
            If _buttonCancelText.IsNotEmpty <> wasShown Then RecalculateButtons()
        End Set
    End Property

    <Category(""), Description(""), Browsable(True), DefaultValue("")> _
    Public Property ButtonAuxillaryText As String
        Get
            Return _buttonAuxillaryText
        End Get
        Set(value As String)
            Dim wasShown As Boolean = _buttonAuxillaryText.IsNotEmpty
            _buttonAuxillaryText = value
            _buttonAuxillary.Text = _buttonAuxillaryText
            If _buttonAuxillaryText.IsNotEmpty <> wasShown Then RecalculateButtons()
        End Set
    End Property

    Private WithEvents _buttonOkay As MetroButton
    <Xml.Serialization.XmlIgnore>
    <Newtonsoft.Json.JsonIgnore>
    <Browsable(False)> _
    Public ReadOnly Property ButtonOkay As MetroButton
        Get
            Return _buttonOkay
        End Get
    End Property

    Private WithEvents _buttonCancel As MetroButton
    <Xml.Serialization.XmlIgnore>
    <Newtonsoft.Json.JsonIgnore>
    <Browsable(False)> _
    Public ReadOnly Property ButtonCancel As MetroButton
        Get
            Return _buttonCancel
        End Get
    End Property

    Private WithEvents _buttonAuxillary As MetroButton
    <Xml.Serialization.XmlIgnore>
    <Newtonsoft.Json.JsonIgnore>
    <Browsable(False)> _
    Public ReadOnly Property ButtonAuxillary As MetroButton
        Get
            Return _buttonAuxillary
        End Get
    End Property

#End Region


#Region " Method Overrides "

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Fills the entire client area with the theme colour, which the Opaque style requires,
        ' before the base paint runs.
        e.Graphics.Clear(_themeForeColor)
        MyBase.OnPaint(e)
    End Sub

#End Region


#Region " Property Changed Events "

    Private Sub MetroFooter_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If _themeForeColorBrush IsNot Nothing Then _themeForeColorBrush.Dispose()
        _themeForeColorBrush = Nothing
    End Sub

    Private Sub MetroFooter_HandleCreated(sender As Object, e As EventArgs) Handles Me.HandleCreated
        ' FindForm is only meaningful once the control is parented, which is why the lookup
        ' happens on handle creation rather than in the constructor.
        If TypeOf (Me.FindForm) Is MetroForm Then
            _metroForm = Me.FindForm
            ' Registers the footer with the hosting form through AddFormDragger, passing the
            ' footer itself.
            MetroForm.AddFormDragger(Me)
        End If
    End Sub

#End Region


#Region " Button Events "

    Private Sub _buttonOkay_Click(sender As Object, e As EventArgs) Handles _buttonOkay.Click
        RaiseEvent OkayClicked(Me, New OkayClickedEventArgs)
    End Sub

    Private Sub _buttonCancel_Click(sender As Object, e As EventArgs) Handles _buttonCancel.Click
        RaiseEvent CancelClicked(Me, New CancelClickedEventArgs)
    End Sub

    Private Sub _buttonAuxillary_Click(sender As Object, e As EventArgs) Handles _buttonAuxillary.Click
        RaiseEvent AuxillaryClicked(Me, New AuxillaryClickedEventArgs)
    End Sub

    ''' <summary>
    ''' Falls back to FindForm when HandleCreated has not yet found a MetroForm, and returns
    ''' silently if the control has no form at all.
    ''' </summary>
    Public Sub SetupDefaultButtons()
        Dim f As Form = _metroForm
        If f Is Nothing Then f = Me.FindForm
        If f Is Nothing Then Exit Sub
        ' With only a Cancel button, Cancel becomes the bold AcceptButton so Enter triggers it,
        ' and no CancelButton is assigned.
        If _buttonOkayText.IsEmpty AndAlso _buttonCancelText.IsNotEmpty Then
            ' The Cancel font is built from the Okay button's name and size, so both share one
            ' typeface when emboldened.
            _buttonCancel.Font = New Font(_buttonOkay.Font.Name, _buttonOkay.Font.Size, FontStyle.Bold)
            f.AcceptButton = _buttonCancel
        Else
            ' Otherwise Okay, if shown, is made bold and answers Enter, and Cancel, if shown,
            ' answers Escape.
            If _buttonOkayText.IsNotEmpty Then
                _buttonOkay.Font = New Font(_buttonOkay.Font.Name, _buttonOkay.Font.Size, FontStyle.Bold)
                f.AcceptButton = _buttonOkay
            End If
            If _buttonCancelText.IsNotEmpty Then f.CancelButton = _buttonCancel
        End If
    End Sub

#End Region


#Region " Button Management "

    ''' <summary>
    ''' Places the buttons right to left: Cancel 7 px from the right edge, then Okay and Auxillary
    ''' each 5 px further left. Positions are computed even for hidden buttons, so a hidden Cancel
    ''' still reserves its slot. For example, a width of 400 with 75 px buttons gives Cancel 318,
    ''' Okay 238 and Auxillary 158.
    ''' </summary>
    Private Sub RecalculateButtons()
        _buttonOkay.Visible = _buttonOkayText.IsNotEmpty
        _buttonCancel.Visible = _buttonCancelText.IsNotEmpty
        _buttonAuxillary.Visible = _buttonAuxillaryText.IsNotEmpty
        _buttonCancel.Left = Me.Width - _buttonCancel.Width - 7
        _buttonOkay.Left = _buttonCancel.Left - _buttonOkay.Width - 5
        _buttonAuxillary.Left = _buttonOkay.Left - _buttonAuxillary.Width - 5
    End Sub

#End Region


End Class
End Namespace
