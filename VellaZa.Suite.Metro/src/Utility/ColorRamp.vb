' Builds a list of colours by painting a horizontal linear gradient from StartColor to EndColor
' into a bitmap Steps pixels wide and one pixel high, then reading each pixel back, with an
' optional SolidBrush per colour. A Windows Forms timer then moves an index through that list by
' one entry per tick, in the chosen Direction, raising ColorChanging with the colour, the matching
' brush, the direction, the index and the count. The timer stops itself at either end of the list.
' CreateRamp must fill the list before animating; StartAnimation calls it when the list is empty,
' and CreateRamp always stops the timer and resets the index to 0.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports System.Drawing.Design
Imports System.Xml.Serialization

Namespace Utility
''' <summary>Class that stores a colour ramp.</summary>
<DefaultProperty("AnimationInterval"), DefaultEvent("ColorChanging")>
Public Class ColorRamp : Implements IDisposable

#Region "Public Events"
    ''' <summary>
    ''' Carries the state of one animation tick; Brush is Nothing unless brushes were built for the
    ''' ramp and their count matches the colour count.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Class ColorChangedEventArgs : Inherits EventArgs

#Region "Private Properties"
        Private _color As System.Drawing.Color = System.Drawing.Color.Empty
        Private _brush As SolidBrush
        Private _direction As Directions = Directions.Forwards
        ''' <summary>
        ''' Position of Color within the ramp, from 0 to RampTotal minus 1.
        ''' </summary>
        Private _rampIndex As Int32
        Private _rampTotal As Int32
#End Region

#Region "Public Properties"
        Public ReadOnly Property Color As System.Drawing.Color
            Get
                Return _color
            End Get
        End Property

        <Category(""), DefaultValue(GetType(SolidBrush), Nothing), Description(""), Browsable(True)>
        Public ReadOnly Property Brush As SolidBrush
            Get
                Return _brush
            End Get
        End Property

        Public ReadOnly Property Direction As Directions
            Get
                Return _direction
            End Get
        End Property

        Public ReadOnly Property RampIndex As Integer
            Get
                Return _rampIndex
            End Get
        End Property

        Public ReadOnly Property RampTotal As Integer
            Get
                Return _rampTotal
            End Get
        End Property
#End Region

#Region "Constructers"
        ''' <summary>
        ''' Stores the values as given without checking them; only the tick handler creates these.
        ''' </summary>
        Public Sub New(ByVal color As System.Drawing.Color, ByVal brush As SolidBrush, ByVal direction As Directions, ByVal rampIndex As Int32, ByVal rampTotal As Int32)
            _color = color
            _brush = brush
            _direction = direction
            _rampIndex = rampIndex
            _rampTotal = rampTotal
        End Sub
#End Region

    End Class

    Public Delegate Sub ColorChangingEventHandler(ByVal sender As Object, ByVal e As ColorChangedEventArgs)
    ''' <summary>
    ''' Raised only from the timer's Tick, so handlers run on the thread that runs the form's
    ''' message loop.
    ''' </summary>
    Public Event ColorChanging As ColorChangingEventHandler

    ''' <summary>Specifies the direction of the colour ramp.</summary>
    <XmlType("Metro.Utility.ColorRamp.Directions"), EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum Directions As Int32
        ''' <summary>
        ''' Forwards moves the index toward the last entry, which is the EndColor side; Backwards
        ''' moves it toward entry 0, which is the StartColor side.
        ''' </summary>
        Forwards
        Backwards
    End Enum

#End Region

#Region "Private Fields"
    ''' <summary>
    ''' WithEvents lets the Handles clause attach tmrAnimation_Tick; the parameterless constructor
    ''' creates the timer, so any constructor path has it before AnimationInterval or CreateRamp use
    ''' it.
    ''' </summary>
    Private WithEvents tmrAnimation As Timer
    ''' <summary>
    ''' One colour per step, with entry 0 taken from the StartColor end of the gradient.
    ''' </summary>
    Private _ramp As List(Of System.Drawing.Color)
    ''' <summary>
    ''' Parallel to _ramp by index, filled only when CreateRampBrushes was true at the last
    ''' CreateRamp; this class disposes these brushes.
    ''' </summary>
    Private _rampBrushes As New List(Of SolidBrush)
    Private _rampIndex As Int32
    Private _createRampBrushes As Boolean
    ''' <summary>
    ''' Painted under the gradient, so it shows through only where the start or end colour is
    ''' translucent.
    ''' </summary>
    Private _backColor As System.Drawing.Color = System.Drawing.Color.Transparent
    Private _startColor As System.Drawing.Color = System.Drawing.Color.Empty
    Private _endColor As System.Drawing.Color = System.Drawing.Color.Empty
    Private _direction As Directions = Directions.Forwards
    ''' <summary>
    ''' Sets both the bitmap width and the number of ramp entries.
    ''' </summary>
    Private _steps As Int32 = 32
#End Region

