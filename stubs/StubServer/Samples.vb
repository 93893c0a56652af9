' Stand-in for the pictures the image sites would show: when the stand-in server is given no
' picture folder, it draws a few sample pictures (JPG, PNG, GIF of different sizes) and one .webm
' file name (for 4chan's webm posts; its content is only a WebM header).

Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Public Module Samples

    Public Function Generate(folder As String) As String
        Directory.CreateDirectory(folder)
        If Directory.GetFiles(folder).Length > 0 Then Return folder
        Dim specs = {("sample-01-sunset.jpg", 1024, 768, Color.OrangeRed, Color.Gold),
                     ("sample-02-forest.png", 800, 600, Color.DarkGreen, Color.LightGreen),
                     ("sample-03-ocean.gif", 480, 360, Color.Navy, Color.Aqua),
                     ("sample-04-city.jpg", 1920, 1080, Color.DimGray, Color.LightSteelBlue),
                     ("sample-05-tower.png", 600, 900, Color.Purple, Color.Pink),
                     ("sample-06-square.jpg", 512, 512, Color.Teal, Color.Khaki),
                     ("sample-07-tiny.gif", 200, 150, Color.Maroon, Color.Wheat)}
        For Each s In specs
            Using bmp As Bitmap = Picture(s.Item2, s.Item3, s.Item1, s.Item4, s.Item5)
                Dim format As ImageFormat = If(s.Item1.EndsWith(".png"), ImageFormat.Png, If(s.Item1.EndsWith(".gif"), ImageFormat.Gif, ImageFormat.Jpeg))
                bmp.Save(Path.Combine(folder, s.Item1), format)
            End Using
        Next
        File.WriteAllBytes(Path.Combine(folder, "sample-08-clip.webm"), {&H1A, &H45, &HDF, &HA3, &H9F, &H42, &H86, &H81, &H1, &H42, &HF7, &H81, &H1, &H42, &H82, &H84, &H77, &H65, &H62, &H6D})
        Return folder
    End Function

    ''' <summary>
    ''' A gradient picture with a few circles and its name written on it.
    ''' </summary>
    Public Function Picture(width As Integer, height As Integer, caption As String, fromColor As Color, toColor As Color) As Bitmap
        Dim bmp As New Bitmap(width, height)
        Using g As Graphics = Graphics.FromImage(bmp),
              brush As New LinearGradientBrush(New Rectangle(0, 0, width, height), fromColor, toColor, LinearGradientMode.ForwardDiagonal),
              font As New Font(FontFamily.GenericSansSerif, Math.Max(8, height \ 16))
            g.FillRectangle(brush, 0, 0, width, height)
            For k As Integer = 1 To 5
                Using circle As New SolidBrush(Color.FromArgb(90, Color.White))
                    g.FillEllipse(circle, (width * k) \ 7, (height * ((k * 3) Mod 5)) \ 6, width \ 6, width \ 6)
                End Using
            Next
            g.DrawString(caption & " " & width & "x" & height, font, Brushes.White, 8, 8)
        End Using
        Return bmp
    End Function

End Module
