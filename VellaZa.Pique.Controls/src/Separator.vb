' Draws a thin separator line across a control that is part of a class also holding its designer
' setup. The Paint handler reads the alignment, style and colour fields and draws either a
' two-tone line, a single system-coloured line or nothing. It then adds a border rectangle when
' BorderStyle is FixedSingle. Every property setter calls Invalidate, so a change shows on the
' next paint.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports System.Drawing.Design


''' <summary>
''' The separator control.
''' </summary>
<System.Drawing.ToolboxBitmapAttribute(GetType(Separator), "Separator.bmp")> _
Friend Class Separator

    Public Enum AlignmentFlag
        Horizontal
        Vertical
    End Enum


    Public Enum StyleFlag
        Automatic
        Standard
        WindowsXP
    End Enum

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' User painting with double buffering avoids flicker, and ResizeRedraw repaints the whole
        ' control on resize, so the line keeps spanning the new size.
        SetStyle(ControlStyles.UserPaint Or _
            ControlStyles.AllPaintingInWmPaint Or _
            ControlStyles.DoubleBuffer Or _
            ControlStyles.SupportsTransparentBackColor Or _
            ControlStyles.ResizeRedraw, True)
        ' Not selectable, so the separator never takes focus or a tab stop.
        SetStyle(ControlStyles.Selectable, False)
        UpdateStyles()

        'Add any initialization after the InitializeComponent call
    End Sub


    <CategoryAttribute(""), _
    BrowsableAttribute(True), _
    DefaultValueAttribute(GetType(System.Drawing.Color), _
    "DarkGray"), _
    DescriptionAttribute("")> _
    Public Property DarkColor() As Color
        Get
            Return _darkColor
        End Get
        Set(ByVal Value As Color)
            _darkColor = Value
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' The initial value matches the DefaultValueAttribute, so the designer does not write it out
    ''' unless it is changed.
    ''' </summary>
    Private _darkColor As Color = Color.DarkGray

    <CategoryAttribute(""), _
    BrowsableAttribute(True), _
    DefaultValueAttribute(GetType(System.Drawing.Color), _
    "White"), _
    DescriptionAttribute("")> _
    Public Property LightColor() As Color
        Get
            Return _lightColor
        End Get
        Set(ByVal Value As Color)
            _lightColor = Value
            Me.Invalidate()
        End Set
    End Property
    Private _lightColor As Color = Color.White

    Private Sub Seperator_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Any value other than Horizontal takes the vertical branch.
        If _Alignment = AlignmentFlag.Horizontal Then
            Select Case _seperatorStyle
                Case StyleFlag.Standard
                    Using darkPen As New Pen(_darkColor)
                        ' The dark line sits on row 0 and the light line on row 1. Running from -1
                        ' to Width + 1 spans the full width, and the part outside the control is
                        ' clipped.
                        e.Graphics.DrawLine(darkPen, -1, 0, Me.Width + 1, 0)
                    End Using
                    Using lightPen As New Pen(_lightColor)
                        e.Graphics.DrawLine(lightPen, -1, 1, Me.Width + 1, 1)
                    End Using
                Case StyleFlag.WindowsXP
                    ' A SystemPens pen belongs to the system and is not wrapped in Using, because
                    ' disposing it throws.
                    e.Graphics.DrawLine(System.Drawing.SystemPens.ActiveBorder, -1, 0, Me.Width + 1, 0)
                ' Automatic draws no line, so only the optional border appears.
                Case StyleFlag.Automatic
            End Select

        Else
            Select Case _seperatorStyle
                Case StyleFlag.Standard
                    Using darkPen As New Pen(_darkColor)
                        ' Vertical mode mirrors the horizontal case: dark on column 0, light on
                        ' column 1, full height.
                        e.Graphics.DrawLine(darkPen, 0, 0, 0, Me.Height)
                    End Using
                    Using lightPen As New Pen(_lightColor)
                        e.Graphics.DrawLine(lightPen, 1, 0, 1, Me.Height)
                    End Using
                Case StyleFlag.WindowsXP
                    e.Graphics.DrawLine(System.Drawing.SystemPens.ActiveBorder, 0, 0, 0, Me.Height)
                Case StyleFlag.Automatic
            End Select
        End If

        ' The border is drawn last, so it covers the line's first pixels.
        If (Me.BorderStyle = BorderStyle.FixedSingle) Then
            Using borderPen As New Pen(_borderColor)
                ' DrawRectangle covers width + 1 pixels, so Width - 1 keeps the right and bottom
                ' edges visible. For example, width 100 gives x from 0 to 99.
                e.Graphics.DrawRectangle(borderPen, 0, 0, Me.Width - 1, Me.Height - 1)
            End Using
        End If

    End Sub

    'Alignment
    Public Property Alignment() As AlignmentFlag
        Get
            Return _Alignment
        End Get
        Set(ByVal Value As AlignmentFlag)
            _Alignment = Value
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' With no initializer, this starts as Horizontal, the enum's first value.
    ''' </summary>
    Private _Alignment As AlignmentFlag

    Public Property SeperatorStyle() As StyleFlag
        Get
            Return _seperatorStyle
        End Get
        Set(ByVal Value As StyleFlag)
            _seperatorStyle = Value
            Invalidate()
        End Set
    End Property
    Private _seperatorStyle As StyleFlag = StyleFlag.Standard


    <CategoryAttribute(""), _
    BrowsableAttribute(True), _
    DefaultValueAttribute(GetType(System.Drawing.Color), _
    "Black"), _
    DescriptionAttribute("")> _
    Public Property BorderColor() As Color
        Get
            Return _borderColor
        End Get
        Set(ByVal Value As Color)
            _borderColor = Value
            Me.Invalidate()
        End Set
    End Property
    Private _borderColor As Color = Color.Black

End Class
