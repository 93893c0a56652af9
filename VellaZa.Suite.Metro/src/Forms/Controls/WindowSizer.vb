Imports System.Runtime.InteropServices
Imports System.ComponentModel

Namespace Forms.Controls
''' <summary>
''' Invisible User Control that can be placed onto your forms to provide a sizing grip
''' in the bottom right corner of the form. Designed for use on borderless forms.
''' </summary>
<DefaultProperty("SizingDirection"), DefaultEvent("MouseDown")> _
Public Class WindowSizer
    Inherits UserControl

    Private gripBitmap As Bitmap
    Private Const WM_NCLBUTTONDOWN As Integer = &HA1

#Region "PInvoke functions"
    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function SendMessage(hWnd As IntPtr, Msg As Integer, wParam As IntPtr, lParam As IntPtr) As IntPtr
    End Function
    <DllImport("user32.dll")>
    Private Shared Function ReleaseCapture() As Boolean
    End Function
#End Region

    ''' <summary>
    ''' When ShowSizingGrip is true the sizing grip bitmap will be drawn
    ''' </summary>
    Private _showSizingGrip As Boolean = True

    ''' <summary>
    ''' The direction when locating the native border
    ''' </summary>
    Private _sizingDirection As SizingDirections = SizingDirections.None

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MyBase.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.UserPaint, True)
        'dispose of previous grip image (should not need to do this, but leaving it in for safety)
        If Me.gripBitmap IsNot Nothing Then
            Me.gripBitmap.Dispose()
        End If
        ' The grip is rendered once into a 16 by 16 bitmap here and reused on every paint.
        Me.gripBitmap = New Bitmap(16, 16)
        ' Without visual styles (classic theme, or Mono) the grip is drawn by ControlPaint instead.
        Dim rend As System.Windows.Forms.VisualStyles.VisualStyleRenderer = If(System.Windows.Forms.VisualStyles.VisualStyleRenderer.IsSupported, New System.Windows.Forms.VisualStyles.VisualStyleRenderer(System.Windows.Forms.VisualStyles.VisualStyleElement.Status.Gripper.Normal), Nothing)
        Using g As Graphics = Graphics.FromImage(gripBitmap)
            If rend Is Nothing Then ControlPaint.DrawSizeGrip(g, Color.Transparent, 0, 0, gripBitmap.Width, gripBitmap.Height) Else _
            rend.DrawBackground(g, New Rectangle(0, 0, gripBitmap.Width, gripBitmap.Height))
        End Using
    End Sub

#Region "Public enums"

    ''' <summary>
    ''' Each value is sent unchanged as the hit-test code of WM_NCLBUTTONDOWN, so the numbers must
    ''' stay equal to the Win32 HT* codes; None is 0, which starts no resize.
    ''' </summary>
    Public Enum SizingDirections As Integer
        None = 0
        Bottom = 15
        BottomLeft = 16
        BottomRight = 17
        Left = 10
        Right = 11
        Top = 12
        TopLeft = 13
        TopRight = 14
    End Enum

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' When ShowSizingGrip is true the sizing grip bitmap will be drawn
    ''' </summary>
    <Category(""), Description(""), Browsable(True), DefaultValue(True)> _
    Public Property ShowSizingGrip As Boolean
        Get
            Return _showSizingGrip
        End Get
        Set(value As Boolean)
            _showSizingGrip = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The direction when locating the native border
    ''' </summary>
    <Category(""), Description(""), Browsable(True), DefaultValue(GetType(SizingDirections), "None")> _
    Public Property SizingDirection As SizingDirections
        Get
            Return _sizingDirection
        End Get
        Set(value As SizingDirections)
            _sizingDirection = value
            ' The cursor follows the direction, so opposite corners share a diagonal cursor.
            Select Case _sizingDirection
                Case SizingDirections.Bottom
                    Me.Cursor = Cursors.SizeNS
                Case SizingDirections.BottomLeft
                    Me.Cursor = Cursors.SizeNESW
                Case SizingDirections.BottomRight
                    Me.Cursor = Cursors.SizeNWSE
                Case SizingDirections.Left
                    Me.Cursor = Cursors.SizeWE
                Case SizingDirections.Right
                    Me.Cursor = Cursors.SizeWE
                Case SizingDirections.Top
                    Me.Cursor = Cursors.SizeNS
                Case SizingDirections.TopLeft
                    Me.Cursor = Cursors.SizeNWSE
                Case SizingDirections.TopRight
                    Me.Cursor = Cursors.SizeNESW
                Case Else
                    Me.Cursor = Cursors.Default
            End Select
            ' Repaint, because whether the grip is drawn depends on the direction.
            Me.Invalidate()
        End Set
    End Property

#End Region

#Region "Protected methods"

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Only the bottom-right corner shows the grip, drawn at the control's top-left.
        If Me._showSizingGrip AndAlso Me._sizingDirection = SizingDirections.BottomRight Then
            e.Graphics.DrawImage(gripBitmap, 0, 0, gripBitmap.Width, gripBitmap.Height)
        End If
        MyBase.OnPaint(e)
    End Sub

#End Region

    Private Sub WindowSizer_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        ' Only the left button starts a resize; other buttons are ignored.
        If e.Button <> System.Windows.Forms.MouseButtons.Left OrElse Environment.OSVersion.Platform <> PlatformID.Win32NT Then Exit Sub

        ' The control holds the mouse capture after the button press; it is released first so the
        ' form can take over the drag.
        ReleaseCapture()
        ' Passing the direction as wParam makes Windows handle the drag as if the form's own
        ' border had been pressed. This requires the control to sit on a form, since FindForm is
        ' dereferenced directly.
        SendMessage(Me.FindForm().Handle, WM_NCLBUTTONDOWN, New IntPtr(CInt(Me._sizingDirection)), IntPtr.Zero)
    End Sub

End Class

End Namespace
