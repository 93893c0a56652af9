Imports System.Collections.ObjectModel

Namespace Forms.Controls

    ''' <summary>
    ''' The strip of caption buttons in the top right corner of a MetroForm. The first button in
    ''' Buttons is the rightmost; each one added later goes to the left of the others.
    ''' </summary>
    Public Class WindowButtons
        Inherits Control

        ''' <summary>
        ''' The transparent background lets the form's own painting show through the strip. The
        ''' collection keeps a reference to this strip so that it can add, remove and re-place the
        ''' child controls.
        ''' </summary>
        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            BackColor = Color.Transparent
            _buttons = New ButtonCollection(Me)
        End Sub

        Private ReadOnly _buttons As ButtonCollection
        ''' <summary>
        ''' Adding a button here also makes it a child control and re-arranges the strip, and
        ''' removing one reverses both.
        ''' </summary>
        Public ReadOnly Property Buttons As ButtonCollection
            Get
                Return _buttons
            End Get
        End Property

        ''' <summary>
        ''' Places the buttons from right to left and keeps the strip in the top right corner of its
        ''' parent, one pixel inside the border.
        ''' </summary>
        Friend Sub Arrange()
            ' Buttons are laid out from the last index down, so the last one added sits at x = 0.
            ' For example, with widths 46, 30 and 30 at indexes 0, 1 and 2, the placements are 2
            ' at 0, 1 at 30 and 0 at 60, giving a strip 106 wide. Hidden buttons are skipped and
            ' take no space.
            Dim x As Integer = 0
            Dim h As Integer = 0
            For i As Integer = _buttons.Count - 1 To 0 Step -1
                If Not _buttons(i).Visible Then Continue For
                _buttons(i).Location = New Point(x, 0)
                x += _buttons(i).Width
                h = Math.Max(h, _buttons(i).Height)
            Next
            Size = New Size(x, h)
            ' With a parent client width of 800 and x = 106, the strip sits at (693, 1). That
            ' keeps it clear of the one-pixel border MetroForm draws.
            If Parent IsNot Nothing Then Location = New Point(Parent.ClientSize.Width - x - 1, 1)
        End Sub

        Protected Overrides Sub OnParentChanged(e As EventArgs)
            MyBase.OnParentChanged(e)
            ' Arrange runs on every resize of the new parent, so the strip follows the right edge.
            If Parent IsNot Nothing Then AddHandler Parent.Resize, Sub() Arrange()
            Arrange()
        End Sub

        Public Class ButtonCollection
            Inherits Collection(Of Button)

            Private ReadOnly _owner As WindowButtons
            Friend Sub New(owner As WindowButtons)
                _owner = owner
            End Sub

            ''' <summary>
            ''' The base insert runs first, so Arrange already counts the new item when it places
            ''' the buttons.
            ''' </summary>
            Protected Overrides Sub InsertItem(index As Integer, item As Button)
                MyBase.InsertItem(index, item)
                _owner.Controls.Add(item)
                _owner.Arrange()
            End Sub

            ''' <summary>
            ''' The button is read before the base removal so it can still be found by index.
            ''' Arrange runs afterwards, so the remaining buttons close the gap.
            ''' </summary>
            Protected Overrides Sub RemoveItem(index As Integer)
                _owner.Controls.Remove(Me(index))
                MyBase.RemoveItem(index)
                _owner.Arrange()
            End Sub
        End Class

        ''' <summary>
        ''' A caption button: its text on the window, the accent behind it while the mouse is over
        ''' it. A button with no text is drawn as empty space and reacts to nothing.
        ''' </summary>
        Public Class Button
            Inherits Control

            Public Class ClickedEventArgs
                Inherits EventArgs
            End Class

            ''' <summary>
            ''' Raised only when a left press that began on this button is released inside it, and
            ''' only if the button has text.
            ''' </summary>
            Public Event Clicked(sender As Object, e As ClickedEventArgs)

            Private _hovering As Boolean
            Private _pressed As Boolean

            Public Sub New()
                SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.SupportsTransparentBackColor, True)
                BackColor = Color.Transparent
                Font = MetroBackend.ActiveTheme.Fonts.Caption
                ' 8 pixels is also the width kept by a button with no text, as in SpacerButton.
                Size = New Size(8, 24)
            End Sub

            Protected Overrides Sub OnTextChanged(e As EventArgs)
                MyBase.OnTextChanged(e)
                ' A button with text is never narrower than its height. With Height 24 and a
                ' measured text width of 10, Max(24, 18) gives 24. A changed width moves its
                ' neighbours, so the parent strip is re-arranged.
                Width = If(Text.Length = 0, 8, Math.Max(Height, TextRenderer.MeasureText(Text, Font).Width + 8))
                If TypeOf Parent Is WindowButtons Then DirectCast(Parent, WindowButtons).Arrange()
            End Sub

            Protected Overrides Sub OnMouseEnter(e As EventArgs)
                MyBase.OnMouseEnter(e)
                _hovering = True
                Invalidate()
            End Sub

            Protected Overrides Sub OnMouseLeave(e As EventArgs)
                MyBase.OnMouseLeave(e)
                _hovering = False
                ' Leaving also drops the pressed look.
                _pressed = False
                Invalidate()
            End Sub

            Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
                MyBase.OnMouseDown(e)
                If e.Button = MouseButtons.Left Then _pressed = True : Invalidate()
            End Sub

            Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
                MyBase.OnMouseUp(e)
                ' The state is cleared and the repaint requested before Clicked is raised, so the
                ' button does not stay drawn as pressed whatever the handler does.
                Dim wasPressed As Boolean = _pressed
                _pressed = False
                Invalidate()
                If wasPressed AndAlso Text.Length > 0 AndAlso ClientRectangle.Contains(e.Location) Then
                    RaiseEvent Clicked(Me, New ClickedEventArgs)
                End If
            End Sub

            Protected Overrides Sub OnPaint(e As PaintEventArgs)
                MyBase.OnPaint(e)
                ' A button without text paints nothing over its transparent background.
                If Text.Length = 0 Then Return
                Dim theme = MetroBackend.ActiveTheme
                Dim textColor As Color = theme.Colors.ControlText
                ' While hovered, the background is the accent, or the darker accent while pressed.
                ' Otherwise the text turns grey when the owning MetroForm is not active.
                If _hovering Then
                    e.Graphics.FillRectangle(If(_pressed, theme.Brushes.AccentDark, theme.Brushes.Accent), ClientRectangle)
                    textColor = theme.Colors.AccentText
                ElseIf TypeOf FindForm() Is MetroForm AndAlso Not DirectCast(FindForm(), MetroForm).IsActive Then
                    textColor = theme.Colors.ControlGreyText
                End If
                ' NoPrefix draws an ampersand in the text as itself rather than as a mnemonic
                ' marker.
                TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, textColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.NoPrefix)
            End Sub
        End Class

        ''' <summary>
        ''' A caption button showing a word, with a tool tip.
        ''' </summary>
        Public Class TextButton
            Inherits Button

            ''' <summary>
            ''' The tool tip belongs to this button and is disposed with it.
            ''' </summary>
            Private ReadOnly _toolTip As New ToolTip()

            Public Sub New(text As String, toolTip As String)
                Me.Text = text
                _toolTip.SetToolTip(Me, toolTip)
            End Sub

            Protected Overrides Sub Dispose(disposing As Boolean)
                If disposing Then _toolTip.Dispose()
                MyBase.Dispose(disposing)
            End Sub
        End Class

        ''' <summary>
        ''' An empty gap between caption buttons.
        ''' </summary>
        Public Class SpacerButton
            Inherits Button
        End Class

    End Class

End Namespace