#Region "Public Properties"
    <Category(""), DefaultValue(GetType(List(Of System.Drawing.Color)), Nothing), Description(""), Browsable(False)>
    Public ReadOnly Property Ramp As List(Of System.Drawing.Color)
        Get
            ' Returns the live list, so edits by a caller change what the animation reports; after
            ' Dispose this is Nothing.
            Return _ramp
        End Get
    End Property

    <Category(""), DefaultValue(GetType(List(Of SolidBrush)), Nothing), Description(""), Browsable(True)>
    Public ReadOnly Property RampBrushes As List(Of SolidBrush)
        Get
            Return _rampBrushes
        End Get
    End Property

    <Category(""), DefaultValue(0), Description(""), Browsable(False)>
    Public ReadOnly Property RampIndex As Integer
        Get
            Return _rampIndex
        End Get
    End Property

    <Category(""), DefaultValue(False), Description(""), Browsable(True)>
    Public Property CreateRampBrushes As Boolean
        Get
            Return _createRampBrushes
        End Get
        Set(value As Boolean)
            ' Takes effect only at the next CreateRamp; the tick handler also checks that the
            ' brush count matches before handing out a brush.
            _createRampBrushes = value
        End Set
    End Property

    <Category(""), DefaultValue(GetType(System.Drawing.Color), "Transparent"), Description(""), Browsable(True)>
    Public Property BackColor As System.Drawing.Color
        Get
            Return _backColor
        End Get
        Set(value As System.Drawing.Color)
            _backColor = value
        End Set
    End Property

    <Category(""), DefaultValue(GetType(System.Drawing.Color), "Empty"), Description(""), Browsable(True)>
    Public Property StartColor As System.Drawing.Color
        Get
            Return _startColor
        End Get
        Set(value As System.Drawing.Color)
            ' Changing StartColor, EndColor or Steps does not rebuild the ramp; call CreateRamp
            ' afterwards.
            _startColor = value
        End Set
    End Property

    <Category(""), DefaultValue(GetType(System.Drawing.Color), "Empty"), Description(""), Browsable(True)>
    Public Property EndColor As System.Drawing.Color
        Get
            Return _endColor
        End Get
        Set(value As System.Drawing.Color)
            _endColor = value
        End Set
    End Property

    <Category(""), DefaultValue(GetType(Directions), "Forwards"), Description(""), Browsable(True)>
    Public Property Direction As Directions
        Get
            Return _direction
        End Get
        Set(value As Directions)
            ' Read on every tick, so flipping it during an animation reverses the run from the
            ' current index.
            _direction = value
        End Set
    End Property

    <Category(""), DefaultValue(32), Description(""), Browsable(True)>
    Public Property Steps As Integer
        Get
            Return _steps
        End Get
        Set(value As Integer)
            ' Not checked here; CreateRamp rejects zero or negative values.
            _steps = value
        End Set
    End Property

    Public Property AnimationInterval As Int32
        Get
            ' Delegates to the timer, in milliseconds per tick.
            Return tmrAnimation.Interval
        End Get
        Set(ByVal value As Int32)
            If value <= 0 Then Throw New ArgumentException("AnimationInterval must be a positive integer.", "AnimationInterval")
            tmrAnimation.Interval = value
        End Set
    End Property

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Rebuilds the ramp by drawing a horizontal gradient one pixel per step and reading the pixels
    ''' back. Throws ArgumentException for System.Drawing.Color.Empty colours or Steps at or below zero.
    ''' </summary>
    Public Sub CreateRamp()

        ' Stops the timer first so no tick reads the lists while they are cleared and refilled; if
        ' a check below throws, the timer is left stopped.
        tmrAnimation.Enabled = False
        If _startColor.Equals(System.Drawing.Color.Empty) Then Throw New ArgumentException("StartColor must equal a color and not System.Drawing.Color.Empty.", "StartColor")
        If _endColor.Equals(System.Drawing.Color.Empty) Then Throw New ArgumentException("EndColor must equal a color and not System.Drawing.Color.Empty.", "EndColor")
        If _steps <= 0 Then Throw New ArgumentException("Steps must be a positive integer.", "Steps")
        ' Disposes old brushes before dropping them so their GDI+ handles are released.
        For Each oldBrush As SolidBrush In _rampBrushes
            oldBrush.Dispose()
        Next
        _rampBrushes.Clear()
        ' Keeps the colour list when its size already equals Steps; otherwise allocates a new one
        ' with that capacity.
        If _ramp Is Nothing OrElse Not _ramp.Count = _steps Then
            _ramp = New List(Of System.Drawing.Color)(_steps)
            If _createRampBrushes Then _rampBrushes = New List(Of SolidBrush)(_steps)
        Else
            _ramp.Clear()
            _rampBrushes.Clear()
        End If
        Using ampBitmap As New Bitmap(_steps, 1, Imaging.PixelFormat.Format32bppPArgb)
            Dim rampColor As System.Drawing.Color
            ' The gradient spans exactly Steps pixels, so pixel 0 samples the StartColor end and
            ' pixel Steps minus 1 samples the EndColor end.
            Using linGrBrush As New LinearGradientBrush(New RectangleF(0, 0, Steps, ampBitmap.Height), StartColor, EndColor, LinearGradientMode.Horizontal)
                Using ampGraphics As Graphics = Graphics.FromImage(ampBitmap)
                    ampGraphics.Clear(_backColor)
                    ampGraphics.FillRectangle(linGrBrush, 0, 0, _steps, ampBitmap.Height)
                End Using
            End Using
            ' Reads pixels left to right, so the list runs from StartColor to EndColor; with Steps
            ' 4 it holds four samples taken across the gradient.
            For PixelPosition As Integer = 0 To Steps - 1
                rampColor = ampBitmap.GetPixel(PixelPosition, 0)
                Ramp.Add(rampColor)
                If _createRampBrushes Then RampBrushes.Add(New SolidBrush(rampColor))
            Next

        End Using
        ' Resets the index so a Forwards run starts from the StartColor end; a Backwards run begun
        ' at index 0 stops on its first tick.
        _rampIndex = 0
    End Sub

    Public Sub StartAnimation()

        ' Builds the ramp only when it is empty, so a ramp made before changes to the colours or
        ' Steps is reused.
        If Ramp Is Nothing OrElse Ramp.Count = 0 Then CreateRamp()
        ' Does not reset the index, so after a run reaches its end, restarting stops on the next
        ' tick unless Direction is changed or CreateRamp is called.
        tmrAnimation.Enabled = True
    End Sub


    Public Sub StopAnimation()

        ' Keeps the index, so StartAnimation resumes from where the run stopped.
        tmrAnimation.Enabled = False
    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>Handles animation ticks.</summary>
    Private Sub tmrAnimation_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrAnimation.Tick
        ' With 32 steps, Forwards and index 0, tick 1 reports index 1, tick 31 reports index 31,
        ' and tick 32 sees 31 at or past 31 and stops without raising the event; entry 0 is never
        ' reported by a tick.
        If _direction = Directions.Forwards Then
            If _rampIndex >= _ramp.Count - 1 Then
                tmrAnimation.Enabled = False
                Return
            Else
                _rampIndex += 1
            End If
        Else
            ' A Backwards run stops once it reaches index 0, after the tick that reported index 0.
            If _rampIndex = 0 Then
                tmrAnimation.Enabled = False
                Return
            Else
                _rampIndex -= 1
            End If
        End If
        ' RampTotal is the current colour count, so a handler can compute progress as RampIndex
        ' divided by RampTotal minus 1.
        RaiseEvent ColorChanging(Me, New ColorChangedEventArgs(Ramp(_rampIndex), If(_createRampBrushes AndAlso Not _rampBrushes Is Nothing AndAlso _rampBrushes.Count = _ramp.Count, RampBrushes(_rampIndex), Nothing), _direction, _rampIndex, Ramp.Count))
    End Sub
