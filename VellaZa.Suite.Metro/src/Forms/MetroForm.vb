Imports System.ComponentModel
Imports VellaZa.Suite.Metro.Forms.Controls
Imports VellaZa.Suite.Metro.Themes

Namespace Forms

    ''' <summary>
    ''' Borderless window drawn in the active theme: a one pixel border and the caption in the
    ''' accent while the window is active (grey while not), caption buttons in the top right corner,
    ''' an optional watermark image, drag areas that move the window and, when Sizable, a sizing grip
    ''' in the bottom right corner. Child controls follow the window's activity through
    ''' WindowActivityChanged.
    ''' </summary>
    Public Class MetroForm
        Inherits Form

        Public Class WindowActivityChangedEventArgs
            Inherits EventArgs

            Private ReadOnly _isActive As Boolean
            Public Sub New(isActive As Boolean)
                _isActive = isActive
            End Sub

            Public ReadOnly Property IsActive As Boolean
                Get
                    Return _isActive
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Normal captions are drawn in Header3, dialog captions in the smaller Caption font.
        ''' </summary>
        Public Enum FormStyles
            Normal
            Dialog
        End Enum

        ''' <summary>
        ''' Raised whenever the window gains or loses activation; the sender is the form.
        ''' </summary>
        Public Event WindowActivityChanged(sender As Object, e As WindowActivityChangedEventArgs)

        Private ReadOnly _windowButtons As New WindowButtons()
        Private ReadOnly _sizer As New WindowSizer() With {.Size = New Size(16, 16), .SizingDirection = WindowSizer.SizingDirections.BottomRight}
        Private ReadOnly _draggers As New List(Of Control)
        ' Off Windows there is no system move loop: a timer moves or sizes the window after the mouse
        ' until the left button is released.
        Private WithEvents _trackTimer As New Timer() With {.Interval = 15}
        Private _trackResize As Boolean
        Private _trackGrab As Size

        Public Sub New()
            FormBorderStyle = FormBorderStyle.None
            BackColor = Color.White
            ' The font the dialogs were laid out in (their AutoScaleDimensions of 7 x 15).
            Font = New Font("Segoe UI", 9.0F)
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
            Controls.Add(_windowButtons)
            Controls.Add(_sizer)
            AddHandler _sizer.MouseDown, AddressOf Sizer_MouseDown
            AddFormDragger(Me)
        End Sub

#Region " Properties "

        Private _isActive As Boolean
        <Browsable(False)>
        Public ReadOnly Property IsActive As Boolean
            Get
                Return _isActive
            End Get
        End Property

        Private _formStyle As FormStyles = FormStyles.Normal
        <Category("Appearance"), DefaultValue(GetType(FormStyles), "Normal")>
        Public Property FormStyle As FormStyles
            Get
                Return _formStyle
            End Get
            Set(value As FormStyles)
                _formStyle = value
                Invalidate()
            End Set
        End Property

        Private _sizable As Boolean = True
        <Category("Behavior"), DefaultValue(True)>
        Public Property Sizable As Boolean
            Get
                Return _sizable
            End Get
            Set(value As Boolean)
                _sizable = value
                _sizer.Visible = value
            End Set
        End Property

        Private _textLeftEdge As Integer = 5
        <Category("Appearance"), DefaultValue(5)>
        Public Property TextLeftEdge As Integer
            Get
                Return _textLeftEdge
            End Get
            Set(value As Integer)
                _textLeftEdge = value
                Invalidate()
            End Set
        End Property

        Private _textTopEdge As Integer = 5
        <Category("Appearance"), DefaultValue(5)>
        Public Property TextTopEdge As Integer
            Get
                Return _textTopEdge
            End Get
            Set(value As Integer)
                _textTopEdge = value
                Invalidate()
            End Set
        End Property

        <Category("Appearance"), DefaultValue(True)>
        Public Property WindowButtonsVisible As Boolean
            Get
                Return _windowButtons.Visible
            End Get
            Set(value As Boolean)
                _windowButtons.Visible = value
            End Set
        End Property

        <Browsable(False)>
        Public ReadOnly Property WindowButtonsCollection As WindowButtons
            Get
                Return _windowButtons
            End Get
        End Property

        Private _watermarkImage As Image
        Private _watermarkImageProcessed As Image
        <Category("Appearance"), DefaultValue(GetType(Image), Nothing)>
        Public Property WatermarkImage As Image
            Get
                Return _watermarkImage
            End Get
            Set(value As Image)
                _watermarkImage = value
                ProcessWatermark()
            End Set
        End Property

        Private _watermarkImageOffset As Point
        <Category("Appearance")>
        Public Property WatermarkImageOffset As Point
            Get
                Return _watermarkImageOffset
            End Get
            Set(value As Point)
                _watermarkImageOffset = value
                Invalidate()
            End Set
        End Property

        Private _watermarkImageContrast As Single = 0.94F
        <Category("Appearance"), DefaultValue(0.94F)>
        Public Property WatermarkImageContrast As Single
            Get
                Return _watermarkImageContrast
            End Get
            Set(value As Single)
                _watermarkImageContrast = value
                ProcessWatermark()
            End Set
        End Property

        Private Sub ProcessWatermark()
            If _watermarkImageProcessed IsNot Nothing Then _watermarkImageProcessed.Dispose()
            _watermarkImageProcessed = Utility.Image.SetBrightness(_watermarkImage, _watermarkImageContrast, 0)
            Invalidate()
        End Sub

#End Region

#Region " Drag areas "

        ''' <summary>
        ''' Pressing the left button on a registered control moves the window. Registering a control
        ''' twice has no further effect.
        ''' </summary>
        Public Sub AddFormDragger(control As Control)
            If control Is Nothing OrElse _draggers.Contains(control) Then Return
            _draggers.Add(control)
            AddHandler control.MouseDown, AddressOf Dragger_MouseDown
        End Sub

        Public Sub RemoveFormDragger(control As Control)
            If Not _draggers.Remove(control) Then Return
            RemoveHandler control.MouseDown, AddressOf Dragger_MouseDown
        End Sub

        Private Sub Dragger_MouseDown(sender As Object, e As MouseEventArgs)
            If e.Button = MouseButtons.Left Then PerformDrag()
        End Sub

        ''' <summary>
        ''' Moves the window with the mouse while the left button is held. Safe to call on every
        ''' mouse move: a move already under way goes on.
        ''' </summary>
        Public Sub PerformDrag()
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                Utility.Forms.PerformDrag(Me)
            ElseIf Not _trackTimer.Enabled Then
                _trackResize = False
                _trackGrab = New Size(MousePosition.X - Left, MousePosition.Y - Top)
                _trackTimer.Start()
            End If
        End Sub

        Private Sub Sizer_MouseDown(sender As Object, e As MouseEventArgs)
            ' On Windows the sizer hands the resize to the system itself.
            If e.Button <> MouseButtons.Left OrElse Environment.OSVersion.Platform = PlatformID.Win32NT Then Return
            _trackResize = True
            _trackGrab = New Size(MousePosition.X - Width, MousePosition.Y - Height)
            _trackTimer.Start()
        End Sub

        Private Sub TrackTimer_Tick(sender As Object, e As EventArgs) Handles _trackTimer.Tick
            If (MouseButtons And MouseButtons.Left) = 0 Then
                _trackTimer.Stop()
            ElseIf _trackResize Then
                Size = New Size(MousePosition.X - _trackGrab.Width, MousePosition.Y - _trackGrab.Height)
            Else
                Location = MousePosition - _trackGrab
            End If
        End Sub

#End Region

        ''' <summary>
        ''' Shows the descendant control of that name and brings it to the front; the control that
        ''' was activated before is hidden.
        ''' </summary>
        Private _activatedControl As Control
        Public Sub ActivateControlByName(name As String)
            Dim found As Control() = Controls.Find(name, True)
            If found.Length = 0 Then Return
            If _activatedControl IsNot Nothing AndAlso _activatedControl IsNot found(0) Then _activatedControl.Visible = False
            _activatedControl = found(0)
            _activatedControl.Visible = True
            _activatedControl.BringToFront()
        End Sub

#Region " Overrides "

        ''' <summary>
        ''' The standard caption buttons are made here, after the designer has set MinimizeBox,
        ''' MaximizeBox and Sizable, and before the Load handlers add their own buttons.
        ''' </summary>
        Protected Overrides Sub OnLoad(e As EventArgs)
            _sizer.Location = New Point(ClientSize.Width - _sizer.Width, ClientSize.Height - _sizer.Height)
            _sizer.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            AddCaptionButton(BaseTheme.BaseFonts.Glyphs.WINDOWBUTTON_CLOSE, Sub() Close())
            If MaximizeBox AndAlso _sizable Then
                AddCaptionButton(BaseTheme.BaseFonts.Glyphs.WINDOWBUTTON_MAXIMIZE, Sub() WindowState = If(WindowState = FormWindowState.Maximized, FormWindowState.Normal, FormWindowState.Maximized))
            End If
            If MinimizeBox Then
                AddCaptionButton(BaseTheme.BaseFonts.Glyphs.WINDOWBUTTON_MINIMIZE, Sub() WindowState = FormWindowState.Minimized)
            End If
            MyBase.OnLoad(e)
        End Sub

        ''' <summary>
        ''' Glyph buttons use the theme's Webdings font. Where that font is missing (the system put
        ''' another in its place) the same glyphs are shown as plain characters.
        ''' </summary>
        Private Sub AddCaptionButton(glyph As String, action As Action)
            Dim glyphFont As Font = MetroBackend.ActiveTheme.Fonts.Glyph
            Dim button As New WindowButtons.Button()
            If glyphFont.Name = glyphFont.OriginalFontName Then
                button.Font = glyphFont
            Else
                glyph = If(glyph = BaseTheme.BaseFonts.Glyphs.WINDOWBUTTON_CLOSE, ChrW(&HD7), If(glyph = BaseTheme.BaseFonts.Glyphs.WINDOWBUTTON_MINIMIZE, "_", ChrW(&H25A1)))
            End If
            button.Width = button.Height + 6
            button.Text = glyph
            AddHandler button.Clicked, Sub() action()
            _windowButtons.Buttons.Add(button)
        End Sub

        Protected Overrides Sub OnActivated(e As EventArgs)
            SetActive(True)
            MyBase.OnActivated(e)
        End Sub

        Protected Overrides Sub OnDeactivate(e As EventArgs)
            SetActive(False)
            MyBase.OnDeactivate(e)
        End Sub

        Private Sub SetActive(active As Boolean)
            If _isActive = active Then Return
            _isActive = active
            Invalidate(True)
            RaiseEvent WindowActivityChanged(Me, New WindowActivityChangedEventArgs(active))
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim theme As BaseTheme = MetroBackend.ActiveTheme
            If _watermarkImageProcessed IsNot Nothing Then
                e.Graphics.DrawImage(_watermarkImageProcessed, _watermarkImageOffset.X, _watermarkImageOffset.Y, _watermarkImageProcessed.Width, _watermarkImageProcessed.Height)
            End If
            Dim captionFont As Font = If(_formStyle = FormStyles.Dialog, theme.Fonts.Caption, theme.Fonts.Header3)
            Dim captionColor As Color = If(_isActive, theme.Colors.Accent, theme.Colors.ControlGreyText)
            TextRenderer.DrawText(e.Graphics, Text, captionFont, New Point(_textLeftEdge, _textTopEdge), captionColor)
            e.Graphics.DrawRectangle(If(_isActive, theme.Pens.Accent, theme.Pens.ControlDark), 0, 0, ClientSize.Width - 1, ClientSize.Height - 1)
        End Sub

#End Region

    End Class

End Namespace
