''' <summary>
''' An owner-drawn combo box of items with an image, a grey cue text while nothing is chosen, a
''' drop-down gradient and an optional selection colour.
''' </summary>
Public Class ComboBoxEx
    Inherits ComboBox

    ''' <summary>An entry of the list: its text and image.</summary>
    Public Class ComboBoxExItem
        ''' <summary>
        ''' Stores text and image as given; the image may be Nothing, in which case OnDrawItem draws
        ''' only the text, starting two pixels from the left.
        ''' </summary>
        Public Sub New(text As String, image As Image)
            Me.Text = text
            Me.Image = image
        End Sub

        Public ReadOnly Property Text As String
        Public ReadOnly Property Image As Image

        ''' <summary>
        ''' The base ComboBox displays this text, FindItemIndex matches against it, and OnDrawItem
        ''' draws it.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Me.Text
        End Function
    End Class

    ''' <summary>The items of the list, added with their image.</summary>
    Public Class ItemCollection
        ''' <summary>
        ''' Holds the base control's own ObjectCollection rather than a copy, so Add and Clear
        ''' change the list that the base ComboBox draws and selects from.
        ''' </summary>
        Private ReadOnly _items As ObjectCollection

        Friend Sub New(items As ObjectCollection)
            _items = items
        End Sub

        ''' <summary>
        ''' Returns the new item so the caller can later compare it with
        ''' SelectedItemChangedEventArgs.NewItem.
        ''' </summary>
        Public Function Add(text As String, image As Image) As ComboBoxExItem
            Dim item As New ComboBoxExItem(text, image)
            _items.Add(item)
            Return item
        End Function

        Public Sub Clear()
            _items.Clear()
        End Sub
    End Class

    Public Class SelectedItemChangedEventArgs
        Inherits EventArgs

        Public Sub New(newItem As ComboBoxExItem)
            Me.NewItem = newItem
        End Sub

        ''' <summary>The item now selected, or Nothing when the selection was cleared.</summary>
        Public ReadOnly Property NewItem As ComboBoxExItem
    End Class

    ''' <summary>
    ''' Raised from OnSelectedIndexChanged after the base event, including when SelectedIndex
    ''' becomes -1.
    ''' </summary>
    Public Event SelectedItemChanged(sender As Object, e As SelectedItemChangedEventArgs)

    Private ReadOnly _items As ItemCollection
    Private _cueBanner As String = ""
    Private _dropDownBackStartColor As Color = SystemColors.Window
    Private _dropDownBackEndColor As Color = SystemColors.Window
    ''' <summary>
    ''' Color.Empty means no override; OnDrawItem tests IsEmpty and falls back to
    ''' SystemColors.Highlight.
    ''' </summary>
    Private _highlightOverrideColor As Color = Color.Empty

    Public Sub New()
        ' Built over MyBase.Items because the Items property below shadows the base one; outside
        ' code sees only ItemCollection, while FindItemIndex and OnDrawItem read MyBase.Items
        ' directly.
        _items = New ItemCollection(MyBase.Items)
        ' OwnerDrawFixed makes the base control call OnDrawItem for each list entry, and with
        ' Index -1 for the closed box when nothing is chosen.
        Me.DrawMode = DrawMode.OwnerDrawFixed
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Items As ItemCollection
        Get
            Return _items
        End Get
    End Property

    ''' <summary>Grey text shown while no item is selected.</summary>
    <DefaultValue("")>
    Public Property CueBanner As String
        Get
            Return _cueBanner
        End Get
        Set(value As String)
            _cueBanner = value
            ' Repaints so the cue text appears or changes at once. The drop-down colour setters do
            ' not repaint; their values take effect the next time entries are drawn.
            Me.Invalidate()
        End Set
    End Property

    Public Property DropDownBackStartColor As Color
        Get
            Return _dropDownBackStartColor
        End Get
        Set(value As Color)
            _dropDownBackStartColor = value
        End Set
    End Property

    Public Property DropDownBackEndColor As Color
        Get
            Return _dropDownBackEndColor
        End Get
        Set(value As Color)
            _dropDownBackEndColor = value
        End Set
    End Property

    ''' <summary>Colour of the selected entry; Color.Empty uses the system highlight.</summary>
    Public Property HighlightOverrideColor As Color
        Get
            Return _highlightOverrideColor
        End Get
        Set(value As Color)
            _highlightOverrideColor = value
        End Set
    End Property

    ''' <summary>
    ''' Selects the first item whose text equals text (ignoring case); failing that the one with
    ''' defaultText, and failing both no item.
    ''' </summary>
    Public Sub SelectItemByText(text As String, defaultText As String)
        ' Example: with items Red, Green and Blue, SelectItemByText("purple", "GREEN") finds no
        ' match for the first text and sets index 1. If neither text matches, index stays -1 and
        ' the selection is cleared.
        Dim index As Integer = Me.FindItemIndex(text)
        If index < 0 Then index = Me.FindItemIndex(defaultText)
        Me.SelectedIndex = index
    End Sub

    Private Function FindItemIndex(text As String) As Integer
        ' A linear scan, so among duplicate texts the lowest index wins. It compares ToString, so
        ' plain objects added through MyBase.Items can also match.
        For i As Integer = 0 To MyBase.Items.Count - 1
            If String.Equals(MyBase.Items(i).ToString, text, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

    Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
        MyBase.OnSelectedIndexChanged(e)
        ' TryCast gives Nothing both when nothing is selected and when the selected entry is not a
        ' ComboBoxExItem.
        RaiseEvent SelectedItemChanged(Me, New SelectedItemChangedEventArgs(TryCast(Me.SelectedItem, ComboBoxExItem)))
    End Sub

    Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
        Dim g As Graphics = e.Graphics
        Dim bounds As Rectangle = e.Bounds
        ' An empty rectangle is skipped because LinearGradientBrush throws for a zero width or
        ' height.
        If bounds.Width <= 0 OrElse bounds.Height <= 0 Then Exit Sub

        ' Index -1 is the edit area with no selection: plain BackColor, plus the grey cue text if
        ' one is set.
        If e.Index < 0 Then
            Using back As New SolidBrush(Me.BackColor)
                g.FillRectangle(back, bounds)
            End Using
            If Not String.IsNullOrEmpty(_cueBanner) Then
                DrawText(g, _cueBanner, SystemColors.GrayText, bounds)
            End If
            Exit Sub
        End If

        Dim selected As Boolean = (e.State And DrawItemState.Selected) = DrawItemState.Selected
        Dim textColor As Color = Me.ForeColor
        If selected Then
            Using back As New SolidBrush(If(_highlightOverrideColor.IsEmpty, SystemColors.Highlight, _highlightOverrideColor))
                g.FillRectangle(back, bounds)
            End Using
            textColor = SystemColors.HighlightText
        Else
            ' The gradient spans only this entry's bounds, so every unselected row repeats the
            ' full start-to-end fade from top to bottom.
            Using back As New LinearGradientBrush(bounds, _dropDownBackStartColor, _dropDownBackEndColor, LinearGradientMode.Vertical)
                g.FillRectangle(back, bounds)
            End Using
        End If

        Dim item As Object = MyBase.Items(e.Index)
        Dim textLeft As Integer = bounds.Left + 2
        Dim entry As ComboBoxExItem = TryCast(item, ComboBoxExItem)
        If entry IsNot Nothing AndAlso entry.Image IsNot Nothing Then
            ' The image is drawn square, one pixel inside the row. Example: for a row 18 high it
            ' is drawn 16 by 16 at Left+2, and the text then starts at Left+22.
            Dim side As Integer = bounds.Height - 2
            g.DrawImage(entry.Image, New Rectangle(textLeft, bounds.Top + 1, side, side))
            textLeft += side + 4
        End If
        DrawText(g, item.ToString, textColor, New Rectangle(textLeft, bounds.Top, bounds.Right - textLeft, bounds.Height))
    End Sub

    Private Sub DrawText(g As Graphics, text As String, color As Color, bounds As Rectangle)
        ' NoWrap with ellipsis trimming keeps each entry on one vertically centred line, cut with
        ' "…" when it is too long.
        Using brush As New SolidBrush(color),
              format As New StringFormat(StringFormatFlags.NoWrap) With {
                  .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter}
            g.DrawString(text, Me.Font, brush, bounds, format)
        End Using
    End Sub

End Class