#End Region
#Region "Constructors"
    ''' <summary>Initialises a colour ramp.</summary>
    Public Sub New(ByVal startColor As System.Drawing.Color, ByVal endColor As System.Drawing.Color, ByVal steps As Integer)
        ' Runs the parameterless constructor first so the timer and list exist before the setters
        ' and CreateRamp use them.
        MyClass.New()
        If startColor.Equals(System.Drawing.Color.Empty) Then Throw New ArgumentException("startColor must equal a color and not System.Drawing.Color.Empty.", "startColor")
        If endColor.Equals(System.Drawing.Color.Empty) Then Throw New ArgumentException("endColor must equal a color and not System.Drawing.Color.Empty.", "endColor")
        ' Validates before assigning anything, so a bad argument leaves the defaults in place.
        If steps <= 0 Then Throw New ArgumentException("Steps must be a positive integer.", "steps")
        Me.StartColor = startColor
        Me.EndColor = endColor
        Me.Steps = steps
        ' Builds the ramp at construction; the timer stays disabled until StartAnimation.
        CreateRamp()
    End Sub

    Public Sub New()
        _ramp = New List(Of System.Drawing.Color)
        ' A 16 ms interval gives about 60 ticks per second.
        tmrAnimation = New Timer() With {.Interval = 16, .Enabled = False}
    End Sub
#End Region
#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Cleans up only on the first call with disposing True; disposedValue is set on every
        ' call, so any later call does nothing.
        If Not Me.disposedValue AndAlso disposing Then
            tmrAnimation.Enabled = False
            If _ramp IsNot Nothing Then
                _ramp.Clear()
                _ramp = Nothing
            End If
            If _rampBrushes IsNot Nothing AndAlso _rampBrushes.Count > 0 Then
                For Each brush As SolidBrush In _rampBrushes
                    brush.Dispose()
                Next
                _rampBrushes.Clear()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Tells the garbage collector not to run a finaliser for this object.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
End Namespace
