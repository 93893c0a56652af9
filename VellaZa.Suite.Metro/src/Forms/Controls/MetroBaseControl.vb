' Base user control that attaches itself to an enclosing MetroForm when its window handle is
' created. It subscribes to the form's WindowActivityChanged, stores the active state and
' re-raises the event at control level, and registers itself as a drag surface when AllowFormDrag
' is set. Handle destruction undoes both, so the two handlers must stay paired. It also maps two
' AccentedColors selections, BackTheme and ForeTheme, to concrete colors from ActiveTheme,
' SystemColors or its own BackColor and ForeColor. Each selection keeps a brush and raises a
' change event with the old and new values.
Imports System.ComponentModel
Imports VellaZa.Suite.Metro.Themes
Imports Newtonsoft.Json
Imports System.Xml.Serialization

Namespace Forms.Controls
    Public MustInherit Class MetroBaseControl
        Inherits System.Windows.Forms.UserControl

#Region " Fields & Properties "

        ''' <summary>
        ''' Set only by HandleCreated when FindForm returns a MetroForm and cleared by
        ''' HandleDestroyed, so it is Nothing whenever the control is not hosted by one.
        ''' </summary>
        Protected Friend _metroForm As MetroForm
        ''' <summary>
        ''' Read only when the handle is created, so changing it later has no effect on dragging
        ''' until the handle is recreated.
        ''' </summary>
        Private _allowFormDrag As Boolean = True
        ''' <summary>
        ''' Records whether AddFormDragger was called, so HandleDestroyed removes only a
        ''' registration this control actually made.
        ''' </summary>
        Private _addedAsFormDragger As Boolean
        ''' <summary>
        ''' Written only by the form's activity event, so it stays False until the first such event
        ''' after the handler is attached.
        ''' </summary>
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
        ''' The color and brush start from the control's BackColor at construction, which matches
        ''' the default BackColor selection without running the setter.
        ''' </summary>
        Protected Friend _backTheme As AccentedColors = AccentedColors.BackColor
        Protected Friend _backThemeColor As Color = Me.BackColor
        Protected Friend _backThemeBrush As New System.Drawing.SolidBrush(Me.BackColor)

        <Category("Appearance"),
        Description(""),
        Browsable(True),
        DefaultValue(GetType(AccentedColors), "BackColor")>
        Public Property BackTheme() As AccentedColors
            Get
                Return _backTheme
            End Get
            Set(value As AccentedColors)
                ' The previous selection and color are captured before the fields are overwritten
                ' so the event args can report the transition.
                Dim oldTheme As AccentedColors = _backTheme
                Dim oldColor As Color = _backThemeColor

                _backTheme = value

                ' A value with no matching Case leaves _backThemeColor at its previous color, but
                ' a new brush is still built and the event still fires.
                Select Case _backTheme
                    Case AccentedColors.Accent
                        _backThemeColor = ActiveTheme.Colors.Accent

                    Case AccentedColors.AccentDark
                        _backThemeColor = ActiveTheme.Colors.AccentDark

                    Case AccentedColors.AccentDarkDark
                        _backThemeColor = ActiveTheme.Colors.AccentDarkDark

                    Case AccentedColors.AccentLight
                        _backThemeColor = ActiveTheme.Colors.AccentLight

                    Case AccentedColors.AccentLightest
                        _backThemeColor = ActiveTheme.Colors.AccentLightest

                    Case AccentedColors.AccentLightLight
                        _backThemeColor = ActiveTheme.Colors.AccentLightLight

                    Case AccentedColors.AccentText
                        _backThemeColor = ActiveTheme.Colors.AccentText

                    Case AccentedColors.Control
                        _backThemeColor = ActiveTheme.Colors.Control

                    Case AccentedColors.ControlDark
                        _backThemeColor = ActiveTheme.Colors.ControlDark

                    Case AccentedColors.ControlGreyText
                        _backThemeColor = ActiveTheme.Colors.ControlGreyText

                    Case AccentedColors.ControlText
                        ' ControlText comes from SystemColors, not from the active theme like the
                        ' other named colors.
                        _backThemeColor = SystemColors.ControlText

                    Case AccentedColors.ForeColor
                        _backThemeColor = Me.ForeColor

                    Case AccentedColors.BackColor
                        _backThemeColor = Me.BackColor

                End Select

                ' The old brush is disposed before it is replaced, because each SolidBrush holds a
                ' GDI+ resource.
                If _backThemeBrush IsNot Nothing Then _backThemeBrush.Dispose()
                _backThemeBrush = New SolidBrush(_backThemeColor)
                Invalidate()
                ' The event fires even when the selection is unchanged; the BackColorChanged
                ' handler relies on this to push a new BackColor through.
                RaiseEvent BackThemeChanged(Me, New ThemeColorChangedEventArgs(oldTheme, _backTheme, oldColor, _backThemeColor))
            End Set
        End Property

        ''' <summary>
        ''' The color and brush start from ForeColor at construction, matching the default ForeColor
        ''' selection.
        ''' </summary>
        Protected Friend _foreTheme As AccentedColors = AccentedColors.ForeColor
        Protected Friend _foreThemeColor As Color = Me.ForeColor
        Protected Friend _foreThemeBrush As New System.Drawing.SolidBrush(Me.ForeColor)

        <Category("Appearance"),
        Description(""),
        Browsable(True),
        DefaultValue(GetType(AccentedColors), "ForeColor")>
        Public Property ForeTheme() As AccentedColors
            Get
                Return _foreTheme
            End Get
            Set(value As AccentedColors)
                Dim oldTheme As AccentedColors = _foreTheme
                Dim oldColor As Color = _foreThemeColor

                _foreTheme = value

                ' The mapping is identical to BackTheme's; an unmatched value leaves
                ' _foreThemeColor unchanged.
                Select Case _foreTheme
                    Case AccentedColors.Accent
                        _foreThemeColor = ActiveTheme.Colors.Accent

                    Case AccentedColors.AccentDark
                        _foreThemeColor = ActiveTheme.Colors.AccentDark

                    Case AccentedColors.AccentDarkDark
                        _foreThemeColor = ActiveTheme.Colors.AccentDarkDark

                    Case AccentedColors.AccentLight
                        _foreThemeColor = ActiveTheme.Colors.AccentLight

                    Case AccentedColors.AccentLightest
                        _foreThemeColor = ActiveTheme.Colors.AccentLightest

                    Case AccentedColors.AccentLightLight
                        _foreThemeColor = ActiveTheme.Colors.AccentLightLight

                    Case AccentedColors.AccentText
                        _foreThemeColor = ActiveTheme.Colors.AccentText

                    Case AccentedColors.Control
                        _foreThemeColor = ActiveTheme.Colors.Control

                    Case AccentedColors.ControlDark
                        _foreThemeColor = ActiveTheme.Colors.ControlDark

                    Case AccentedColors.ControlGreyText
                        _foreThemeColor = ActiveTheme.Colors.ControlGreyText

                    Case AccentedColors.ControlText
                        _foreThemeColor = SystemColors.ControlText

                    Case AccentedColors.ForeColor
                        _foreThemeColor = Me.ForeColor

                    Case AccentedColors.BackColor
                        _foreThemeColor = Me.BackColor

                End Select

                ' The previous brush is released before the new one is assigned, the same as for
                ' the back brush.
                If _foreThemeBrush IsNot Nothing Then _foreThemeBrush.Dispose()
                _foreThemeBrush = New SolidBrush(_foreThemeColor)
                Invalidate()
                ' The event is raised unconditionally, so reassigning the same selection still
                ' notifies listeners.
                RaiseEvent ForeThemeChanged(Me, New ThemeColorChangedEventArgs(oldTheme, _foreTheme, oldColor, _foreThemeColor))
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Protected, so only derived controls can be constructed.
        ''' </summary>
        Protected Sub New()
            Me.InitializeComponent()
        End Sub

