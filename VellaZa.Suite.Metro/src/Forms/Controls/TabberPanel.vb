' Provides a panel that can drag its hosting MetroForm, draw an adjusted watermark image and draw
' an optional accent border. When its handle is created it stores the hosting form, if that form
' is a MetroForm. A mouse press then sets a dragging flag, each mouse move asks the form to
' perform the drag, and releasing the button clears the flag. The watermark setters keep the
' source image and rebuild an adjusted copy whenever the image, alpha, contrast or brightness
' changes, and only that copy is painted. A MetroBackend subscription repaints the panel on every
' theme property change.
Imports System.ComponentModel
Imports System.Drawing.Imaging
Namespace Forms.Controls
Public Class TabberPanel
    Inherits Panel
#Region " Form Window Movement "

    ''' <summary>
    ''' Set only by the HandleCreated handler; it stays Nothing if there is no MetroForm host at
    ''' that moment, and then dragging never starts.
    ''' </summary>
    Private metroForm As MetroForm

    Private _allowFormDrag As Boolean = True
    ''' <summary>
    ''' Read only on mouse down, so turning it off during a drag does not end the current drag.
    ''' </summary>
    <Category(""), DefaultValue(True), Description(""), Browsable(True)>
    Public Property AllowFormDrag As Boolean
        Get
            Return _allowFormDrag
        End Get
        Set(ByVal v As Boolean)
            _allowFormDrag = v
        End Set
    End Property

    Private Sub TabberPanel_HandleCreated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.HandleCreated
        ' The host is looked up only when the handle is created, so the panel must already be on
        ' its MetroForm by then.
        If TypeOf FindForm() Is MetroForm Then
            metroForm = FindForm()
        End If
    End Sub


#End Region
#Region " Shared "

    Private _borderStyle As BorderStyle = BorderStyle.None
    ''' <summary>
    ''' Hides Panel.BorderStyle, so setting it through this type leaves the base border unchanged;
    ''' OnPaint draws its own one-pixel accent frame instead.
    ''' </summary>
    <Category(""), DefaultValue(GetType(BorderStyle), "None"), Description(""), Browsable(True)>
    Public Shadows Property BorderStyle As BorderStyle
        Get
            Return _borderStyle
        End Get
        Set(ByVal value As BorderStyle)
            _borderStyle = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The source image is kept unchanged, so every adjustment is worked out again from it.
    ''' </summary>
    Dim _watermarkImage As Image
    <Category(""), DefaultValue(GetType(Image), Nothing), Description(""), Browsable(True)>
    Public Property WatermarkImage As Image
        Get
            Return _watermarkImage
        End Get
        Set(ByVal value As Image)
            _watermarkImage = value
            ProcessWatermark()
        End Set
    End Property
    Dim _watermarkImageProcessed As Image

    ''' <summary>
    ''' Only the processed copy is drawn: alpha is applied first, then contrast and brightness are
    ''' applied to that result. Nothing without an image.
    ''' </summary>
    Private Sub ProcessWatermark()
        ' Each rebuild starts from the source image, so setting alpha to 0.5 twice still gives
        ' 0.5, not 0.25.
        _watermarkImageProcessed = Utility.Image.SetAlpha(_watermarkImage, _watermarkImageAlpha)
        _watermarkImageProcessed = Utility.Image.SetBrightness(_watermarkImageProcessed, _watermarkImageContrast, _watermarkImageBrightness)
        Invalidate()
    End Sub

    Dim _watermarkImageAlpha As Single = 1
    <Category(""), DefaultValue(1.0F), Description(""), Browsable(True)>
    Public Property WatermarkImageAlpha As Single
        Get
            Return _watermarkImageAlpha
        End Get
        Set(ByVal value As Single)
            _watermarkImageAlpha = value
            ProcessWatermark()
        End Set
    End Property

    Dim _watermarkImageContrast As Single = 0.94
    <Category(""), DefaultValue(0.94F), Description(""), Browsable(True)>
    Public Property WatermarkImageContrast As Single
        Get
            Return _watermarkImageContrast
        End Get
        Set(ByVal value As Single)
            _watermarkImageContrast = value
            ProcessWatermark()
        End Set
    End Property

    Dim _watermarkImageBrightness As Single = 0
    <Category(""), DefaultValue(0.0F), Description(""), Browsable(True)>
    Public Property WatermarkImageBrightness As Single
        Get
            Return _watermarkImageBrightness
        End Get
        Set(ByVal value As Single)
            _watermarkImageBrightness = value
            ProcessWatermark()
        End Set
    End Property


    Dim _watermarkImageOffset As Point = Point.Empty
    <Category(""), DefaultValue(GetType(Point), "0,0"), Description(""), Browsable(True)>
    Public Property WatermarkImageOffset As Point
        Get
            Return _watermarkImageOffset
        End Get
        Set(ByVal value As Point)
            _watermarkImageOffset = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' XmlType gives the enum a fixed XML type name for serialization.
    ''' </summary>
    <System.Xml.Serialization.XmlType("Controls.Tabber.TabberPanel.ImageLayouts")>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum ImageLayouts
        TopLeft
        TopRight
        MiddleCentre
        BottomRight
    End Enum

    Dim _watermarkImageLayout As ImageLayouts = ImageLayouts.TopRight
    <Category(""), DefaultValue(GetType(ImageLayouts), "TopRight"), Description(""), Browsable(True)>
    Public Property WatermarkImageLayout As ImageLayouts
        Get
            Return _watermarkImageLayout
        End Get
        Set(ByVal value As ImageLayouts)
            _watermarkImageLayout = value
            Invalidate()
        End Set
    End Property

#End Region
#Region " Window Movement Events "

    <Category("Behavior"), DefaultValue(False)>
    <Description("Determines whether the control is currently in the process of being dragged (moved) by the user.")>
    <Browsable(False)>
    Public ReadOnly Property IsDragging As Boolean
        Get
            Return _isDragging
        End Get
    End Property

    Private _isDragging As Boolean

    Private Sub TabberPanel_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If Not _allowFormDrag Then Exit Sub
        If metroForm IsNot Nothing Then _isDragging = True
    End Sub
    Private Sub TabberPanel_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        ' The form's PerformDrag is called on every move while the flag is set; metroForm is not
        ' Nothing here, because the flag is only set when it exists.
        If _isDragging Then metroForm.PerformDrag()

    End Sub
    Private Sub TabberPanel_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' Cleared on any button release, including one for a button that did not start the drag.
        _isDragging = False
    End Sub

#End Region

    ''' <summary>
    ''' A repaint on every theme change picks up the current accent pen for the border.
    ''' </summary>
    Private Sub Subscription_PropertyChanged(ByVal e As MetroBackend.PropertyChangedEventArgs) Handles Subscription.PropertyChanged

        Invalidate()

    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' UserPaint with AllPaintingInWmPaint sends all drawing through OnPaint with double
        ' buffering. ResizeRedraw repaints on resize, because every layout except TopLeft depends
        ' on Width and Height.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw Or
                 ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer, True)

        Subscription = New MetroBackend.Subscription(Me)
        MetroBackend.AddSubscription(Subscription)

    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        ' Both values start at 0, so TopLeft needs no case body, and the image sits at the offset
        ' alone.
        Dim watermarkPosX, watermarkPosY As Integer

        If _watermarkImageProcessed IsNot Nothing Then
            Select Case _watermarkImageLayout
                Case ImageLayouts.TopLeft

                Case ImageLayouts.TopRight
                    watermarkPosX = Width - _watermarkImageProcessed.Width
                Case ImageLayouts.MiddleCentre
                    ' For a 301x200 panel and a 100x50 image, X = 150 - 50 = 100 and Y = 100 - 25
                    ' = 75; integer division drops the odd pixel.
                    watermarkPosX = Width \ 2 - _watermarkImageProcessed.Width \ 2
                    watermarkPosY = Height \ 2 - _watermarkImageProcessed.Height \ 2
                Case ImageLayouts.BottomRight
                    watermarkPosX = Width - _watermarkImageProcessed.Width
                    watermarkPosY = Height - _watermarkImage.Height
            End Select
            ' The offset is added after the layout in every case, so it shifts the image away from
            ' its anchored position.
            watermarkPosX += _watermarkImageOffset.X
            watermarkPosY += _watermarkImageOffset.Y
            ' The image is drawn at its own pixel size, with no scaling to fit the panel.
            e.Graphics.DrawImage(_watermarkImageProcessed, watermarkPosX, watermarkPosY, _watermarkImageProcessed.Width, _watermarkImageProcessed.Height)
        End If
        If BorderStyle <> Windows.Forms.BorderStyle.None Then
            ' The size is Width - 1 and Height - 1 because a pen-drawn rectangle covers one pixel
            ' more than its size, which would push the right and bottom edges outside the client
            ' area.
            e.Graphics.DrawRectangle(MetroBackend.ActiveTheme.Pens.Accent, 0, 0, Width - 1, Height - 1)
        End If
        ' Base OnPaint runs last and raises Paint, so handlers draw over the watermark and border.
        MyBase.OnPaint(e)
    End Sub

End Class
End Namespace
