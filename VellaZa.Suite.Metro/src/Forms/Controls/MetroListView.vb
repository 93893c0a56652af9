' Owner-drawn vertical list: items are kept in a private list, stacked top to bottom by
' RecalculateLayout and painted as filled rectangles with text, shifted by the auto-scroll offset.
' BeginUpdate stops painting; EndUpdate turns it back on, recomputes layout and repaints, so bulk
' changes belong between the two. Each item owns a SolidBrush for its back colour, which the list
' disposes when the item is removed or cleared. Adding an item does not lay it out, so its
' DisplayRectangle stays empty until RecalculateLayout runs.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Forms.Controls

    Public Class MetroListView
        Inherits UserControl

        Private _items As List(Of MetroListViewItem)
        Private _isFrozen As Boolean

        Sub New()
            InitializeComponent()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
            _items = New List(Of MetroListViewItem)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            ' While frozen nothing at all is painted, not even the background.
            If _isFrozen Then Return

            e.Graphics.Clear(BackColor)
            ' AutoScrollPosition is zero or negative when scrolled, so translating by it moves
            ' content up and left; PreserveGraphicsTranslateTransform below makes TextRenderer
            ' honour the same shift.
            e.Graphics.TranslateTransform(AutoScrollPosition.X, AutoScrollPosition.Y)

            For Each item As MetroListViewItem In _items
                e.Graphics.FillRectangle(item._backColorBrush, item.DisplayRectangle)
                If item.Text.IsNotEmpty Then
                    TextRenderer.DrawText(e.Graphics, item.Text, Font, item._displayRectangle, item.ForeColor, TextFormatFlags.PreserveGraphicsTranslateTransform)
                End If
            Next

            MyBase.OnPaint(e)
        End Sub

        <Category(""), Description(""), Browsable(True)>
        Public ReadOnly Property Items() As ReadOnlyCollection(Of MetroListViewItem)
            Get
                ' Callers get a read-only view, so the list itself changes only through AddItem,
                ' RemoveItem and ClearItems, though item properties stay settable.
                Return _items.AsReadOnly
            End Get
        End Property

        Public ReadOnly Property IsFrozen() As Boolean
            Get
                Return _isFrozen
            End Get
        End Property

        Public Sub BeginUpdate()
            _isFrozen = True
        End Sub

        Public Sub EndUpdate()
            _isFrozen = False
            RecalculateLayout()
            Invalidate()
        End Sub

        Public Function AddItem(text As String) As Integer
            _items.Add(New MetroListViewItem(text))
            ' Returns the count after adding, one more than the new item's index: the first item
            ' added returns 1.
            Return _items.Count
        End Function

        Public Function RemoveItem(item As MetroListViewItem) As Boolean
            Dim removed As Boolean = _items.Remove(item)
            ' Disposes the brush only of an item that was actually in the list.
            If removed Then item._backColorBrush.Dispose()
            Return removed
        End Function

        Public Sub ClearItems()
            For Each item As MetroListViewItem In _items
                item._backColorBrush.Dispose()
            Next
            _items.Clear()
        End Sub

        ''' <summary>
        ''' Each rectangle is one pixel narrower than the control and one pixel shorter than its
        ''' item's height, and y advances by that reduced height. For example, two items of height
        ''' 14 get y = 0 and y = 13, each 13 high. AutoScrollMinSize then becomes Width by 26, so
        ''' the scrollbars cover the whole stack.
        ''' </summary>
        Public Sub RecalculateLayout()
            Dim y As Integer
            For Each item As MetroListViewItem In _items
                item._displayRectangle = New Rectangle(0, y, Width - 1, item.Height - 1)
                Console.WriteLine(item._displayRectangle.ToString)
                y += item._displayRectangle.Height
            Next
            AutoScrollMinSize = New Size(Width, y)
        End Sub

        Public Class MetroListViewItem

            Private _text As String = ""

            Private _backColor As Color = Color.Transparent
            ''' <summary>
            ''' Protected Friend so the owning list can paint with it and dispose it; replaced
            ''' whenever BackColor is set.
            ''' </summary>
            Protected Friend _backColorBrush As SolidBrush = New SolidBrush(Color.Transparent)
            ''' <summary>
            ''' Read from the active theme when the item is constructed, so later theme changes
            ''' leave existing items unchanged.
            ''' </summary>
            Private _foreColor As Color = MetroBackend.ActiveTheme.Colors.AccentDark
            Private _height As Integer = 14
            Protected Friend _displayRectangle As Rectangle

            Sub New(text As String)
                _text = text
            End Sub

            <Category(""), DefaultValue(""), Description(""), Browsable(True)>
            Public Property Text() As String
                Get
                    Return _text
                End Get
                Set(value As String)
                    _text = value
                End Set
            End Property

            <Category(""), Description(""), Browsable(True)>
            Public Property BackColor() As Color
                Get
                    Return _backColor
                End Get
                Set(value As Color)
                    _backColor = value
                    ' The previous brush is disposed before the new one is made, so repeated
                    ' colour changes do not pile up brushes.
                    _backColorBrush.Dispose()
                    _backColorBrush = New SolidBrush(_backColor)
                End Set
            End Property

            <Category(""), Description(""), Browsable(True)>
            Public Property ForeColor() As Color
                Get
                    Return _foreColor
                End Get
                Set(value As Color)
                    _foreColor = value
                End Set
            End Property

            <Category(""), DefaultValue(24), Description(""), Browsable(True)>
            Public Property Height() As Integer
                Get
                    Return _height
                End Get
                Set(value As Integer)
                    ' A new height takes effect only at the next RecalculateLayout.
                    _height = value
                End Set
            End Property

            <Category(""), DefaultValue(GetType(Rectangle), "0,0,0,0"), Description(""), Browsable(True)>
            Public Property DisplayRectangle() As Rectangle
                Get
                    Return _displayRectangle
                End Get
                Set(value As Rectangle)
                    _displayRectangle = value
                End Set
            End Property
        End Class
    End Class

End Namespace
