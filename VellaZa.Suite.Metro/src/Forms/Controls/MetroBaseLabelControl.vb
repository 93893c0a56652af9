' Label counterpart of the base control. On handle creation it attaches to an enclosing MetroForm,
' tracks and re-raises the form's activity event, and registers as a drag surface when allowed;
' handle destruction undoes both. A single ThemeColor selection maps to a foreground color and
' brush. There is no change event, and ForeColor changes do not reapply the selection.
Imports System.ComponentModel
Imports VellaZa.Suite.Metro.Themes
Imports System.Design
Imports Newtonsoft.Json
Imports System.Xml.Serialization

Namespace Forms.Controls
    ''' <summary>
    ''' Provides a way to create label controls with a presaved layout.
    ''' </summary>
    Public Class MetroBaseLabelControl
        Inherits System.Windows.Forms.Label

#Region " Fields & Properties "

        ''' <summary>
        ''' Set only by HandleCreated when the containing form is a MetroForm, and reset to Nothing
        ''' when the handle is destroyed.
        ''' </summary>
        Protected Friend _metroForm As MetroForm
        Private _allowFormDrag As Boolean = True
        ''' <summary>
        ''' Lets HandleDestroyed call RemoveFormDragger only when AddFormDragger was called for this
        ''' handle.
        ''' </summary>
        Private _addedAsFormDragger As Boolean
        Private _isFormActive As Boolean

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), XmlIgnore(), JsonIgnore()>
        Public ReadOnly Property MetroForm() As MetroForm
            Get
                Return _metroForm
            End Get
        End Property

        <Category("Behavior"), _
        DefaultValue(True), _
        Description("Gets or sets if the main form can be dragged around via the control."), _
        Browsable(True)> _
        Public Property AllowFormDrag() As Boolean
            Get
                Return _allowFormDrag
            End Get
            Set(value As Boolean)
                _allowFormDrag = value
            End Set
        End Property

        Public ReadOnly Property IsFormActive As Boolean
            Get
                Return _isFormActive
            End Get
        End Property

        ''' <summary>
        ''' The color and brush are not initialized here, so until ThemeColor is first assigned the
        ''' color is the default Color and the brush is Nothing, even though the selection reads
        ''' ForeColor.
        ''' </summary>
        Protected Friend _themeColor As Themes.AccentedColors = AccentedColors.ForeColor
        Protected Friend _themeForeColor As System.Drawing.Color
        Protected Friend _themeForeColorBrush As System.Drawing.SolidBrush
        <Category("Appearance"),
         Description(""),
         Browsable(True),
         DefaultValue(GetType(AccentedColors), "ForeColor")>
        Public Property ThemeColor() As Themes.AccentedColors
            Get
                Return _themeColor
            End Get
            Set(value As Themes.AccentedColors)
                _themeColor = value

                ' A value with no Case here, such as BackColor, leaves _themeForeColor at its
                ' previous value, which before any assignment is the default Color.
                Select Case _themeColor
                    Case AccentedColors.Accent
                        _themeForeColor = ActiveTheme.Colors.Accent

                    Case AccentedColors.AccentDark
                        _themeForeColor = ActiveTheme.Colors.AccentDark

                    Case AccentedColors.AccentDarkDark
                        _themeForeColor = ActiveTheme.Colors.AccentDarkDark

                    Case AccentedColors.AccentLight
                        _themeForeColor = ActiveTheme.Colors.AccentLight

                    Case AccentedColors.AccentLightest
                        _themeForeColor = ActiveTheme.Colors.AccentLightest

                    Case AccentedColors.AccentLightLight
                        _themeForeColor = ActiveTheme.Colors.AccentLightLight

                    Case AccentedColors.AccentText
                        _themeForeColor = ActiveTheme.Colors.AccentText

                    Case AccentedColors.Control
                        _themeForeColor = ActiveTheme.Colors.Control

                    Case AccentedColors.ControlDark
                        _themeForeColor = ActiveTheme.Colors.ControlDark

                    Case AccentedColors.ControlGreyText
                        _themeForeColor = ActiveTheme.Colors.ControlGreyText

                    Case AccentedColors.ControlText
                        _themeForeColor = SystemColors.ControlText

                    Case AccentedColors.ForeColor
                        _themeForeColor = Me.ForeColor

                End Select

                ' The prior brush is disposed before replacement; the Nothing check covers the
                ' first assignment, when no brush exists yet.
                If _themeForeColorBrush IsNot Nothing Then _themeForeColorBrush.Dispose()
                _themeForeColorBrush = New SolidBrush(_themeForeColor)
                Invalidate()
            End Set
        End Property

#End Region

        Public Sub New()
            InitializeComponent()
        End Sub

#Region " Events "

        ''' <summary>
        ''' Trigged everytime IsFormActive is changed.
        ''' </summary>
        Public Event WindowActivityChanged(sender As System.Object, e As MetroForm.WindowActivityChangedEventArgs)

#End Region

#Region " EventHandlers "

        ''' <summary>
        ''' Hooks up only if the form found at handle creation is a MetroForm; AllowFormDrag is read
        ''' now, so later changes need a new handle to take effect.
        ''' </summary>
        Private Sub MetroBaseLabelControl_HandleCreated(sender As Object, e As System.EventArgs) Handles Me.HandleCreated
            If TypeOf Me.FindForm Is MetroForm Then
                _metroForm = DirectCast(Me.FindForm(), MetroForm)
                AddHandler _metroForm.WindowActivityChanged, AddressOf MetroBaseLabelControl_WindowActivityChanged
                If _allowFormDrag Then
                    _metroForm.AddFormDragger(Me)
                    _addedAsFormDragger = True
                End If
            End If
        End Sub

        ''' <summary>
        ''' Detaches the activity handler and the drag registration, then clears both fields so a
        ''' later handle creation starts fresh.
        ''' </summary>
        Private Sub MetroBaseLabelControl_HandleDestroyed(sender As Object, e As System.EventArgs) Handles Me.HandleDestroyed
            If _metroForm IsNot Nothing Then
                RemoveHandler _metroForm.WindowActivityChanged, AddressOf MetroBaseLabelControl_WindowActivityChanged
                If _addedAsFormDragger Then _metroForm.RemoveFormDragger(Me)
            End If
            _addedAsFormDragger = False
            _metroForm = Nothing
        End Sub

        ''' <summary>
        ''' The form is forwarded as sender, and IsFormActive is updated before listeners run, so
        ''' they see the new state.
        ''' </summary>
        Private Sub MetroBaseLabelControl_WindowActivityChanged(sender As System.Object, e As MetroForm.WindowActivityChangedEventArgs)
            _isFormActive = e.IsActive

            ' Provide event at Control level
            RaiseEvent WindowActivityChanged(sender, e)
        End Sub

#End Region

    End Class
End Namespace
