' Holds the native rectangle and non-client sizing structures that are copied to and from
' unmanaged memory. RECT stores four absolute edges. Its Width, Height, Location and Size
' properties are computed from or written back into those edges, and it converts implicitly to and
' from System.Drawing.Rectangle. NCCalcSize_Params groups three RECTs and a window-position
' pointer. A caller reads it from a pointer, adjusts the rectangles and then writes it back to the
' same pointer.
Namespace Utility.Win32
Friend Class Structures
    Public Structure RECT
        Public Sub New(ByVal left As Integer, ByVal top As Integer, ByVal right As Integer, ByVal bottom As Integer)
            _left = left
            _top = top
            _right = right
            _bottom = bottom
        End Sub

        Public Sub New(ByVal rectangle As Rectangle)
            Me.New(rectangle.Left, rectangle.Top, rectangle.Right, rectangle.Bottom)
        End Sub

        ''' <summary>
        ''' Marshal uses the declaration order left, top, right, bottom as the memory layout. Width
        ''' and height are not stored but derived from these edges.
        ''' </summary>
        Private _left, _top, _right, _bottom As Integer

        Public Property X() As Integer
            Get
                Return _left
            End Get
            Set(ByVal value As Integer)
                ' Moves the whole rectangle while keeping its width. For example, with left 10 and
                ' right 50, setting X to 20 gives right 50 - 10 + 20 = 60 and left 20, so the
                ' width stays 40.
                _right = _right - _left + value
                _left = value
            End Set
        End Property

        Public Property Y() As Integer
            Get
                Return _top
            End Get
            Set(ByVal value As Integer)
                ' Shifts bottom by the same amount as top so the height is kept, just as X does
                ' horizontally.
                _bottom = _bottom - _top + value
                _top = value
            End Set
        End Property

        Public Property Left() As Integer
            Get
                Return _left
            End Get
            Set(ByVal value As Integer)
                ' Unlike X, this moves only the left edge, so the width changes. With left 10 and
                ' right 50, setting Left to 20 leaves a width of 30.
                _left = value
            End Set
        End Property

        Public Property Top() As Integer
            Get
                Return _top
            End Get
            Set(ByVal value As Integer)
                _top = value
            End Set
        End Property

        Public Property Right() As Integer
            Get
                Return _right
            End Get
            Set(ByVal value As Integer)
                _right = value
            End Set
        End Property

        Public Property Bottom() As Integer
            Get
                Return _bottom
            End Get
            Set(ByVal value As Integer)
                _bottom = value
            End Set
        End Property

        Public Property Height() As Integer
            Get
                Return _bottom - _top
            End Get
            Set(ByVal value As Integer)
                ' Keeps top fixed and moves bottom, so a negative value puts bottom above top.
                _bottom = value + _top
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return _right - _left
            End Get
            Set(ByVal value As Integer)
                _right = value + _left
            End Set
        End Property

        Public Property Location() As Point
            Get
                Return New Point(Left, Top)
            End Get
            Set(ByVal value As Point)
                ' Right and bottom are computed before _left and _top are overwritten because they
                ' need the old origin. Reversing the order would leave the size unchanged only by
                ' chance.
                _right = _right - _left + value.X
                _bottom = _bottom - _top + value.Y
                _left = value.X
                _top = value.Y
            End Set
        End Property

        Public Property Size() As Size
            Get
                Return New Size(Width, Height)
            End Get
            Set(ByVal value As Size)
                ' Keeps the top-left corner anchored and moves only the right and bottom edges.
                _right = value.Width + _left
                _bottom = value.Height + _top
            End Set
        End Property

        Public Shared Widening Operator CType(ByVal Rectangle As RECT) As Rectangle
            ' Rectangle takes x, y, width and height, so the edges are turned back into a size
            ' here.
            Return New Rectangle(Rectangle.Left, Rectangle.Top, Rectangle.Width, Rectangle.Height)
        End Operator

        Public Shared Widening Operator CType(ByVal Rectangle As Rectangle) As RECT
            Return New RECT(Rectangle.Left, Rectangle.Top, Rectangle.Right, Rectangle.Bottom)
        End Operator

        Public Shared Operator =(ByVal Rectangle1 As RECT, ByVal Rectangle2 As RECT) As Boolean
            Return Rectangle1.Equals(Rectangle2)
        End Operator

        Public Shared Operator <>(ByVal Rectangle1 As RECT, ByVal Rectangle2 As RECT) As Boolean
            Return Not Rectangle1.Equals(Rectangle2)
        End Operator

        Public Overrides Function ToString() As String
            Return "{Left: " & _left & "; " & "Top: " & _top & "; Right: " & _right & "; Bottom: " & _bottom & "}"
        End Function

        Public Overloads Function Equals(ByVal Rectangle As RECT) As Boolean
            Return _
                Rectangle.Left = _left AndAlso _
                Rectangle.Top = _top AndAlso _
                Rectangle.Right = _right AndAlso _
                Rectangle.Bottom = _bottom
        End Function

        Public Overrides Function Equals(ByVal [Object] As Object) As Boolean
            If TypeOf [Object] Is RECT Then
                ' A boxed Rectangle is first converted to edges. For example, a Rectangle at (10,
                ' 20) sized 30 by 40 equals RECT(10, 20, 40, 60).
                Return Equals(CType([Object], RECT))
            ElseIf TypeOf [Object] Is Rectangle Then
                Return Equals(New RECT(CType([Object], Rectangle)))
            Else
                Return False
            End If
        End Function
    End Structure

    Friend Structure NCCalcSize_Params
        Public RectTarget As RECT
        Public RectSource As RECT
        Public RectClient As RECT
        Public PWindowPos As IntPtr

        Friend Sub ReadPointer(ByVal Pointer As IntPtr)
            ' PtrToStructure builds a separate managed copy, and its fields are then copied onto
            ' this instance. The caller must therefore call this on a variable, not on a temporary
            ' copy.
            Dim Struct As NCCalcSize_Params = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(Pointer,
                                                                                                               GetType( _
                                                                                                                   NCCalcSize_Params)),
                                                         NCCalcSize_Params)

            RectTarget = Struct.RectTarget
            RectSource = Struct.RectSource
            RectClient = Struct.RectClient
            PWindowPos = Struct.PWindowPos
        End Sub

        Friend Sub WritePointer(ByVal Pointer As IntPtr)
            ' With False, the contents already at the target are overwritten without first being
            ' freed.
            System.Runtime.InteropServices.Marshal.StructureToPtr(Me, Pointer, False)
        End Sub

        Public Overloads Function ToString() As String
            Return RectTarget.ToString
        End Function
    End Structure
End Class
End Namespace
