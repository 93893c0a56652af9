' Draws a shape into an off-screen bitmap the size of the control and copies that bitmap to the
' screen on each paint. OnPaint rebuilds the bitmap whenever it is missing or its size no longer
' matches. Shape and BackColor changes rebuild it at once and request a repaint. The bitmap is
' released when the control is disposed.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Imports VellaZa.Suite.Metro.Themes

Namespace Forms.Controls
    Public Class MetroShape
        Inherits MetroBaseControl

        Private backBuffer As Bitmap
        Private backBufferWidth As Integer
        Private backBufferHeight As Integer
        Private _shape As Shapes = MetroShape.Shapes.Line

        Public Sub New()
            MyBase.New
            InitializeComponent()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
            AddHandler Me.Disposed, Sub(s, ev) If backBuffer IsNot Nothing Then backBuffer.Dispose()

        End Sub

        <Category("Appearance"), DefaultValue(GetType(Shapes), "Line"), Description("The type of shape to be drawn."), Browsable(True)>
        Public Property Shape() As Shapes
            Get
                Return _shape
            End Get
            Set(value As Shapes)
                _shape = value
                ' A Bitmap cannot have a zero width or height, so size-dependent work waits until
                ' the control has a visible area.
                If Width > 0 AndAlso Height > 0 Then
                    RecreateBackBuffer(True)
                End If
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)

            If Width > 0 AndAlso Height > 0 AndAlso (backBuffer Is Nothing OrElse backBufferWidth <> Width OrElse backBufferHeight <> Height) Then
                ' Called without invalidateAfter, so rebuilding during a paint does not queue
                ' another paint.
                RecreateBackBuffer()
            End If
            If backBuffer IsNot Nothing Then
                e.Graphics.DrawImage(backBuffer, 0, 0, Width, Height)
            End If
        End Sub

        Protected Overrides Sub OnBackColorChanged(e As System.EventArgs)
            MyBase.OnBackColorChanged(e)
            ' Before the first paint there is no bitmap yet; the new colour is picked up when
            ' OnPaint creates it.
            If Width > 0 AndAlso Height > 0 AndAlso backBuffer IsNot Nothing Then
                RecreateBackBuffer(True)
            End If
        End Sub

        Private Sub RecreateBackBuffer(Optional invalidateAfter As Boolean = False)
            ' The bitmap is reallocated only when missing or resized, and otherwise redrawn in
            ' place. Or evaluates all three tests, which is harmless because each test only
            ' compares integers or a reference.
            If backBuffer Is Nothing Or backBufferWidth <> Width Or backBufferHeight <> Height Then
                backBufferWidth = Me.Width
                backBufferHeight = Me.Height
                If backBuffer IsNot Nothing Then backBuffer.Dispose()
                backBuffer = New Bitmap(backBufferWidth, backBufferHeight, Imaging.PixelFormat.Format32bppPArgb)
            End If
            Select Case _shape
                Case Shapes.Line
                    Recreate_Line()
                ' None, like any other value besides Line, just fills the bitmap with BackColor.
                Case Else
                    Using g As Graphics = Graphics.FromImage(backBuffer)
                        g.Clear(BackColor)
                    End Using
            End Select

            If invalidateAfter Then Me.Invalidate()
        End Sub

        Private Sub Recreate_Line()
            Using g As Graphics = Graphics.FromImage(backBuffer)
                g.Clear(BackColor)
                ' Draws a diagonal from the top-left to the bottom-right corner with a fixed
                ' orange pen rather than a theme colour.
                g.DrawLine(Pens.Orange, 0, 0, Width, Height)
            End Using
        End Sub


        <EditorBrowsable(EditorBrowsableState.Advanced)>
        Public Enum Shapes
            None
            Line
        End Enum
    End Class
End Namespace
