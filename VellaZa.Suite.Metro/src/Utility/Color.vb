' Shared color helpers: one pushes each RGB channel to its opposite extreme for contrast, and the
' other shifts all channels by one amount, clamped to the 0 to 255 range.
Namespace Utility

    ''' <summary>
    ''' Serializes under the XML type name Utility.Color.
    ''' </summary>
    <Xml.Serialization.XmlType("Utility.Color")>
    Public Class Color

        Public Shared Function GetContrastingColor(sourceColor As Drawing.Color) As Drawing.Color
            Dim r As Integer = sourceColor.R, g As Integer = sourceColor.G, b As Integer = sourceColor.B

            ' Each channel is decided on its own, and the result is always opaque because the
            ' source alpha is dropped.
            r = If(r < 128, 255, 0)
            g = If(g < 128, 255, 0)
            b = If(b < 128, 255, 0)

            Return Drawing.Color.FromArgb(r, g, b)
        End Function

        Public Shared Function ChangeColorBrightness(ByVal color As Drawing.Color, ByVal rgbAmount As Integer) As Drawing.Color

            ' Example: (200,10,100) with rgbAmount 80 gives (255,90,180), and the alpha is kept.
            ' Negative amounts darken, clamped at 0.
            Return Drawing.Color.FromArgb(color.A _
                                          , Math.Min(Math.Max(0, color.R + rgbAmount), 255) _
                                          , Math.Min(Math.Max(0, color.G + rgbAmount), 255) _
                                          , Math.Min(Math.Max(0, color.B + rgbAmount), 255))
        End Function

    End Class

End Namespace
