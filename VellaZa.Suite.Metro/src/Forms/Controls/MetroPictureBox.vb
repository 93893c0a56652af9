' Shows an image after passing it through Utility.Image.SetBrightness with the current contrast
' and brightness. Setting Image, ImageContrast or ImageBrightness reprocesses at once and
' invalidates, so painting only draws the cached result at its own size from the top-left corner,
' without scaling. A transparent BackColor lets the parent background show through; any other
' colour clears the control first.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Imports VellaZa.Suite.Metro.Themes

Namespace Forms.Controls

    <DefaultProperty("ImageContrast")>
    <DefaultEvent("Click")>
    Public Class MetroPictureBox
        Inherits MetroBaseControl

        Private _image As Image
        Private _imageProcessed As Image
        Private _imageProcessedWidth, _imageProcessedHeight As Integer
        Private _imageContrast As Single = 0.96F
        Private _imageBrightness As Single = 0

        Sub New()
            MyBase.New
            InitializeComponent()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)

            BackTheme = AccentedColors.BackColor
            ForeTheme = AccentedColors.ForeColor
        End Sub

        <Category("Appearance"), DefaultValue(GetType(Image), Nothing), Description(""), Browsable(True)>
        Public Property Image() As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value
                ProcessImage()
                Invalidate()
            End Set
        End Property

        <Category("Appearance"), DefaultValue(0.96F), Description(""), Browsable(True)>
        Public Property ImageContrast() As Single
            Get
                Return _imageContrast
            End Get
            Set(value As Single)
                _imageContrast = value
                ProcessImage()
                Invalidate()
            End Set
        End Property

        <Category("Appearance"), DefaultValue(0.0F), Description(""), Browsable(True)>
        Public Property ImageBrightness() As Single
            Get
                Return _imageBrightness
            End Get
            Set(value As Single)
                _imageBrightness = value
                ProcessImage()
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)

            If BackColor.Equals(Color.Transparent) Then
                InvokePaintBackground(Me, e)
            Else
                e.Graphics.Clear(BackColor)
            End If

            ' Tests the source image rather than the processed one, so after Image is set to
            ' Nothing nothing is drawn even though an earlier processed copy is still held.
            If _image IsNot Nothing Then
                e.Graphics.DrawImage(_imageProcessed, 0, 0, _imageProcessedWidth, _imageProcessedHeight)
            End If
            MyBase.OnPaint(e)

        End Sub

        Private Sub ProcessImage()
            ' With no source image, the earlier processed copy and its cached size stay as they
            ' are.
            If _image Is Nothing Then Return

            Dim oldProcessed As Image = _imageProcessed
            _imageProcessed = Utility.Image.SetBrightness(_image, _imageContrast, _imageBrightness)
            ' The old result is disposed only when it is neither the source image nor the object
            ' just returned, covering the case where SetBrightness returns one of those.
            If oldProcessed IsNot Nothing AndAlso oldProcessed IsNot _image AndAlso oldProcessed IsNot _imageProcessed Then oldProcessed.Dispose()
            ' The size is cached so OnPaint does not query the image on each paint.
            _imageProcessedWidth = _imageProcessed.Width
            _imageProcessedHeight = _imageProcessed.Height
        End Sub
    End Class

End Namespace
