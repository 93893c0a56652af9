''' <summary>
''' A horizontal separator line: System draws an etched line in the system colours, Custom a
''' single line in SeparatorCustomColor.
''' </summary>
Public Class Separator
    Inherits Control

    Public Enum Styles
        System = 0
        Custom = 1
    End Enum

    Private _style As Styles = Styles.System
    Private _customColor As Color = SystemColors.ActiveCaption

    Public Sub New()
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or
                    ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or
                    ControlStyles.SupportsTransparentBackColor, True)
        ' The separator cannot take focus by Tab or by click.
        Me.SetStyle(ControlStyles.Selectable, False)
        ' The default height of 2 gives the System style one row for each of its two lines.
        Me.Size = New Size(150, 2)
    End Sub

    ''' <summary>
    ''' The DefaultValue matches the field initialiser, so the designer does not serialise the
    ''' default.
    ''' </summary>
    <DefaultValue(GetType(Styles), "System")>
    Public Property SeparatorStyle As Styles
        Get
            Return _style
        End Get
        Set(value As Styles)
            _style = value
            Me.Invalidate()
        End Set
    End Property

    <DefaultValue(GetType(Color), "ActiveCaption")>
    Public Property SeparatorCustomColor As Color
        Get
            Return _customColor
        End Get
        Set(value As Color)
            _customColor = value
            Me.Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        If _style = Styles.Custom Then
            Using pen As New Pen(_customColor)
                ' Custom draws only row 0 and leaves row 1 as background.
                e.Graphics.DrawLine(pen, 0, 0, Me.Width, 0)
            End Using
        Else
            ' The dark line at row 0 over the light line at row 1 gives the etched look. Below a
            ' height of 2, the second line is clipped.
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, 0, Me.Width, 0)
            e.Graphics.DrawLine(SystemPens.ControlLightLight, 0, 1, Me.Width, 1)
        End If
        ' Called after the line is drawn, so Paint event handlers draw over it.
        MyBase.OnPaint(e)
    End Sub

End Class
