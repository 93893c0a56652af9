' Computes the top-left point that places a rectangle inside a container at a given
' ContentAlignment. Only the two sizes are used, so the point is relative to the container's own
' origin and ignores its X and Y.
Imports System.Drawing.Drawing2D
Imports System.Drawing

Namespace Utility
Friend Class Maths

    ''' <summary>
    ''' TopLeft, and any value not listed, returns (0, 0). The halves use floating division, and the
    ''' assignment to Int32 rounds half to even: a container 101 wide with a rectangle 20 wide gives
    ''' 50.5 minus 10, which is 40.5, rounded to 40.
    ''' </summary>
    Friend Shared Function GetPosition(ByVal containerRectangle As Rectangle, ByVal rectangle As Rectangle, ByVal position As ContentAlignment) As Point
        Dim x As Int32
        Dim y As Int32
        Select Case position
            Case ContentAlignment.TopLeft
            Case ContentAlignment.TopCenter
                x = containerRectangle.Width / 2 - rectangle.Width / 2
            Case ContentAlignment.TopRight
                x = containerRectangle.Width - rectangle.Width
            Case ContentAlignment.MiddleLeft
                y = containerRectangle.Height / 2 - rectangle.Height / 2
            Case ContentAlignment.MiddleCenter
                x = containerRectangle.Width / 2 - rectangle.Width / 2
                y = containerRectangle.Height / 2 - rectangle.Height / 2
            Case ContentAlignment.MiddleRight
                x = containerRectangle.Width - rectangle.Width
                y = containerRectangle.Height / 2 - rectangle.Height / 2
            Case ContentAlignment.BottomLeft
                ' Bottom alignments add 1: a container 50 high with a rectangle 10 high gives y
                ' 41, so the rectangle covers rows 41 to 50.
                y = containerRectangle.Height - rectangle.Height + 1
            Case ContentAlignment.BottomCenter
                x = containerRectangle.Width / 2 - rectangle.Width / 2
                y = containerRectangle.Height - rectangle.Height + 1
            Case ContentAlignment.BottomRight
                x = containerRectangle.Width - rectangle.Width
                y = containerRectangle.Height - rectangle.Height + 1
        End Select
        Return New Point(x, y)
    End Function

End Class
End Namespace
