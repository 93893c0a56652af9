''' <summary>
''' A label whose text, when taller than the control, scrolls upwards without end; the top and
''' bottom edges fade out into StartFadeOutColor and EndFadeOutColor.
''' </summary>
Public Class ScrollLabel
    Inherits Control

    ''' <summary>
    ''' At 50 ms the timer ticks about 20 times a second, and each tick moves the text one pixel,
    ''' which gives about 20 pixels a second.
    ''' </summary>
    Private WithEvents _timer As New Timer With {.Interval = 50}
    ''' <summary>
    ''' Pixels the text has scrolled up. It is reset to 0 when the text changes and set negative
    ''' when the text must re-enter from below.
    ''' </summary>
    Private _offset As Integer
    Private _startFadeOutColor As Color = SystemColors.Control
    Private _endFadeOutColor As Color = SystemColors.Control

    Public Sub New()
        ' All painting happens in OnPaint, and it is double-buffered so the repaint every 50 ms
        ' does not flicker. ResizeRedraw is needed because a new width changes how the text wraps.
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or
                    ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
    End Sub

    ''' <summary>Colour the text fades into at the top edge.</summary>
    Public Property StartFadeOutColor As Color
        Get
            Return _startFadeOutColor
        End Get
        Set(value As Color)
            _startFadeOutColor = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>Colour the text fades into at the bottom edge.</summary>
    Public Property EndFadeOutColor As Color
        Get
            Return _endFadeOutColor
        End Get
        Set(value As Color)
            _endFadeOutColor = value
            Me.Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnHandleCreated(e As EventArgs)
        MyBase.OnHandleCreated(e)
        ' The timer runs only when the control is visible and has a handle. The next handler
        ' applies the same rule when visibility changes.
        _timer.Enabled = Me.Visible
    End Sub

    Protected Overrides Sub OnVisibleChanged(e As EventArgs)
        MyBase.OnVisibleChanged(e)
        _timer.Enabled = Me.Visible AndAlso Me.IsHandleCreated
    End Sub

    Protected Overrides Sub OnTextChanged(e As EventArgs)
        MyBase.OnTextChanged(e)
        ' New text starts again from the top.
        _offset = 0
        Me.Invalidate()
    End Sub

    Private Sub Timer_Tick(sender As Object, e As EventArgs) Handles _timer.Tick
        ' The offset also grows while the text fits. In that case OnPaint ignores it and keeps the
        ' text at 0.
        _offset += 1
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        g.Clear(Me.BackColor)
        If Me.Width <= 0 OrElse Me.Height <= 0 Then Exit Sub

        ' The measure uses the control width as the wrap width, so the height matches how
        ' DrawString wraps the same text.
        Dim textHeight As Integer = CInt(Math.Ceiling(g.MeasureString(Me.Text, Me.Font, Me.Width).Height))
        Dim top As Integer = 0
        If textHeight > Me.Height Then
            ' Starts at the top; once the text has left the view it comes in again from below.
            If textHeight - _offset < 0 Then _offset = -Me.Height
            top = -_offset
        End If
        Using brush As New SolidBrush(Me.ForeColor)
            g.DrawString(Me.Text, Me.Font, brush, New RectangleF(0, top, Me.Width, textHeight))
        End Using

        ' The fade band is a quarter of the height, limited to between 1 and 20 pixels. Heights of
        ' 40, 200 and 3 give 10, 20 and 1.
        Dim fade As Integer = Math.Max(1, Math.Min(20, Me.Height \ 4))
        Using topBrush As New LinearGradientBrush(New Rectangle(0, 0, Me.Width, fade),
                                                  _startFadeOutColor, Color.FromArgb(0, _startFadeOutColor), LinearGradientMode.Vertical)
            g.FillRectangle(topBrush, 0, 0, Me.Width, fade)
        End Using
        Using bottomBrush As New LinearGradientBrush(New Rectangle(0, Me.Height - fade, Me.Width, fade),
                                                     Color.FromArgb(0, _endFadeOutColor), _endFadeOutColor, LinearGradientMode.Vertical)
            g.FillRectangle(bottomBrush, 0, Me.Height - fade, Me.Width, fade)
        End Using
        ' Called after the custom drawing, so Paint event handlers draw on top of the text and
        ' fades.
        MyBase.OnPaint(e)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Disposing the timer with the control stops ticks that would invalidate a disposed
        ' control.
        If disposing Then _timer.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class
