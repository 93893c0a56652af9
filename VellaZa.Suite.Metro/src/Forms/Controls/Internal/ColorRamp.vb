' Precomputes a fixed sequence of colors between two endpoints and steps through it on a Windows
' Forms timer, raising ColorChanging once per tick. CreateRamp paints a horizontal linear gradient
' into a one-pixel-high bitmap as wide as Steps and reads each pixel back into Ramp, optionally
' also building one SolidBrush per color in RampBrushes. StartAnimation rebuilds the ramp and
' enables the timer; each tick moves RampIndex one place in the chosen Direction and reports the
' new color, and the timer turns itself off once the end of the ramp is reached. StartColor and
' EndColor must be set to real colors before any rebuild, since CreateRamp rejects Color.Empty.
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Diagnostics
Imports System.Xml.Serialization

Namespace Forms.Controls.Internal
    <DefaultProperty("EndColor"), DefaultEvent("ColorChanging"), ToolboxBitmap(GetType(ColorRamp), "ColorRamp.bmp")> Friend Class ColorRamp : Inherits Component
        ' Fields
        Private components As IContainer
        ''' <summary>
        ''' Created disabled with a 16 ms interval, about 60 ticks a second; as a Windows Forms
        ''' timer its Tick handler runs on the UI thread, so ColorChanging handlers can touch
        ''' controls directly.
        ''' </summary>
        Private WithEvents tmrAnimation As Timer

        ' Events
        Public Event ColorChanging(sender As Object, e As ColorChangedEventArgs)

        ' Methods
        <DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
        End Sub

        ' Constructor
        Public Sub New(container As IContainer)
            ' Runs the parameterless constructor first, which calls InitializeComponent;
            ' registering with the container lets the form's designer code dispose this component
            ' along with the form.
            MyClass.New()
            If (Not (container) Is Nothing) Then
                container.Add(Me)
            End If
            Me._ramp = New List(Of Color)()
            Me.tmrAnimation = New Timer() With {.Interval = 16, .Enabled = False}
        End Sub

        <DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.InitializeComponent()
            Me._ramp = New List(Of Color)()
            Me.tmrAnimation = New Timer() With {.Interval = 16, .Enabled = False}
        End Sub

        ''' <summary>
        ''' Validates and builds the ramp immediately, so it is usable without calling CreateRamp;
        ''' InitializeComponent is not run here, leaving components as Nothing, which Dispose allows
        ''' for.
        ''' </summary>
        Public Sub New(startColor As Color, endColor As Color, steps As Integer)
            MyBase.New()
            Me._ramp = New List(Of Color)()
            Me.tmrAnimation = New Timer() With {.Interval = 16, .Enabled = False}
            If startColor.Equals(Color.Empty) Then
                Throw New ArgumentException("startColor must equal a color and not Color.Empty.", "startColor")
            End If
            If endColor.Equals(Color.Empty) Then
                Throw New ArgumentException("endColor must equal a color and not Color.Empty.", "endColor")
            End If
            If (steps <= 0) Then
                Throw New ArgumentException("Steps must be a positive integer.", "steps")
            End If
            Me.StartColor = startColor
            Me.EndColor = endColor
            Me.Steps = steps
            Me.CreateRamp()
        End Sub


        ''' <summary>
        ''' The live list owned by this component: CreateRamp clears it in place when the step count
        ''' is unchanged and replaces it with a new list otherwise, so a caller holding a reference
        ''' may see it emptied or left stale.
        ''' </summary>
        <Browsable(False), Category(""), DefaultValue(GetType(List(Of Color)), Nothing), Description("")> Public ReadOnly Property Ramp() As List(Of Color)
            Get
                Return Me._ramp
            End Get
        End Property

        ''' <summary>
        ''' Stays Nothing until CreateRamp runs with CreateRampBrushes set; its brushes are disposed
        ''' on every rebuild and in Dispose, so callers must not keep or dispose them.
        ''' </summary>
        <Browsable(True), Category(""), DefaultValue(GetType(List(Of SolidBrush)), Nothing), Description("")> Public ReadOnly Property RampBrushes() As List(Of SolidBrush)
            Get
                Return Me._rampBrushes
            End Get
        End Property

        ''' <summary>
        ''' Position of the most recently reported color; CreateRamp resets it to the starting end
        ''' for the current Direction, 0 for Forwards or Count - 1 for Backwards.
        ''' </summary>
        <Browsable(False), Category(""), DefaultValue(0), Description("")> Public ReadOnly Property RampIndex() As Integer
            Get
                Return Me._rampIndex
            End Get
        End Property

        ''' <summary>
        ''' Read only by CreateRamp and the tick handler, so changing it does not create or remove
        ''' brushes until the next rebuild.
        ''' </summary>
        <Browsable(True), Category(""), DefaultValue(False), Description("")> Public Property CreateRampBrushes() As Boolean
            Get
                Return Me._createRampBrushes
            End Get
            Set(value As Boolean)
                Me._createRampBrushes = value
            End Set
        End Property

        ''' <summary>
        ''' Cleared into the bitmap before the gradient is drawn, so it only shows in the ramp where
        ''' StartColor or EndColor is partly transparent and blends beneath them.
        ''' </summary>
        <Browsable(True), Category("Appearance"), DefaultValue(GetType(Color), "Transparent"), Description("")> Public Property BackColor() As Color
            Get
                Return Me._backColor
            End Get
            Set(value As Color)
                Me._backColor = value
            End Set
        End Property

        <Browsable(True), Category("Appearance"), DefaultValue(GetType(Color), "Empty"), Description("")> Public Property StartColor() As Color
            Get
                Return Me._startColor
            End Get
            Set(value As Color)
                Me._startColor = value
            End Set
        End Property

        <Browsable(True), Category("Appearance"), DefaultValue(GetType(Color), "Empty"), Description("")> Public Property EndColor() As Color
            Get
                Return Me._endColor
            End Get
            Set(value As Color)
                Me._endColor = value
            End Set
        End Property

        <Browsable(True), Category(""), DefaultValue(GetType(Directions), "Forwards"), Description("")> Public Property Direction() As Directions
            Get
                Return Me._direction
            End Get
            Set(value As Directions)
                Me._direction = value
            End Set
        End Property

        ''' <summary>
        ''' Also the bitmap width in pixels; setting it does not rebuild the ramp, and a value of
        ''' zero or less is rejected only when CreateRamp next runs.
        ''' </summary>
        <Browsable(True), Category(""), DefaultValue(32), Description("Gets or sets the number of steps, or individual colours, of the ramp. Default is 32.")> Public Property Steps() As Integer
            Get
                Return Me._steps
            End Get
            Set(value As Integer)
                Me._steps = value
            End Set
        End Property


        Public Property AnimationInterval() As Integer
            Get
                Return Me.tmrAnimation.Interval

            End Get
            Set(value As Integer)
                ' Zero or negative intervals are rejected here, before they reach the timer.
                If (value <= 0) Then
                    Throw New ArgumentException("AnimationInterval must be a positive integer.", "AnimationInterval")
                Else
                    Me.tmrAnimation.Interval = value

                End If
            End Set
        End Property

        Public ReadOnly Property IsAnimating() As Boolean
            Get
                Return Me.tmrAnimation.Enabled
            End Get
        End Property

        ' Methods
        Public Sub CreateRamp()
            ' Stops any running animation; the timer stays off after the rebuild unless the caller
            ' re-enables it, as StartAnimation does.
            Me.tmrAnimation.Enabled = False
            If Me._startColor.Equals(Color.Empty) Then
                Throw New ArgumentException("StartColor must equal a color and not Color.Empty.", "StartColor")
            End If
            If Me._endColor.Equals(Color.Empty) Then
                Throw New ArgumentException("EndColor must equal a color and not Color.Empty.", "EndColor")
            End If
            If (Me._steps <= 0) Then
                Throw New ArgumentException("Steps must be a positive integer.", "Steps")
            End If
            ' Old brushes are disposed on every rebuild, even when CreateRampBrushes is now False;
            ' the emptied list object is kept and reused.
            If (Not (Me._rampBrushes) Is Nothing) Then
                For Each oldBrush As SolidBrush In Me._rampBrushes
                    oldBrush.Dispose()
                Next
                Me._rampBrushes.Clear()
            End If
            ' A step count change allocates fresh lists at the new capacity; otherwise the
            ' existing color list is cleared and reused, and a brush list is only created when
            ' brushes are requested and none exists yet.
            If ((Me._ramp Is Nothing) OrElse (Me._ramp.Count <> Me._steps)) Then
                Me._ramp = New List(Of Color)(Me._steps)
                If Me._createRampBrushes Then
                    Me._rampBrushes = New List(Of SolidBrush)(Me._steps)
                End If
            Else
                Me._ramp.Clear()
                If (Me._createRampBrushes AndAlso (Me._rampBrushes Is Nothing)) Then
                    Me._rampBrushes = New List(Of SolidBrush)(Me._steps)
                End If
            End If
            ' Example: with Steps = 4 the bitmap is 4 by 1 pixels, the gradient spans x = 0 to 4,
            ' and pixels 0 to 3 become the four ramp colors, starting near StartColor and ending
            ' near EndColor.
            Using bmp As Bitmap = New Bitmap(Me._steps, 1, Imaging.PixelFormat.Format32bppPArgb)
                Dim rampColor As Color
                ' The gradient rectangle matches the bitmap exactly, so one full color change
                ' spans the width and each pixel column samples an evenly spaced point along it.
                Using brsh As LinearGradientBrush = New LinearGradientBrush(New RectangleF(0.0!, 0.0!, Me.Steps, bmp.Height), Me.StartColor, Me.EndColor, LinearGradientMode.Horizontal)
                    Using g As Graphics = Graphics.FromImage(bmp)
                        g.Clear(Me._backColor)
                        g.FillRectangle(brsh, 0, 0, Me._steps, bmp.Height)
                    End Using
                End Using
                ' Reading pixels back, rather than interpolating by hand, makes the ramp match
                ' what GDI+ draws for the same gradient over the same background.
                For index As Integer = 0 To Me.Steps - 1
                    rampColor = bmp.GetPixel(index, 0)
                    Me.Ramp.Add(rampColor)
                    If Me._createRampBrushes Then
                        Me.RampBrushes.Add(New SolidBrush(rampColor))
                    End If
                Next
            End Using
            ' The first tick moves away from this position before raising, so the color at the
            ' starting index is never reported by the animation.
            Me._rampIndex = If(Me._direction = Directions.Backwards, (Me._ramp.Count - 1), 0)
        End Sub

        ''' <summary>
        ''' Stopping first keeps the timer off while the colors change; if either color is
        ''' Color.Empty, CreateRamp throws and the animation stays stopped.
        ''' </summary>
        Public Sub StartAnimation(startColor As Color, endColor As Color)
            Me.StopAnimation()
            Me.StartColor = startColor
            Me.EndColor = endColor
            Me.StartAnimation()
        End Sub

        ''' <summary>
        ''' Rebuilds from the current StartColor, EndColor, Steps and Direction each time, so the
        ''' animation restarts from the beginning of the ramp.
        ''' </summary>
        Public Sub StartAnimation()
            Me.CreateRamp()
            Me.tmrAnimation.Enabled = True
        End Sub

        Public Sub StopAnimation()
            Me.tmrAnimation.Enabled = False
        End Sub

        Public Sub FinishAnimation()
            ' Jumps almost to the end so the next tick finishes. Forwards with 32 colors sets
            ' index 30; the next tick raises color 31 with IsCompleted True and the tick after
            ' stops the timer. Backwards sets 0, so the next tick stops without raising a final
            ' event. It does not restart a stopped animation.
            Me._rampIndex = If(Me._direction = Directions.Forwards, (Me._ramp.Count - 2), 0)
        End Sub

        Private Sub tmrAnimation_Tick(sender As Object, e As System.EventArgs) Handles tmrAnimation.Tick

            ' The end is checked before stepping, so the tick after the last reported color is the
            ' one that disables the timer, and it raises no event.
            If (Me._direction = Directions.Forwards) Then
                If (Me._rampIndex >= (Me._ramp.Count - 1)) Then
                    Me.tmrAnimation.Enabled = False
                    Return
                End If
                Me._rampIndex += 1
            Else
                If (Me._rampIndex = 0) Then
                    Me.tmrAnimation.Enabled = False
                    Return
                End If
                Me._rampIndex -= 1
            End If
            ' Example, forwards with 32 colors: ticks raise indices 1 through 31, and IsCompleted
            ' is True only for index 31. Brush is Nothing unless brushes are enabled and the brush
            ' list matches the ramp's length, which fails when CreateRampBrushes was switched on
            ' after the last rebuild.
            RaiseEvent ColorChanging(Me, New ColorChangedEventArgs(Me.Ramp(Me._rampIndex), If(((Me._createRampBrushes AndAlso (Not Me._rampBrushes Is Nothing)) AndAlso (Me._rampBrushes.Count = Me._ramp.Count)), Me.RampBrushes(Me._rampIndex), Nothing), Me._direction, Me._rampIndex, Me.Ramp.Count, If(Me._direction = Directions.Forwards, (Me._rampIndex >= (Me._ramp.Count - 1)), (Me._rampIndex = 0))))

        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            Try
                ' The timer is stopped first so no later tick reads the cleared ramp or the
                ' disposed brushes.
                Me.tmrAnimation.Enabled = False
                If (Not Me._ramp Is Nothing) Then
                    Me._ramp.Clear()
                End If
                If ((Not Me._rampBrushes Is Nothing) AndAlso (Me._rampBrushes.Count > 0)) Then
                    For Each brsh As SolidBrush In Me._rampBrushes
                        brsh.Dispose()
                    Next
                    Me._rampBrushes.Clear()
                End If
                ' components is only disposed on explicit disposal, and is Nothing when the
                ' three-argument constructor was used.
                If (disposing AndAlso (Not Me.components Is Nothing)) Then
                    Me.components.Dispose()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        ' Fields
        Private _ramp As List(Of Color)
        Private _rampBrushes As List(Of SolidBrush)
        Private _rampIndex As Integer
        Private _createRampBrushes As Boolean
        Private _backColor As Color = Color.Transparent
        Private _startColor As Color = Color.Empty
        Private _endColor As Color = Color.Empty
        Private _direction As Directions = Directions.Forwards
        Private _steps As Integer = 32

        ' Nested Types
        <EditorBrowsable(EditorBrowsableState.Advanced)> Public Class ColorChangedEventArgs : Inherits EventArgs
            ' Constructor
            Public Sub New(color As Color, brush As SolidBrush, direction As Directions, rampIndex As Integer, rampTotal As Integer, isCompleted As Boolean)
                ' Color is a value copy taken at the tick; RampTotal is the ramp length at that
                ' moment, so RampIndex against RampTotal gives progress, such as 16 of 32.
                Me._color = color
                Me._brush = brush
                Me._direction = direction
                Me._rampIndex = rampIndex
                Me._rampTotal = rampTotal
                Me._isCompleted = isCompleted
            End Sub


            ' Properties
            Public ReadOnly Property Color() As Color
                Get
                    Return Me._color
                End Get
            End Property

            ''' <summary>
            ''' This is the same instance as the element in RampBrushes, not a copy. ColorRamp
            ''' disposes it when CreateRamp rebuilds the ramp and in its own Dispose.
            ''' </summary>
            <Browsable(True), Category(""), DefaultValue(GetType(SolidBrush), Nothing), Description("")> Public ReadOnly Property Brush() As SolidBrush
                Get
                    Return Me._brush
                End Get
            End Property

            Public ReadOnly Property Direction() As Directions
                Get
                    Return Me._direction
                End Get
            End Property

            Public ReadOnly Property RampIndex() As Integer
                Get
                    Return Me._rampIndex
                End Get
            End Property

            Public ReadOnly Property RampTotal() As Integer
                Get
                    Return Me._rampTotal
                End Get
            End Property

            ''' <summary>
            ''' True only on the event reporting the final color for the direction: the last index
            ''' when Forwards, index 0 when Backwards.
            ''' </summary>
            Public ReadOnly Property IsCompleted() As Boolean
                Get
                    Return Me._isCompleted
                End Get
            End Property


            ' Fields
            Private _color As Color = Color.Empty
            Private _brush As SolidBrush
            Private _direction As Directions = Directions.Forwards
            Private _rampIndex As Integer
            Private _rampTotal As Integer
            Private _isCompleted As Boolean
        End Class

        ''' <summary>
        ''' Forwards is 0, so it is the value of any unassigned Directions field; the XmlType
        ''' attribute fixes the name used when the type is XML-serialized.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Advanced), XmlType("ColorRamp.Directions")> Public Enum Directions
            ' Fields
            Backwards = 1
            Forwards = 0
        End Enum

    End Class
End Namespace
