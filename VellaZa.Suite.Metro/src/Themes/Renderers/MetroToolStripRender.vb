' Customizes the Windows Forms professional tool strip renderer, which draws with a
' MetroColorTable. Most overrides only forward to the base renderer. The others skip the hover
' background on disabled menu items and buttons, paint a white band beside the image margin, draw
' an accent line over menu separators, and clear the panel backgrounds to flat colors.
' SetMenuColorProperties is a separate helper that callers invoke on their own strips to give
' menus the window background color.
Namespace Themes.Renderers

    Public Class MetroToolStripRender : Inherits ToolStripProfessionalRenderer

        Private accentBrush As SolidBrush

        Public Sub New(Optional ByVal roundEdges As Boolean = False)

            ' The color table goes to the base class, so every forwarded override draws with
            ' MetroColorTable's colors.
            MyBase.New(New MetroColorTable())
            Me.RoundedEdges = roundEdges

            ' This must follow MyBase.New, because ColorTable only returns the table once the base
            ' constructor has stored it.
            Me.accentBrush = New SolidBrush(Me.ColorTable.MenuItemSelected)

        End Sub

        ''' <summary>
        ''' Takes any mix of objects and ignores types other than the three checked. For drop-down
        ''' and split buttons, only their direct DropDownItems are recolored, so nested submenus
        ''' keep their own BackColor.
        ''' </summary>
        Public Sub SetMenuColorProperties(ParamArray strips As Object())

            'Set ToolStripMenuItem background color to the window color
            For Each strip As Object In strips

                If TypeOf strip Is ContextMenuStrip Then
                    DirectCast(strip, ContextMenuStrip).BackColor = SystemColors.Window
                ElseIf TypeOf strip Is ToolStripDropDownButton Then

                    ' Items that are neither menu items nor separators, such as text boxes or
                    ' combo boxes, keep their color.
                    For Each item As Object In DirectCast(strip, ToolStripDropDownButton).DropDownItems

                        If TypeOf item Is ToolStripMenuItem Then
                            DirectCast(item, ToolStripMenuItem).BackColor = SystemColors.Window
                        End If
                        If TypeOf item Is ToolStripSeparator Then
                            DirectCast(item, ToolStripSeparator).BackColor = SystemColors.Window
                        End If

                    Next

                ElseIf TypeOf strip Is ToolStripSplitButton Then

                    For Each item As Object In DirectCast(strip, ToolStripSplitButton).DropDownItems

                        If TypeOf item Is ToolStripMenuItem Then
                            DirectCast(item, ToolStripMenuItem).BackColor = SystemColors.Window
                        End If

                        If TypeOf item Is ToolStripSeparator Then
                            DirectCast(item, ToolStripSeparator).BackColor = SystemColors.Window
                        End If

                    Next

                End If

            Next

        End Sub

        ''' <summary>
        ''' This and several overrides below only call the base renderer, so those parts look
        ''' exactly as the color table makes them.
        ''' </summary>
        Protected Overrides Sub OnRenderToolStripStatusLabelBackground(ByVal e As ToolStripItemRenderEventArgs)

            MyBase.OnRenderToolStripStatusLabelBackground(e)

        End Sub

        Protected Overrides Sub OnRenderMenuItemBackground(ByVal e As ToolStripItemRenderEventArgs)

            ' Disabled menu items get no background painted at all, so they show no highlight when
            ' hovered.
            If (e.Item.Enabled) Then

                MyBase.OnRenderMenuItemBackground(e)

            End If

        End Sub


        Protected Overrides Sub OnRenderButtonBackground(ByVal e As ToolStripItemRenderEventArgs)

            If (e.Item.Enabled) Then

                MyBase.OnRenderButtonBackground(e)

            End If

        End Sub

        Protected Overrides Sub OnRenderSplitButtonBackground(ByVal e As ToolStripItemRenderEventArgs)

            MyBase.OnRenderSplitButtonBackground(e)

        End Sub

        Protected Overrides Sub OnRenderItemBackground(ByVal e As ToolStripItemRenderEventArgs)

            MyBase.OnRenderItemBackground(e)

        End Sub

        Protected Overrides Sub OnRenderImageMargin(ByVal e As ToolStripRenderEventArgs)

            ' Fills from the right edge of the image margin to the strip's right edge, over the
            ' full height. For example, with a strip 200 wide and a margin 24 wide, the rectangle
            ' is x 24, width 176. The base margin is drawn afterwards.
            e.Graphics.FillRectangle(Brushes.White, New Rectangle(e.AffectedBounds.Width, 0, e.ToolStrip.Width - e.AffectedBounds.Width, e.ToolStrip.Height))
            MyBase.OnRenderImageMargin(e)

        End Sub

        Protected Overrides Sub OnRenderSeparator(ByVal e As ToolStripSeparatorRenderEventArgs)

            ' Only context menus and drop-down menus get the accent line. It runs along y 0 across
            ' the strip's width, and the base separator is then drawn on top of it.
            If TypeOf e.ToolStrip Is ContextMenuStrip OrElse TypeOf e.ToolStrip Is ToolStripDropDownMenu Then

                'ColorizeSeparator
                e.Graphics.DrawLine(ActiveTheme.Pens.AccentLight, 0, 0, e.ToolStrip.Width, 0)

            End If

            MyBase.OnRenderSeparator(e)

        End Sub

        Protected Overrides Sub OnRenderToolStripBorder(ByVal e As ToolStripRenderEventArgs)

            MyBase.OnRenderToolStripBorder(e)

        End Sub

        Protected Overrides Sub OnRenderGrip(ByVal e As ToolStripGripRenderEventArgs)

            MyBase.OnRenderGrip(e)

        End Sub

        Protected Overrides Sub OnRenderToolStripPanelBackground(ByVal e As ToolStripPanelRenderEventArgs)

            ' The whole drawing surface is cleared to pink before the base renderer paints the
            ' panel.
            e.Graphics.Clear(Color.Pink)
            MyBase.OnRenderToolStripPanelBackground(e)

        End Sub

        Protected Overrides Sub OnRenderStatusStripSizingGrip(ByVal e As ToolStripRenderEventArgs)

            MyBase.OnRenderStatusStripSizingGrip(e)

        End Sub

        Protected Overrides Sub OnRenderLabelBackground(ByVal e As ToolStripItemRenderEventArgs)

            MyBase.OnRenderLabelBackground(e)

        End Sub

        Protected Overrides Sub OnRenderToolStripContentPanelBackground(ByVal e As ToolStripContentPanelRenderEventArgs)

            ' Same approach as the panel background, but the content panel is cleared to gray
            ' first.
            e.Graphics.Clear(Color.Gray)
            MyBase.OnRenderToolStripContentPanelBackground(e)

        End Sub

        Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)

            MyBase.OnRenderToolStripBackground(e)

        End Sub

        Protected Overrides Sub OnRenderDropDownButtonBackground(ByVal e As ToolStripItemRenderEventArgs)
            MyBase.OnRenderDropDownButtonBackground(e)

        End Sub

    End Class

End Namespace
