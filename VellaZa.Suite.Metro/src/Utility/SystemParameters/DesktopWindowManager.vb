Imports System.Security.AccessControl

Namespace Utility.SystemParameters
''' <summary>
'''     <param name="DesktopWindowManager">The <b>DesktopWindowManager</b> class provides information about Desktop Window Manager(DWM).</param>
''' </summary>
Public Class DesktopWindowManager

    ''' <summary>
    ''' Get Desktop Windows manager Colorization Parameters.
    ''' </summary>
    ''' <returns> Returns a structure containing all the DWM Colorization Parameters.</returns>
    <Runtime.InteropServices.DllImport("dwmapi.dll", EntryPoint:="#127")>
    Public Shared Sub DwmGetColorizationParameters(ByRef dp As DWMCOLORIZATIONPARAMS)
    End Sub

    Private Shared propertiesPopulated As Boolean
    Private Shared registryReadFailed As Boolean

    Private Shared _decolorizationColor As System.Drawing.Color = SystemColors.ButtonFace

    Private Shared _isCompositionEnabled As Boolean
    Private Shared _isAeroPeekEnabled As Boolean
    Private Shared _isWindowColorizationEnabled As Boolean
    Private Shared _isAlwaysHibernateThumbnailsEnabled As Boolean
    Private Shared _computedColor As System.Drawing.Color
    Private Shared _colorizationColor As System.Drawing.Color
    Private Shared _colorizationColorBalance As Integer

    ''' <summary>
    '''     Reload the system parameters.
    ''' </summary>
    Public Shared Sub RefreshProperties()

        registryReadFailed = False
        GetProperties()

    End Sub

    ''' <summary>
    '''     Avoids code duplication.
    ''' </summary>
    Private Shared Sub GetProperties()
        ' Once a read has failed this returns at once, so later property reads never try the
        ' registry again until RefreshProperties clears the flag.
        If registryReadFailed Then Return
        Dim key As Microsoft.Win32.RegistryKey = Nothing
        Try
            ' OpenSubKey returns Nothing when the key is missing, and the GetValue calls then
            ' throw into the Catch.
            key =
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\DWM", _
                                                                Microsoft.Win32.RegistryKeyPermissionCheck.ReadSubTree, _
                                                                RegistryRights.QueryValues)

            _isCompositionEnabled = Convert.ToBoolean(key.GetValue("Composition"))
            _isAeroPeekEnabled = Convert.ToBoolean(key.GetValue("EnableAeroPeek"))
            _isWindowColorizationEnabled = Convert.ToBoolean(key.GetValue("EnableWindowColorization"))
            _isAlwaysHibernateThumbnailsEnabled = Convert.ToBoolean(key.GetValue("AlwaysHibernateThumbnails"))
            ' Alpha is forced to 255, so any transparency in the stored value is discarded.
            _colorizationColor = _
                System.Drawing.Color.FromArgb(255, ColorTranslator.FromHtml(CStr(key.GetValue("ColorizationColor"))))
            _colorizationColorBalance = Convert.ToInt32(key.GetValue("ColorizationColorBalance"))

            'Default 'Glass Color'.
            Dim glassColor As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 217, 217, 217)
            ' The balance is the percentage of the colorization colour, so the glass gets the
            ' remainder. For example, a balance of 80 gives 20% glass, and a red channel of 0
            ' becomes 0 + 217 * 20 / 100 = 43.4, which rounds to 43. A balance outside 0 to 100
            ' makes BlendColor throw, which is caught below.
            _colorizationColor = BlendColor(_colorizationColor, glassColor, 100 - _colorizationColorBalance)
            ' This is set only after every value has been read and blended without an exception.
            propertiesPopulated = True


        Catch ex As Exception
            ' propertiesPopulated stays False, so every property getter calls GetProperties again,
            ' which returns immediately.
            registryReadFailed = True
        Finally
            If Not key Is Nothing Then
                key.Close()
            End If
        End Try

        ' This is outside the Try, so an exception from the native call reaches the caller. It
        ' runs even when the registry read has just failed.
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then _computedColor = GetDwm()
    End Sub

    ''' <summary>
    '''     Blend colors.  color2Perc is the percentage of color2 that should be blended over color1, from 0 (all color1) to
    '''     100 (all color2).
    ''' </summary>
    Private Shared Function BlendColor(ByVal color1 As System.Drawing.Color, ByVal color2 As System.Drawing.Color, ByVal color2Perc As Double) _
        As System.Drawing.Color
        If color2Perc < 0 OrElse color2Perc > 100 Then Throw New ArgumentOutOfRangeException("color2Perc")
        Return _
            System.Drawing.Color.FromArgb(BlendColorChannel(color1.R, color2.R, color2Perc),
                           BlendColorChannel(color1.G, color2.G, color2Perc),
                           BlendColorChannel(color1.B, color2.B, color2Perc))
    End Function

    Private Shared Function BlendColorChannel(ByVal channel1 As Double, ByVal channel2 As Double, _
                                              ByVal channel2Perc As Double) As Byte
        ' This is linear interpolation. For example, channel1 200, channel2 100 and 25% give 200 -
        ' 100 * 25 / 100 = 175.
        Dim result As Double = channel1 + (channel2 - channel1) * channel2Perc / 100
        ' Math.Round uses round-half-to-even by default, so 42.5 becomes 42 and 43.5 becomes 44.
        Return Math.Min(CByte(Math.Round(result)), CByte(255))
    End Function

    ''' <summary>
    ''' The native call fills these seven UInteger fields in declaration order, so they must not be
    ''' reordered, retyped or removed.
    ''' </summary>
    Public Structure DWMCOLORIZATIONPARAMS
        Public ColorizationColor, _
            ColorizationAfterglow, _
            ColorizationColorBalance, _
            ColorizationAfterglowBalance, _
            ColorizationBlurBalance, _
            ColorizationGlassReflectionIntensity, _
            ColorizationOpaqueBlend As UInteger
    End Structure ' DWMCOLORIZATIONPARAMS

    Public Shared Function GetDwm() As System.Drawing.Color
        Dim pParams As DWMCOLORIZATIONPARAMS = New DWMCOLORIZATIONPARAMS

        ' The entry point is imported by ordinal, not by name.
        DwmGetColorizationParameters(pParams)

        ' Each shift moves one colour byte into the lowest position, and on little-endian machines
        ' index 0 of GetBytes is that lowest byte. For example, 0xC40078D7 gives red 0x00, green
        ' 0x78 and blue 0xD7. The top byte is dropped.
        Dim r() As Byte = BitConverter.GetBytes(pParams.ColorizationColor >> 16)
        Dim g() As Byte = BitConverter.GetBytes(pParams.ColorizationColor >> 8)
        Dim b() As Byte = BitConverter.GetBytes(pParams.ColorizationColor)

        Return System.Drawing.Color.FromArgb(BitConverter.GetBytes(255)(0), r(0), g(0), b(0))
    End Function


    ''' <summary>
    '''     Indicates whether or not the desktop window manager (DWM) is enabled for compositing.
    ''' </summary>
    ''' <returns>
    '''     <c>true</c> if DWM compositing is enabled; otherwise, <c>false</c>.
    ''' </returns>
    Public Shared ReadOnly Property IsCompositionEnabled() As Boolean
        Get
            ' Values load lazily on the first property read.
            If Not propertiesPopulated Then GetProperties()
            Return _isCompositionEnabled
        End Get
    End Property

    ''' <summary>
    '''     Indicates whether or not the Aero Peek feature in Windows 7 is enabled.
    ''' </summary>
    ''' <returns>
    '''     <c>true</c> if Aero Peek is enabled; otherwise, <c>false</c>.
    ''' </returns>
    Public Shared ReadOnly Property IsAeroPeekEnabled() As Boolean
        Get
            If Not propertiesPopulated Then GetProperties()
            Return _isAeroPeekEnabled
        End Get
    End Property

    ''' <summary>
    '''     Indicates whether or not DWM colorization is enabled.
    ''' </summary>
    ''' <returns>
    '''     <c>true</c> if DWM colorization is enabled; otherwise, <c>false</c>.
    ''' </returns>
    Public Shared ReadOnly Property IsWindowColorizationEnabled() As Boolean
        Get
            If Not propertiesPopulated Then GetProperties()
            Return _isWindowColorizationEnabled
        End Get
    End Property

    ''' <summary>
    '''     Indicates whether the Aero window peek feature in Windows 7 is enabled.
    ''' </summary>
    ''' <returns>
    '''     <c>true</c> if the Aeorpeek feature is enabled; otherwise, <c>false</c>.
    ''' </returns>
    Public Shared ReadOnly Property IsAlwaysHibernateThumbnailsEnabled() As Boolean
        Get
            If Not propertiesPopulated Then GetProperties()
            Return _isAlwaysHibernateThumbnailsEnabled
        End Get
    End Property

    ''' <summary>
    ''' This value comes from the native call, not from the registry.
    ''' </summary>
    Public Shared ReadOnly Property ComputedColor() As System.Drawing.Color
        Get
            If Not propertiesPopulated Then GetProperties()
            Return _computedColor
        End Get
    End Property

    ''' <summary>
    '''     Gets the DWM colorization color, without the opaque blend, as a Color.
    ''' </summary>
    Public Shared ReadOnly Property ColorizationColor() As System.Drawing.Color
        Get
            If Not propertiesPopulated Then GetProperties()
            Return _colorizationColor
        End Get
    End Property

    ''' <summary>
    '''     Gets the value of the DWM colorization color balance, used to fine-tune the intensity of the colorization color.
    ''' </summary>
    Public Shared ReadOnly Property ColorizationColorBalance() As Integer
        Get
            If Not propertiesPopulated Then GetProperties()
            Return _colorizationColorBalance
        End Get
    End Property

    ''' <summary>
    ''' This does not trigger loading and returns the ButtonFace value from the field initializer.
    ''' </summary>
    Public Shared ReadOnly Property DecolorizationColor() As System.Drawing.Color
        Get
            Return _decolorizationColor
        End Get
    End Property
End Class
End Namespace
