' Draws a flat, theme-coloured separator bar. The constructor registers a subscription with
' MetroBackend, and every theme property change then sets the background to the accent colour and
' repaints.
Imports System.ComponentModel
Namespace Forms.Controls
Public Class MetroSeparator
    Inherits MetroBaseControl

    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum Modes
        Normal
        Contrast
        Light
        LightLight
        Dark
        DarkDark
    End Enum

    Private Sub Subscription_PropertyChanged(ByVal e As MetroBackend.PropertyChangedEventArgs) Handles Subscription.PropertyChanged

        BackColor = MetroBackend.ActiveTheme.Colors.Accent
        Invalidate()

    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        ' Only the clip rectangle is filled, so a partial invalidation repaints just that strip.
        e.Graphics.FillRectangle(_foreThemeBrush, e.ClipRectangle)
        MyBase.OnPaint(e)
    End Sub


    Public Sub New()
        InitializeComponent()
        ' SupportsTransparentBackColor has to be set before BackColor is made transparent below,
        ' because WinForms rejects a transparent BackColor without it.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or
                 ControlStyles.OptimizedDoubleBuffer Or
                 ControlStyles.UserPaint Or
                 ControlStyles.ResizeRedraw Or
                 ControlStyles.SupportsTransparentBackColor Or
                  ControlStyles.ContainerControl, True)

        Subscription = New MetroBackend.Subscription(Me)
        MetroBackend.AddSubscription(Subscription)
        BackColor = Color.Transparent
        ForeTheme = Themes.AccentedColors.Accent
    End Sub

End Class
End Namespace
