''' <summary>
''' A panel painted with a plain vertical gradient from the light control colour down to its
''' BackColor.
''' </summary>
Public Class SimpleGradientPanel
    Inherits Panel

    Public Sub New()
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or
                    ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
    End Sub

    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
        If Me.ClientRectangle.Width <= 0 OrElse Me.ClientRectangle.Height <= 0 Then Exit Sub
        Using brush As New LinearGradientBrush(Me.ClientRectangle, SystemColors.ControlLightLight, Me.BackColor, LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(brush, Me.ClientRectangle)
        End Using
    End Sub

End Class
