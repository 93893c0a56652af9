' Draws tab headers from the active theme. The base class paints the background, and then each
' tab's caption is drawn into the rectangle the base reports for it. The selected tab uses the
' theme's control-text colour and every other tab uses the accent colour.
Namespace Forms.Controls
Public Class MetroTabControl
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or _
                         ControlStyles.ResizeRedraw Or _
                         ControlStyles.UserPaint Or _
                         ControlStyles.AllPaintingInWmPaint Or _
                         ControlStyles.SupportsTransparentBackColor, True)


    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)

        ' The background goes first and the captions second; reversing the order would paint over
        ' the text.
        MyBase.OnPaintBackground(e)
        PaintForeground(e)
    End Sub

    Private Sub PaintForeground(e As PaintEventArgs)

        ' With no pages the loop body never runs, and only the background shows.
        For index As Integer = 0 To Me.TabPages.Count - 1
            DrawTab(index, e.Graphics)
        Next
    End Sub

    Private Sub DrawTab(index As Integer, g As Graphics)
        Dim tab As TabPage = Me.TabPages(index)
        Dim area As Rectangle = MyBase.GetTabRect(index)
        If Me.SelectedIndex = index Then
            ' Me.BackColor is passed as the text background, so the caption area is filled with
            ' the control's back colour behind the text.
            TextRenderer.DrawText(g, tab.Text, MetroBackend.ActiveTheme.Fonts.Caption, area, MetroBackend.ActiveTheme.Colors.ControlText, Me.BackColor)
        Else
            TextRenderer.DrawText(g, tab.Text, MetroBackend.ActiveTheme.Fonts.Caption, area, MetroBackend.ActiveTheme.Colors.Accent, Me.BackColor)
        End If

    End Sub

    Private Sub MetroTabControl_DrawItem(sender As Object, e As DrawItemEventArgs) Handles Me.DrawItem
        Console.WriteLine(e.State.ToString)

    End Sub

End Class
End Namespace
