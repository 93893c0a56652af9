' Makes adjusted copies of an image by drawing it through a GDI+ ColorMatrix onto a new bitmap of
' the same size. The source is left unchanged. The result is a new bitmap that the caller must
' dispose, and Nothing in gives Nothing out.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Xml.Serialization

Namespace Utility
<XmlType("VellaZa.Suite.Metro.Utility.Image")>
Public Class Image

    ''' <summary>
    ''' contrast multiplies the red, green and blue channels, and brightness is added to each on a 0
    ''' to 1 scale; alpha is kept. With contrast 1 and brightness 0.1, a channel of 0.5 becomes 0.6.
    ''' </summary>
    Public Shared Function SetBrightness(ByVal image As System.Drawing.Image, ByVal contrast As Single, ByVal brightness As Single) As System.Drawing.Image
        If (image Is Nothing) Then Return Nothing

        Dim imgAttribute As New ImageAttributes()
        ' GDI+ multiplies each colour as a row vector, so the diagonal scales the channels and the
        ' fifth row adds a constant offset.
        Dim imgColorMatrix As New ColorMatrix(New Single()() {New Single() {contrast, 0, 0, 0, 0}, New Single() {0, contrast, 0, 0, 0}, New Single() {0, 0, contrast, 0, 0}, New Single() {0, 0, 0, 1, 0}, New Single() {brightness, brightness, brightness, 0, 1}})

        ' The destination is the source's full pixel bounds, so the copy is drawn at the same size
        ' without scaling.
        Dim thImageRect As Rectangle = Rectangle.Round(image.GetBounds(GraphicsUnit.Pixel))
        ' A new Bitmap of this size uses 32-bit ARGB, so the copy keeps an alpha channel whatever
        ' the source format.
        Dim thImage As New Bitmap(image.Width, image.Height)
        Dim thGraphics As Graphics = Graphics.FromImage(thImage)
        imgAttribute.SetColorMatrix(imgColorMatrix)
        thGraphics.DrawImage(image, thImageRect, 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, imgAttribute)
        thGraphics.Dispose()
        imgAttribute.Dispose()

        Return thImage
    End Function

    ''' <summary>
    ''' alpha scales each pixel's opacity, so 0.5 halves it. Returns a new bitmap the caller owns,
    ''' or Nothing for Nothing.
    ''' </summary>
    Public Shared Function SetAlpha(ByVal image As System.Drawing.Image, ByVal alpha As Single) As System.Drawing.Image
        If (image Is Nothing) Then Return Nothing

        Dim imgAttribute As New ImageAttributes()
        ' Only the alpha diagonal differs from identity, so colours pass through unchanged and
        ' alpha 0 gives a fully transparent copy.
        Dim imgColorMatrix As New ColorMatrix(New Single()() {New Single() {1, 0, 0, 0, 0}, New Single() {0, 1, 0, 0, 0}, New Single() {0, 0, 1, 0, 0}, New Single() {0, 0, 0, alpha, 0}, New Single() {0, 0, 0, 0, 1}})

        Dim thImageRect As Rectangle = Rectangle.Round(image.GetBounds(GraphicsUnit.Pixel))
        Dim thImage As New Bitmap(image.Width, image.Height)
        Dim thGraphics As Graphics = Graphics.FromImage(thImage)

        imgAttribute.SetColorMatrix(imgColorMatrix)
        thGraphics.DrawImage(image, thImageRect, 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, imgAttribute)
        thGraphics.Dispose()

        imgAttribute.Dispose()

        Return thImage

    End Function

End Class
End Namespace