#Region " Events "

        Public Event BackThemeChanged(sender As Object, e As ThemeColorChangedEventArgs)

        Public Event ForeThemeChanged(sender As Object, e As ThemeColorChangedEventArgs)

        ''' <summary>
        ''' Carries both the selection and the resolved color, so a listener can tell a color-only
        ''' change (same theme, new color) from a selection change.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Advanced)>
        Public Class ThemeColorChangedEventArgs
            Inherits EventArgs

            Private _oldTheme As AccentedColors = Nothing
            Private _newTheme As AccentedColors = Nothing
            Private _oldColor As Color = Nothing
            Private _newColor As Color = Nothing

            Public Sub New(oldTheme As AccentedColors, newTheme As AccentedColors, oldColor As Color, newColor As Color)
                _oldTheme = oldTheme
                _newTheme = newTheme
                _oldColor = oldColor
                _newColor = newColor
            End Sub


            Public ReadOnly Property OldTheme As AccentedColors
                Get
                    Return _oldTheme
                End Get
            End Property

            Public ReadOnly Property NewTheme As AccentedColors
                Get
                    Return _newTheme
                End Get
            End Property

            Public ReadOnly Property OldColor As Color
                Get
                    Return _oldColor
                End Get
            End Property

            Public ReadOnly Property NewColor As Color
                Get
                    Return _newColor
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Trigged everytime IsFormActive is changed.
        ''' </summary>
        Public Event WindowActivityChanged(sender As System.Object, e As MetroForm.WindowActivityChangedEventArgs)

