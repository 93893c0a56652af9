' Builds the Metro theme on top of BaseTheme. It takes the accent color passed in, or the desktop
' window manager's colorization color when none is given. It swaps one exact grey for DeepSkyBlue
' and stores the result as both the accent and the system accent. It then fills Fonts with Segoe
' UI sizes and a Webdings glyph font.
Namespace Themes

    Public Class MetroTheme
        Inherits BaseTheme

        Public Sub New(Optional ByVal defaultAccentColor As Color? = Nothing)

            MyBase.New()

            'Set Name
            Me.Name = "Metro"

            'Assign Default Accent Color
            Me._isDefaultColor = defaultAccentColor.HasValue

            ' The check below also applies to a passed color, so any color with RGB 217,217,217,
            ' whatever its alpha, ends up DeepSkyBlue.
            Dim accentColor As Color = If(defaultAccentColor.HasValue _
                                          , defaultAccentColor.Value _
                                          , Utility.SystemParameters.DesktopWindowManager.ColorizationColor)

            If accentColor.R = 217 AndAlso accentColor.G = 217 AndAlso accentColor.B = 217 Then
                accentColor = Color.DeepSkyBlue
            End If

            'Assign Accent Colors
            Me.Colors.Accent = accentColor
            Me.Colors._accentSystem = accentColor

            'Assign Font Names and Sizes
            Me.Fonts.Header1 = New Font("Segoe UI", 18.0F)
            Me.Fonts.Header2 = New Font("Segoe UI", 16.0F)
            Me.Fonts.Header3 = New Font("Segoe UI", 14.0F)
            Me.Fonts.Header4 = New Font("Segoe UI", 12.0F)
            Me.Fonts.Section = New Font("Segoe UI", 10.0F)
            ' Caption is the same Font instance as Section, not a copy.
            Me.Fonts.Caption = Me.Fonts.Section
            Me.Fonts.Body = New Font("Segoe UI", 8.25F)
            Me.Fonts.Glyph = New Font("Webdings", 11.0F)

        End Sub

    End Class

End Namespace
