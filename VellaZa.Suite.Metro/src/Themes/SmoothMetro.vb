' Builds a translucent, gradient-based variant of the Metro theme on top of BaseTheme. Every
' accent shade comes from the desktop window manager's colorization color, so this constructor
' must compute Colors before the brushes that read them. Control colors are black with rising
' alpha, so they tint whatever lies beneath rather than covering it. Fonts match MetroTheme,
' except that Caption gets its own Font instance.
Namespace Themes

    Public Class SmoothMetro : Inherits BaseTheme

        Public Sub New()
            MyBase.New()

            'Set Name
            Me.Name = "SmoothMetro"

            'Assign Accent Colors
            Me.Colors.Accent = Utility.SystemParameters.DesktopWindowManager.ColorizationColor
            ' Keeps a copy of the accent as the system accent, in the same way MetroTheme does.
            Me.Colors._accentSystem = Colors.Accent

            ' Light shades come from ControlPaint with factors 0.33 and 0.65, so AccentLightLight
            ' sits closer to white.
            Me.Colors.AccentLight = ControlPaint.Light(Colors.Accent, 0.33F)
            Me.Colors.AccentLightLight = ControlPaint.Light(Colors.Accent, 0.65F)
            ' A dark factor of 0.01 barely changes the color, so AccentDark is mostly the accent
            ' at alpha 128, while AccentDarkDark is darker and at alpha 200.
            Me.Colors.AccentDark = Color.FromArgb(128, ControlPaint.Dark(Me.Colors.Accent, 0.01F))
            Me.Colors.AccentDarkDark = Color.FromArgb(200, ControlPaint.Dark(Me.Colors.Accent, 0.1F))
            ' Example: an accent of (0,120,215) gives a contrasting color of (255,255,0), which is
            ' then used at alpha 50.
            Me.Colors.AccentContrast = Color.FromArgb(50, Utility.Color.GetContrastingColor(Me.Colors.Accent))
            Me.Colors.AccentDisabled = Color.FromArgb(50, Me.Colors.Accent)
            Me.Colors.AccentText = Color.White
            Me.Colors.AccentGreyText = Color.FromArgb(128, Color.White)

            'Assign Control Background Colors
            Me.Colors.Control = Color.FromArgb(45, Color.Black)
            Me.Colors.ControlLight = Color.FromArgb(25, Color.Black)
            Me.Colors.ControlLightLight = Color.FromArgb(11, Color.Black)
            Me.Colors.ControlDark = Color.FromArgb(70, Color.Black)
            Me.Colors.ControlDarkDark = Color.FromArgb(120, Color.Black)
            Me.Colors.ControlText = Color.Black
            Me.Colors.ControlGreyText = Color.FromArgb(110, Me.Colors.ControlText)

            'Create Gradients
            Me.Brushes.Accent = New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, 400, 200) _
                                                                  , Me.Colors.Accent _
                                                                  , Color.White _
                                                                  , Drawing2D.LinearGradientMode.Horizontal)

            ' This vertical gradient spans 25 pixels and fades from Control to the lighter
            ' ControlLightLight. Taller fills repeat it every 25 pixels.
            Me.Brushes.Control = New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, 135, 25) _
                                                                   , Me.Colors.Control _
                                                                   , Me.Colors.ControlLightLight _
                                                                   , Drawing2D.LinearGradientMode.Vertical)

            ' Fades from ControlDarkDark down to ControlLight over the same 25 pixel height.
            Me.Brushes.ControlDark = New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, 135, 25) _
                                                                       , Me.Colors.ControlDarkDark _
                                                                       , Me.Colors.ControlLight _
                                                                       , Drawing2D.LinearGradientMode.Vertical)

            'Assign Font Names and Sizes
            Me.Fonts.Header1 = New Font("Segoe UI", 18.0F)
            Me.Fonts.Header2 = New Font("Segoe UI", 16.0F)
            Me.Fonts.Header3 = New Font("Segoe UI", 14.0F)
            Me.Fonts.Header4 = New Font("Segoe UI", 12.0F)
            Me.Fonts.Section = New Font("Segoe UI", 10.0F)
            Me.Fonts.Caption = New Font("Segoe UI", 10.0F)
            Me.Fonts.Body = New Font("Segoe UI", 8.25F)
            Me.Fonts.Glyph = New Font("Webdings", 11.0F)

        End Sub

    End Class

End Namespace