#End Region

#Region " EventHandlers "

        ''' <summary>
        ''' Runs on every handle creation. FindForm walks up the parent chain, so a control whose
        ''' handle is created before it is placed on a MetroForm is not hooked until its handle is
        ''' created again.
        ''' </summary>
        Private Sub MetroBaseControl_HandleCreated(sender As Object, e As System.EventArgs) Handles Me.HandleCreated
            If TypeOf Me.FindForm Is MetroForm Then
                _metroForm = DirectCast(Me.FindForm(), MetroForm)
                AddHandler _metroForm.WindowActivityChanged, AddressOf MetroBaseControl_WindowActivityChanged
                If _allowFormDrag Then
                    ' Registration happens only if AllowFormDrag is True at this moment, and the
                    ' flag set next is what lets HandleDestroyed undo it.
                    _metroForm.AddFormDragger(Me)
                    _addedAsFormDragger = True
                End If
            End If
        End Sub

        ''' <summary>
        ''' Detaching here keeps the form from holding a reference to this control through the event
        ''' delegate and the dragger list after the handle goes away.
        ''' </summary>
        Private Sub MetroBaseControl_HandleDestroyed(sender As Object, e As System.EventArgs) Handles Me.HandleDestroyed
            If _metroForm IsNot Nothing Then
                RemoveHandler _metroForm.WindowActivityChanged, AddressOf MetroBaseControl_WindowActivityChanged
                If _addedAsFormDragger Then _metroForm.RemoveFormDragger(Me)
            End If
            _addedAsFormDragger = False
            _metroForm = Nothing
        End Sub

        ''' <summary>
        ''' Both brushes are released when the control is disposed; the setters guarantee each field
        ''' holds a brush.
        ''' </summary>
        Private Sub MetroBaseControl_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
            _backThemeBrush.Dispose()
            _foreThemeBrush.Dispose()
        End Sub

        ''' <summary>
        ''' Example: with BackTheme = BackColor, setting BackColor to Red runs the setter again,
        ''' which re-reads Me.BackColor, rebuilds the brush in red and raises BackThemeChanged with
        ''' the old and new colors. Other selections ignore BackColor changes.
        ''' </summary>
        Private Sub MetroBaseControl_BackColorChanged(sender As Object, e As System.EventArgs) Handles Me.BackColorChanged
            If (_backTheme = AccentedColors.BackColor) Then
                ' call set again to raise the event
                Me.BackTheme = _backTheme
            End If
        End Sub

        ''' <summary>
        ''' Only a ForeColor selection follows ForeColor; for example, with ForeTheme = Accent, a
        ''' ForeColor change leaves the brush on the accent color.
        ''' </summary>
        Private Sub MetroBaseControl_ForeColorChanged(sender As Object, e As System.EventArgs) Handles Me.ForeColorChanged
            If (_foreTheme = AccentedColors.ForeColor) Then
                ' call set again to raise the event
                Me.ForeTheme = _foreTheme
            End If
        End Sub

        ''' <summary>
        ''' The sender passed through is the form that raised the event, not this control.
        ''' </summary>
        Private Sub MetroBaseControl_WindowActivityChanged(sender As System.Object, e As MetroForm.WindowActivityChangedEventArgs)
            _isFormActive = e.IsActive

            ' Provide event at Control level
            RaiseEvent WindowActivityChanged(sender, e)
        End Sub

#End Region

    End Class
End Namespace
