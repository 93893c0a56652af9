Namespace Forms.Controls

    ''' <summary>
    ''' A busy indicator: a row of segments over BackColor in which one block of lit segments
    ''' (ForeColor) runs along the unlit ones (InactiveSegmentColor) while started.
    ''' </summary>
    Public Class MetroBusy
        Inherits Control

        ''' <summary>
        ''' ForwardBounce runs the block to the end and back again.
        ''' </summary>
        Public Enum Directions
            ForwardBounce
        End Enum

        ''' <summary>
        ''' Horizontal lays the segments out from left to right.
        ''' </summary>
        Public Enum Styles
            Horizontal
        End Enum

        Private Const SEGMENT_GAP As Integer = 2
        Private Const LIT_SEGMENTS As Integer = 3

        Private WithEvents _timer As New Timer() With {.Interval = 60}
        Private _position As Integer
        Private _step As Integer = 1

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property Direction As Directions = Directions.ForwardBounce
        Public Property Style As Styles = Styles.Horizontal

        Private _inactiveSegmentColor As Color = SystemColors.Control
        Public Property InactiveSegmentColor As Color
            Get
                Return _inactiveSegmentColor
            End Get
            Set(value As Color)
                _inactiveSegmentColor = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Starts the animation from the first segment; with show, the indicator is made visible.
        ''' </summary>
        Public Sub Start(show As Boolean)
            _position = 0
            _step = 1
            If show Then Visible = True
            _timer.Start()
        End Sub

        ''' <summary>
        ''' Stops the animation; with hide, the indicator is hidden.
        ''' </summary>
        Public Sub [Stop](hide As Boolean)
            _timer.Stop()
            If hide Then Visible = False
            Invalidate()
        End Sub

        Private ReadOnly Property SegmentCount As Integer
            Get
                Return Math.Max(1, (Width + SEGMENT_GAP) \ (Height + SEGMENT_GAP))
            End Get
        End Property

        Private Sub Timer_Tick(sender As Object, e As EventArgs) Handles _timer.Tick
            Dim last As Integer = Math.Max(0, SegmentCount - LIT_SEGMENTS)
            If _position + _step > last OrElse _position + _step < 0 Then _step = -_step
            _position = Math.Min(last, Math.Max(0, _position + _step))
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            e.Graphics.Clear(BackColor)
            Using lit As New SolidBrush(ForeColor), unlit As New SolidBrush(_inactiveSegmentColor)
                For i As Integer = 0 To SegmentCount - 1
                    Dim isLit As Boolean = _timer.Enabled AndAlso i >= _position AndAlso i < _position + LIT_SEGMENTS
                    e.Graphics.FillRectangle(If(isLit, lit, unlit), i * (Height + SEGMENT_GAP), 0, Height, Height)
                Next
            End Using
            MyBase.OnPaint(e)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _timer.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
