' Draws a tri-state check box entirely by hand: a 12-pixel bordered box whose fill depends on
' CheckState, then the caption and an optional word-wrapped description below it. Colors come from
' ActiveTheme and are rebuilt by RecreateColors whenever the theme subscription fires, Enabled
' changes or the host MetroForm's activity changes. While the pointer is over an unchecked box, a
' ColorRamp fades a hover fill between BackColor and a light accent, and each step's brush is
' handed to OnPaint. The host MetroForm is attached when the handle is created and detached when
' it is destroyed.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports VellaZa.Suite.Metro.Utility
Imports Newtonsoft.Json
Imports System.Xml.Serialization

Namespace Forms.Controls
''' <summary>
''' Defines a check box that can be checked, partially checked or unchecked.
''' </summary>
Public Class MetroCheckBox
    Inherits CheckBox

    ''' <summary>
    ''' RecreateColors must run here because it creates the ColorRamp, which the mouse handlers use
    ''' without a null check.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

        ' With UserPaint and AllPaintingInWmPaint set, OnPaint draws all of the control, and the
        ' buffer avoids flicker during the hover fade.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or
                    ControlStyles.OptimizedDoubleBuffer Or
                    ControlStyles.SupportsTransparentBackColor Or
                    ControlStyles.UserPaint, True)

        Me.Subscription = New MetroBackend.Subscription(Me)
        AddSubscription(Me.Subscription)
        Font = ActiveTheme.Fonts.Body
        RecreateColors()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)

        ' The background is painted first, so a transparent BackColor shows the parent behind the
        ' box.
        InvokePaintBackground(Me, e)

        If _enabled Then
            e.Graphics.DrawRectangle(activeBorderPen, 0, 2, 12, 12)
        Else
            e.Graphics.DrawRectangle(activeBorderPen, 0, 2, 12, 12)
        End If

        ' Box geometry: the border runs from (0,2) to (12,14), the white interior is the 11x11
        ' square from (1,3), and fills are inset one more pixel to a 9x9 square from (2,4).
        e.Graphics.FillRectangle(SystemBrushes.Window, 1, 3, 11, 11)
        If CheckState = Windows.Forms.CheckState.Checked Then
            e.Graphics.FillRectangle(activeFillBrush, 2, 4, 9, 9)
        ElseIf CheckState = Windows.Forms.CheckState.Indeterminate Then
            ' Indeterminate is drawn as the triangle (2,4), (11,4), (2,13), which is the
            ' upper-left half of the 9x9 fill square.
            e.Graphics.FillPolygon(activeFillBrush, New Point() {New Point(2, 4), New Point(11, 4), New Point(2, 13)})
        ElseIf Not hoverBrush Is Nothing Then
            If mouseHovering OrElse mouseHoveringOut Then
                e.Graphics.FillRectangle(hoverBrush, 2, 4, 9, 9)
            End If
        End If

        If Me.Text IsNot Nothing AndAlso Me.Text.Length > 0 Then
            TextRenderer.DrawText(e.Graphics, Me.Text, Me.Font, _textOffset,
                                  If(_enabled, ActiveTheme.Colors.ControlText, ActiveTheme.Colors.ControlGreyText))

            ' The description starts below the caption. For example, a caption 15 pixels high with
            ' the default offset (16,5) gives a rectangle at (16,20) that is Width-16 wide and
            ' Height-20 high.
            If _textDescription.IsNotEmpty Then
                Dim textSize As Size = TextRenderer.MeasureText(e.Graphics, Me.Text, Me.Font)
                TextRenderer.DrawText(e.Graphics, _textDescription, Me.Font,
                                      New Rectangle(_textDescriptionOffset.X, textSize.Height + _textDescriptionOffset.Y, Me.Width - _textDescriptionOffset.X, Me.Height - (textSize.Height + _textDescriptionOffset.Y)),
                                      If(_enabled, ActiveTheme.Colors.AccentDarkDark, ActiveTheme.Colors.ControlGreyText), TextFormatFlags.WordBreak)
            End If
        End If

    End Sub

    Private _metroForm As MetroForm

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <XmlIgnore>
    <JsonIgnore>
    Public ReadOnly Property MetroForm As MetroForm
        Get
            Return _metroForm
        End Get
    End Property

    Private _enabled As Boolean = True

    <Category("")>
    <Description("")>
    <DefaultValue(True)>
    <Browsable(True)>
    Public Shadows Property Enabled As Boolean
        Get
            Return _enabled
        End Get
        Set(value As Boolean)
            ' The base Enabled is set too, so input handling follows. Because the property is
            ' Shadows, code that holds a CheckBox reference reaches the base property and skips
            ' RecreateColors.
            _enabled = value
            MyBase.Enabled = _enabled
            RecreateColors()
        End Set
    End Property

    Private _textOffset As New Point(16, 2)

    <Category("")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(GetType(Point), "16,2")>
    Public Property TextOffset As Point
        Get
            Return _textOffset
        End Get
        Set(value As Point)
            _textOffset = value
            Me.Invalidate()
        End Set
    End Property

    Private _textDescription As String = ""

    <Editor(GetType(MultilineStringEditor),
            GetType(UITypeEditor))>
    <Category("")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue("")>
    Public Property TextDescription As String
        Get
            Return _textDescription
        End Get
        Set(value As String)
            _textDescription = value
            ' A CheckBox with AutoSize is sized for its Text only, so a description turns AutoSize
            ' off to leave room for it. In the other case the control is only repainted.
            If _textDescription.IsNotEmpty AndAlso
                AutoSize Then
                AutoSize = False
            Else
                Invalidate()
            End If
        End Set
    End Property

    Private _textDescriptionOffset As New Point(16, 5)

    <Category("")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(GetType(Point), "16,5")>
    Public Property TextDescriptionOffset As Point
        Get
            Return _textDescriptionOffset
        End Get
        Set(value As Point)
            _textDescriptionOffset = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' mouseHovering lasts from enter to leave, mouseHoveringOut lasts while the backward fade
    ''' runs, and mouseHoveringClicked makes the next MouseLeave skip the fade after an uncheck.
    ''' </summary>
    Private mouseHovering As Boolean
    Private mouseHoveringOut As Boolean
    Private mouseHoveringClicked As Boolean

    ''' <summary>
    ''' hoverBrush points either at uncheckBrush, which this control disposes, or at a brush owned
    ''' by the ColorRamp, so it is never disposed directly.
    ''' </summary>
    Private hoverBrush As Brush
    Private uncheckBrush As SolidBrush
    Friend WithEvents Subscription As MetroBackend.Subscription
    Private WithEvents ColorRamp As ColorRamp

    Private activeTextBrush As Brush
    Private activeFillBrush As Brush
    Private activeBorderPen As Pen

