''' <summary>
''' A header or footer panel painted with a three-colour gradient, 3-D edge lines, an optional
''' glossy band, an image, a title and a body text. As a footer it shows up to two right-aligned
''' buttons (Button1 rightmost), each visible while its text is not empty.
''' </summary>
Public Class GradientPanel
    Inherits Panel

    ''' <summary>
    ''' These are bit flags, so Top Or Bottom (value 5) draws both edges; OnPaintBackground tests
    ''' each bit separately.
    ''' </summary>
    <Flags()>
    Public Enum BordersFlag
        Hidden = 0
        Top = 1
        Bottom = 4
    End Enum

    ''' <summary>
    ''' Separate from Borders: this frames all four edges at once, not just the top and bottom.
    ''' </summary>
    Public Enum BorderFlags
        None = 0
        SingleThin = 1
    End Enum

    Public Event Button1Clicked(sender As Object, e As EventArgs)
    Public Event Button2Clicked(sender As Object, e As EventArgs)

    ''' <summary>
    ''' Both buttons start hidden and stay hidden until they get text; LayoutButtons uses their
    ''' fixed 75 by 23 size.
    ''' </summary>
    Private ReadOnly _button1 As New Button With {.Visible = False, .Size = New Size(75, 23), .UseVisualStyleBackColor = True}
    Private ReadOnly _button2 As New Button With {.Visible = False, .Size = New Size(75, 23), .UseVisualStyleBackColor = True}

    Private _startColor As Color = Color.FromArgb(230, 230, 230)
    Private _middleColor As Color = SystemColors.ScrollBar
    Private _endColor As Color = Color.White
    Private _gradientDirection As LinearGradientMode = LinearGradientMode.Vertical
    Private _borders As BordersFlag = BordersFlag.Hidden
    Private _borderHighlight As Color = SystemColors.ControlDark
    Private _borderLowlight As Color = SystemColors.ControlLightLight
    Private _borderStyle As BorderFlags = BorderFlags.None
    Private _borderColor As Color = SystemColors.ControlDark
    Private _image As Image
    Private _imageOffset As Point
    Private _title As String = ""
    Private _titleFont As New Font("Arial", 12.0!, FontStyle.Bold)
    Private _titleColor As Color = SystemColors.ControlText
    Private _body As String = ""
    Private _textColor As Color = SystemColors.ControlText
    Private _titleBodyOffset As Point
    ''' <summary>
    ''' The glossy band height in pixels; OnPaintBackground clips it to the client height.
    ''' </summary>
    Private _highlightBottom As Integer

    Public Sub New()
        ' UserPaint with AllPaintingInWmPaint runs both OnPaintBackground and OnPaint in one
        ' buffered pass. ResizeRedraw is needed because the gradient, the band and the text width
        ' all depend on the current size.
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or
                    ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        ' The click is re-raised with the panel as sender, so handlers receive the panel rather
        ' than the inner button.
        AddHandler _button1.Click, Sub(sender, e) RaiseEvent Button1Clicked(Me, e)
        AddHandler _button2.Click, Sub(sender, e) RaiseEvent Button2Clicked(Me, e)
        Me.Controls.Add(_button1)
        Me.Controls.Add(_button2)
        ' Both texts are empty at this point, so this first layout hides both buttons.
        Me.LayoutButtons()
    End Sub

#Region "Properties"

    Public Property StartColor As Color
        Get
            Return _startColor
        End Get
        Set(value As Color)
            _startColor = value
            Me.Invalidate()
        End Set
    End Property

    Public Property MiddleColor As Color
        Get
            Return _middleColor
        End Get
        Set(value As Color)
            _middleColor = value
            Me.Invalidate()
        End Set
    End Property

    Public Property EndColor As Color
        Get
            Return _endColor
        End Get
        Set(value As Color)
            _endColor = value
            Me.Invalidate()
        End Set
    End Property

    <DefaultValue(GetType(LinearGradientMode), "Vertical")>
    Public Property GradientDirection As LinearGradientMode
        Get
            Return _gradientDirection
        End Get
        Set(value As LinearGradientMode)
            _gradientDirection = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>The edges that get a 3-D line (BorderHighlight over BorderLowlight).</summary>
    <DefaultValue(GetType(BordersFlag), "Hidden")>
    Public Property Borders As BordersFlag
        Get
            Return _borders
        End Get
        Set(value As BordersFlag)
            _borders = value
            Me.Invalidate()
        End Set
    End Property

    Public Property BorderHighlight As Color
        Get
            Return _borderHighlight
        End Get
        Set(value As Color)
            _borderHighlight = value
            Me.Invalidate()
        End Set
    End Property

    Public Property BorderLowlight As Color
        Get
            Return _borderLowlight
        End Get
        Set(value As Color)
            _borderLowlight = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>SingleThin draws a one-pixel frame in BorderColor.</summary>
    <DefaultValue(GetType(BorderFlags), "None")>
    Public Shadows Property BorderStyle As BorderFlags
        Get
            Return _borderStyle
        End Get
        Set(value As BorderFlags)
            _borderStyle = value
            Me.Invalidate()
        End Set
    End Property

    Public Property BorderColor As Color
        Get
            Return _borderColor
        End Get
        Set(value As Color)
            _borderColor = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Drawn by OnPaint at its own pixel size at ImageOffset, without scaling.
    ''' </summary>
    Public Property Image As Image
        Get
            Return _image
        End Get
        Set(value As Image)
            _image = value
            Me.Invalidate()
        End Set
    End Property

    Public Property ImageOffset As Point
        Get
            Return _imageOffset
        End Get
        Set(value As Point)
            _imageOffset = value
            Me.Invalidate()
        End Set
    End Property

    <DefaultValue("")>
    Public Property Title As String
        Get
            Return _title
        End Get
        Set(value As String)
            _title = value
            Me.Invalidate()
        End Set
    End Property

    Public Property TitleFont As Font
        Get
            Return _titleFont
        End Get
        Set(value As Font)
            _titleFont = value
            Me.Invalidate()
        End Set
    End Property

    Public Property TitleColor As Color
        Get
            Return _titleColor
        End Get
        Set(value As Color)
            _titleColor = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>The text under the title, drawn in Font and TextColor.</summary>
    <DefaultValue("")>
    Public Property Body As String
        Get
            Return _body
        End Get
        Set(value As String)
            _body = value
            Me.Invalidate()
        End Set
    End Property

    Public Property TextColor As Color
        Get
            Return _textColor
        End Get
        Set(value As Color)
            _textColor = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>Where the title starts; the body follows one title line lower.</summary>
    Public Property TitleBodyOffset As Point
        Get
            Return _titleBodyOffset
        End Get
        Set(value As Point)
            _titleBodyOffset = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>Height in pixels of the glossy band at the top; 0 draws none.</summary>
    <DefaultValue(0)>
    Public Property HighlightBottom As Integer
        Get
            Return _highlightBottom
        End Get
        Set(value As Integer)
            _highlightBottom = value
            Me.Invalidate()
        End Set
    End Property

    <DefaultValue("")>
    Public Property Button1Text As String
        Get
            Return _button1.Text
        End Get
        Set(value As String)
            _button1.Text = value
            ' Re-runs the layout, so setting the text to "" hides the button and shifts Button2
            ' right if it was Button1 that was hidden.
            Me.LayoutButtons()
        End Set
    End Property

    <DefaultValue("")>
    Public Property Button2Text As String
        Get
            Return _button2.Text
        End Get
        Set(value As String)
            _button2.Text = value
            Me.LayoutButtons()
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the designer and not serialized; it exposes the inner button itself, for example
    ''' for handlers or SetupDefaultButtons.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Button1 As Button
        Get
            Return _button1
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Button2 As Button
        Get
            Return _button2
        End Get
    End Property

    ''' <summary>The flat style of the two footer buttons.</summary>
    <DefaultValue(GetType(FlatStyle), "Standard")>
    Public Property FlatStyle As FlatStyle
        Get
            ' The getter reads only Button1. The setter keeps both buttons equal, unless
            ' Button2.FlatStyle is changed directly.
            Return _button1.FlatStyle
        End Get
        Set(value As FlatStyle)
            _button1.FlatStyle = value
            _button2.FlatStyle = value
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Makes the visible footer buttons the form's default buttons: Button1 (Cancel/Close) its
    ''' CancelButton, Button2 (Save/Start/Update) its AcceptButton.
    ''' </summary>
    Public Sub SetupDefaultButtons()
        ' FindForm returns Nothing until the panel is placed on a form; in that case nothing is
        ' assigned, so call this after the panel has been added.
        Dim form As Form = Me.FindForm()
        If form Is Nothing Then Exit Sub
        ' A button with empty text is skipped, which leaves the form's existing CancelButton or
        ' AcceptButton in place.
        If _button1.Text.Length > 0 Then form.CancelButton = _button1
        If _button2.Text.Length > 0 Then form.AcceptButton = _button2
    End Sub

    Private Sub LayoutButtons()
        ' Buttons are laid out from the right with a 12-pixel margin and a 6-pixel gap. Example:
        ' with a client area of 400 by 40, Button1 goes to (313, 8), right drops to 307, and
        ' Button2 goes to (232, 8).
        Dim right As Integer = Me.ClientSize.Width - 12
        For Each button As Button In {_button1, _button2}
            button.Visible = button.Text.Length > 0
            If button.Visible Then
                button.Location = New Point(right - button.Width, (Me.ClientSize.Height - button.Height) \ 2)
                ' The Right anchor keeps the buttons in place between layouts; OnResize still
                ' recomputes their position on every size change.
                button.Anchor = AnchorStyles.Right
                right -= button.Width + 6
            End If
        Next
    End Sub

    Protected Overrides Sub OnResize(eventargs As EventArgs)
        MyBase.OnResize(eventargs)
        Me.LayoutButtons()
    End Sub

    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
        Dim area As Rectangle = Me.ClientRectangle
        ' Skipped because LinearGradientBrush throws for an empty rectangle, for example when the
        ' panel is collapsed to zero height.
        If area.Width <= 0 OrElse area.Height <= 0 Then Exit Sub
        Dim g As Graphics = e.Graphics

        Using brush As New LinearGradientBrush(area, _startColor, _endColor, _gradientDirection)
            ' InterpolationColors replaces the two colours given to the constructor, so the fade
            ' goes start to middle at the halfway point, then middle to end.
            brush.InterpolationColors = New ColorBlend With {
                .Colors = {_startColor, _middleColor, _endColor},
                .Positions = {0.0!, 0.5!, 1.0!}}
            g.FillRectangle(brush, area)
        End Using

        If _highlightBottom > 0 Then
            ' White at alpha 90 of 255 lightens whatever the gradient drew beneath the band.
            Using brush As New SolidBrush(Color.FromArgb(90, Color.White))
                g.FillRectangle(brush, 0, 0, area.Width, Math.Min(_highlightBottom, area.Height))
            End Using
        End If

        Using high As New Pen(_borderHighlight), low As New Pen(_borderLowlight)
            If (_borders And BordersFlag.Top) = BordersFlag.Top Then
                ' A top edge is highlight on row 0 and lowlight on row 1; a bottom edge is
                ' highlight on Height-2 and lowlight on Height-1. The panel must be at least two
                ' pixels high for both rows to show.
                g.DrawLine(high, 0, 0, area.Width, 0)
                g.DrawLine(low, 0, 1, area.Width, 1)
            End If
            If (_borders And BordersFlag.Bottom) = BordersFlag.Bottom Then
                g.DrawLine(high, 0, area.Height - 2, area.Width, area.Height - 2)
                g.DrawLine(low, 0, area.Height - 1, area.Width, area.Height - 1)
            End If
        End Using

        ' Drawn after the edge lines, so the frame covers their end pixels; Width-1 and Height-1
        ' keep the one-pixel outline inside the client area.
        If _borderStyle = BorderFlags.SingleThin Then
            Using pen As New Pen(_borderColor)
                g.DrawRectangle(pen, 0, 0, area.Width - 1, area.Height - 1)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' The texts treat & as a mnemonic prefix, as a Label does, so "&&" shows as "&".
    ''' </summary>
    Private Shared ReadOnly TextFormat As New StringFormat With {.HotkeyPrefix = Drawing.Text.HotkeyPrefix.Hide}

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        If _image IsNot Nothing Then g.DrawImage(_image, _imageOffset.X, _imageOffset.Y, _image.Width, _image.Height)

        Dim textLeft As Integer = _titleBodyOffset.X
        ' Clamped to at least 1, with a 6-pixel right margin, so the body rectangle never gets a
        ' negative width when TitleBodyOffset.X is large.
        Dim textWidth As Integer = Math.Max(1, Me.ClientSize.Width - textLeft - 6)
        If Not String.IsNullOrEmpty(_title) Then
            Using brush As New SolidBrush(_titleColor)
                ' The title is drawn at a point with no layout width, so it never wraps.
                g.DrawString(_title, _titleFont, brush, textLeft, _titleBodyOffset.Y, TextFormat)
            End Using
        End If
        If Not String.IsNullOrEmpty(_body) Then
            ' The body starts one title-font line lower even when Title is empty. Example: with
            ' offset Y 10 and a title font height of 19, the body top is 31.
            Dim bodyTop As Integer = _titleBodyOffset.Y + _titleFont.Height + 2
            Using brush As New SolidBrush(_textColor)
                ' The body wraps within textWidth and is clipped at the bottom of the client area.
                g.DrawString(_body, Me.Font, brush,
                             New RectangleF(textLeft, bodyTop, textWidth, Math.Max(1, Me.ClientSize.Height - bodyTop)), TextFormat)
            End Using
        End If
        ' The base call comes last, so Paint event handlers draw over the image and the texts.
        MyBase.OnPaint(e)
    End Sub

#End Region

End Class
