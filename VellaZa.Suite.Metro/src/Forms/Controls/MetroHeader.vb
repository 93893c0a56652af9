' Draws a single header caption in one of four theme header fonts, with alignment mapped from
' ContentAlignment onto a StringFormat. The control subscribes to the theme backend in its
' constructor and repaints on backend property changes and on window activity changes. Resizing,
' alignment and size changes all pass through RecreateBuffer, which rebuilds the text layout
' rectangle and invalidates. The text brush depends on both the Enabled state and whether the
' hosting form is active.
Option Explicit On
Option Infer On
Imports System.ComponentModel
Imports System.Drawing.Text
Imports VellaZa.Suite.Metro.Themes
Namespace Forms.Controls
<DefaultProperty("Text"), DefaultEvent("Click")> _
Public Class MetroHeader


#Region " Enumerations "

    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    Public Enum HeaderSizes As Integer
        Header1 = 0
        Header2 = 1
        Header3 = 2
        Header4 = 3
    End Enum

#End Region


#Region " Variable Declarations "

    ''' <summary>
    ''' Declared WithEvents so backend PropertyChanged notifications reach the handler that repaints
    ''' the header.
    ''' </summary>
    Friend WithEvents Subscription As MetroBackend.Subscription

    Private textFormat As StringFormat
    Private stringLayout As RectangleF
    Private buffer As Bitmap
    Private bufferWidth As Integer
    Private bufferHeight As Integer

    Private _headerSize As HeaderSizes = HeaderSizes.Header3

#End Region


#Region " Constructor "

    Public Sub New()
        InitializeComponent()
        ' UserPaint with SupportsTransparentBackColor: OnPaint draws only the text and leaves the
        ' background to the base control.
        MyBase.SetStyle(ControlStyles.[AllPaintingInWmPaint] Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.UserPaint, True)
        textFormat = New StringFormat()                                 'Creates the text format.
        stringLayout = New RectangleF(0, 0, Width, Height)         'Gets the stringLayout.
        Subscription = New MetroBackend.Subscription(Me)                'Gets the Subscription.
        ' The subscription is registered with the backend right after creation so theme property
        ' changes start arriving immediately.
        MetroBackend.AddSubscription(Subscription)
        ' Set directly rather than through HeaderSize, matching the field's Header3 default
        ' without an extra layout pass.
        MyBase.Font = MetroBackend.ActiveTheme.Fonts.Header3            'Sets the Font.
        ThemeColor = AccentedColors.Accent                              'Sets the theme color.
        RecreateBuffer()                                                'Recreates the buffer.
    End Sub

#End Region


#Region " Properties "

    <Category("Apperance"), Description("Gets or sets the size of the header."), Browsable(True), DefaultValue(GetType(HeaderSizes), "Header3")> _
    Public Property [HeaderSize]() As HeaderSizes
        Get
            Return _headerSize
        End Get
        Set(ByVal value As HeaderSizes)
            ' Swaps in the matching theme font, then rebuilds the layout so the new text size is
            ' repainted.
            _headerSize = value
            Select Case _headerSize
                Case HeaderSizes.Header1 : MyBase.Font = MetroBackend.ActiveTheme.Fonts.Header1
                Case HeaderSizes.Header2 : MyBase.Font = MetroBackend.ActiveTheme.Fonts.Header2
                Case HeaderSizes.Header3 : MyBase.Font = MetroBackend.ActiveTheme.Fonts.Header3
                Case HeaderSizes.Header4 : MyBase.Font = MetroBackend.ActiveTheme.Fonts.Header4
            End Select
            RecreateBuffer()
        End Set
    End Property

    <Category("Apperance"), Description("Gets or sets the alignment of text in the label."), Browsable(True), DefaultValue(GetType(ContentAlignment), "TopLeft")> _
    Public Overrides Property [TextAlign]() As ContentAlignment
        Get
            Return MyBase.TextAlign
        End Get
        Set(ByVal value As ContentAlignment)
            MyBase.TextAlign = value
            ' Mono's Label constructor sets TextAlign before this constructor has made textFormat.
            If textFormat Is Nothing Then Return
            ' Alignment is horizontal and LineAlignment vertical; for example, MiddleRight becomes
            ' Far and Center.
            Select Case value
                Case ContentAlignment.TopLeft : textFormat.Alignment = StringAlignment.Near : textFormat.LineAlignment = StringAlignment.Near
                Case ContentAlignment.TopCenter : textFormat.Alignment = StringAlignment.Center : textFormat.LineAlignment = StringAlignment.Near
                Case ContentAlignment.TopRight : textFormat.Alignment = StringAlignment.Far : textFormat.LineAlignment = StringAlignment.Near
                Case ContentAlignment.MiddleLeft : textFormat.Alignment = StringAlignment.Near : textFormat.LineAlignment = StringAlignment.Center
                Case ContentAlignment.MiddleCenter : textFormat.Alignment = StringAlignment.Center : textFormat.LineAlignment = StringAlignment.Center
                Case ContentAlignment.MiddleRight : textFormat.Alignment = StringAlignment.Far : textFormat.LineAlignment = StringAlignment.Center
                Case ContentAlignment.BottomLeft : textFormat.Alignment = StringAlignment.Near : textFormat.LineAlignment = StringAlignment.Far
                Case ContentAlignment.BottomCenter : textFormat.Alignment = StringAlignment.Center : textFormat.LineAlignment = StringAlignment.Far
                Case ContentAlignment.BottomRight : textFormat.Alignment = StringAlignment.Far : textFormat.LineAlignment = StringAlignment.Far
            End Select
            RecreateBuffer()
        End Set
    End Property

    <Category("Apperance"), Description("Gets or sets a value indicating whether the control can respond to user interaction."), Browsable(True), DefaultValue(True)> _
    Public Overloads Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(value As Boolean)
            ' Shadows Enabled so that toggling it forces a repaint, because the text brush depends
            ' on this value.
            MyBase.Enabled = value
            Me.Invalidate()
        End Set
    End Property

#End Region


#Region " Method Overrides "

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        RecreateBuffer()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim textBrush As Brush
        ' An active form draws enabled text with the theme brush. An inactive form always uses the
        ' Control brush whatever Enabled is. Grey accent text is used only when the header is
        ' disabled on an active form.
        If Enabled AndAlso _metroForm.IsActive Then : textBrush = _themeForeColorBrush
        ElseIf Not _metroForm.IsActive Then : textBrush = MetroBackend.ActiveTheme.Brushes.Control
        Else : textBrush = MetroBackend.ActiveTheme.Brushes.AccentGreyText
        End If
        e.Graphics.DrawString(Me.Text, Me.Font, textBrush, stringLayout, textFormat)
    End Sub

#End Region


#Region " Property Changed Events "

    Private Sub MetroHeader_WindowActivityChanged(sender As Object, e As MetroForm.WindowActivityChangedEventArgs) Handles Me.WindowActivityChanged
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Only invalidates; the Font chosen earlier from the theme is not reassigned here.
    ''' </summary>
    Private Sub Subscription_PropertyChanged(e As MetroBackend.PropertyChangedEventArgs) Handles Subscription.PropertyChanged
        Me.Invalidate()
    End Sub

#End Region


#Region " Methods "

    Private Sub RecreateBuffer()
        ' Caches the current size and rebuilds the layout rectangle from the origin so DrawString
        ' aligns within the full client area.
        bufferWidth = Me.Width : bufferHeight = Me.Height
        stringLayout = New RectangleF(0, 0, bufferWidth, bufferHeight)
        Me.Invalidate()
    End Sub

#End Region


End Class
End Namespace