#Region " Private Events "

    Private Sub MetroCheckBox_HandleCreated(sender As Object, e As EventArgs) Handles MyBase.HandleCreated

        ' Drag support and activity tracking apply only when the control sits on a MetroForm.
        If FindForm() IsNot Nothing AndAlso TypeOf FindForm() Is MetroForm Then
            _metroForm = CType(FindForm(), MetroForm)
            MetroForm.AddFormDragger(Me)
            ' The handler is removed in HandleDestroyed, so a recreated handle subscribes once and
            ' does not add a second handler.
            AddHandler _metroForm.WindowActivityChanged, AddressOf MetroCheckBox_WindowActivityChanged
        End If

    End Sub

    Private Sub MetroCheckBox_HandleDestroyed(sender As Object, e As EventArgs) Handles MyBase.HandleDestroyed

        If _metroForm IsNot Nothing Then
            RemoveHandler _metroForm.WindowActivityChanged, AddressOf MetroCheckBox_WindowActivityChanged
            _metroForm.RemoveFormDragger(Me)
        End If
        _metroForm = Nothing

    End Sub

    Private Sub MetroCheckBox_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed

        If uncheckBrush IsNot Nothing Then
            uncheckBrush.Dispose()
            uncheckBrush = Nothing
        End If

    End Sub

    Private Sub MetroCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles Me.CheckedChanged

        ' After an uncheck the hover brush becomes a solid BackColor brush, so the box looks empty
        ' at once instead of keeping a ramp color. The brush is reused and recolored, not
        ' allocated again.
        If Not Me.Checked Then
            mouseHovering = False
            mouseHoveringClicked = True
            If uncheckBrush Is Nothing Then
                uncheckBrush = New SolidBrush(BackColor)
            Else
                uncheckBrush.Color = BackColor
            End If
            hoverBrush = uncheckBrush
            Invalidate()
        End If

    End Sub

    Private Sub MetroCheckBox_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter

        mouseHovering = True
        mouseHoveringOut = False
        mouseHoveringClicked = False
        ' A checked box skips the fade, because its accent fill covers the hover area.
        If Not Me.Checked Then
            ColorRamp.Direction = ColorRamp.Directions.Forwards
            ColorRamp.StartAnimation()
        End If

    End Sub

    Private Sub MetroCheckBox_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave

        If Not Me.Checked Then
            ' When the leave follows an uncheck, no fade-out is started; the flag is only reset.
            If Not mouseHoveringClicked Then
                mouseHovering = False
                mouseHoveringOut = True
                ColorRamp.Direction = ColorRamp.Directions.Backwards
                ColorRamp.StartAnimation()
            Else
                mouseHoveringClicked = False
            End If
        End If


    End Sub

    Private Sub MetroCheckBox_WindowActivityChanged(sender As Object, e As MetroForm.WindowActivityChangedEventArgs)

        RecreateColors()

    End Sub

    Private Sub ColorRamp_ColorChanging(sender As Object, e As ColorRamp.ColorChangedEventArgs) Handles ColorRamp.ColorChanging

        ' When the ramp reaches its last step (RampIndex equals RampTotal) during a fade-out,
        ' clearing mouseHoveringOut stops OnPaint from drawing the hover brush afterwards.
        If e.RampTotal = e.RampIndex AndAlso mouseHoveringOut Then
            mouseHoveringOut = False
        End If
        hoverBrush = e.Brush
        Invalidate()

    End Sub

    ''' <summary>
    ''' Theme changes arrive here, and both colors and paint are refreshed.
    ''' </summary>
    Private Sub Subscription_PropertyChanged(e As MetroBackend.PropertyChangedEventArgs) Handles Subscription.PropertyChanged

        RecreateColors()
        Invalidate()

    End Sub

#End Region

#Region " Private Methods "

    Private Sub RecreateColors()

        ' The ramp is created on the first call. Later calls stop any running animation before the
        ' ramp is rebuilt, so no step fires with the old colors.
        If ColorRamp Is Nothing Then
            ' The ramp has 32 steps from BackColor to the AccentLightLight theme color.
            ColorRamp = New ColorRamp With {.CreateRampBrushes = True, .Steps = 32}
        Else
            ColorRamp.StopAnimation()
        End If
        ColorRamp.StartColor = BackColor
        ColorRamp.EndColor = ActiveTheme.Colors.AccentLightLight
        ColorRamp.CreateRamp()
        ' The rebuilt ramp has disposed its old brushes, so a hover brush taken from it is dropped.
        If hoverBrush IsNot uncheckBrush Then hoverBrush = Nothing

        If Enabled Then
            activeTextBrush = ActiveTheme.Brushes.ControlText
            ' The accent fill is used only when the host MetroForm is active. Otherwise, including
            ' when there is no MetroForm host yet, a checked box is filled grey.
            activeFillBrush = If(_metroForm IsNot Nothing AndAlso _metroForm.IsActive,
                            ActiveTheme.Brushes.Accent,
                            ActiveTheme.Brushes.ControlGreyText)
            activeBorderPen = ActiveTheme.Pens.ControlDarkDark
        Else
            activeTextBrush = ActiveTheme.Brushes.ControlGreyText
            activeFillBrush = ActiveTheme.Brushes.AccentDisabled
            activeBorderPen = ActiveTheme.Pens.Control
        End If

        Invalidate()

    End Sub

#End Region

End Class
End Namespace
