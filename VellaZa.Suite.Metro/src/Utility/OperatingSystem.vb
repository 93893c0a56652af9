Imports System.Windows.Forms
Imports System.ComponentModel

Namespace Utility
''' <summary>
''' Reports the running Windows version from Environment.OSVersion and whether visual styles are in
''' use. Each answer is computed on first read and kept in a shared field for the life of the
''' process. Under .NET Framework, Windows 8.1 and later report 6.2 unless the application manifest
''' declares support for them, so the 8.1 and 10 checks depend on that manifest.
''' </summary>
Public Class OperatingSystem

#Region "Public Enums"


    ''' <summary>
    ''' Members take the implicit values 0 to 7 in declaration order, which is also the version
    ''' order WindowsProductName tests, so inserting a member renumbers every later one.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum ProductName As Integer
        ''' <summary>
        ''' WindowsProductName picks this member for version 5.0 on Win32NT.
        ''' </summary>
        Windows2000
        WindowsXP
        Windows2003
        ''' <summary>
        ''' WindowsProductName picks this member for 6.0, Windows7 for 6.1, Windows8 for 6.2,
        ''' Windows81 for 6.3 and Windows10 for 10.0.
        ''' </summary>
        WindowsVista
        Windows7
        Windows8
        Windows81
        Windows10
    End Enum

#End Region

#Region "Private Fields"

    ''' <summary>
    ''' Nothing means not yet computed; concurrent first reads may compute twice but store the same
    ''' value.
    ''' </summary>
    Private Shared _isWindows2000 As Boolean?
    ''' <summary>
    ''' Each exact-version field is filled by its own property, independently of the OrAbove fields
    ''' below.
    ''' </summary>
    Private Shared _isWindowsXp As Boolean?
    Private Shared _isWindows2003 As Boolean?
    Private Shared _isWindowsVista As Boolean?
    Private Shared _isWindows7 As Boolean?
    Private Shared _isWindows8 As Boolean?
    Private Shared _isWindows81 As Boolean?
    Private Shared _isWindows10 As Boolean?

    ''' <summary>
    ''' The OrAbove properties fill these fields, and every branch of their tests assigns one, so
    ''' after the first read the field always holds True or False.
    ''' </summary>
    Private Shared _isWindowsXpOrAbove As Boolean?
    Private Shared _isWindowsVistaOrAbove As Boolean?
    Private Shared _isWindows7orAbove As Boolean?
    Private Shared _isWindows8orAbove As Boolean?
    Private Shared _isWindows81orAbove As Boolean?
    Private Shared _isWindows10orAbove As Boolean?

    ''' <summary>
    ''' Filled only once IsWindowsVistaOrAbove is true; below Vista it stays Nothing, because
    ''' IsThemingEnabled returns early without caching.
    ''' </summary>
    Private Shared _isThemingEnabled As Boolean?

    ''' <summary>
    ''' Filled only when the version matches one of the eight ProductName pairs.
    ''' </summary>
    Private Shared _windowsProductName As ProductName?

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Each exact check matches one Major.Minor pair: 5.0, 5.1, 5.2, 6.0, 6.1, 6.2, 6.3 and 10.0.
    ''' </summary>
    Public Shared ReadOnly Property IsWindows2000 As Boolean?
        Get
            ' A platform other than Win32NT makes AndAlso stop at the first test, and the
            ' resulting False is cached just as a True would be.
            If Not _isWindows2000.HasValue Then _
                _isWindows2000 = (Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major = 5 AndAlso Environment.OSVersion.Version.Minor = 0)
            ' The field was assigned on the line above, so the Boolean? returned here always has a
            ' value.
            Return _isWindows2000
        End Get
    End Property

    Public Shared ReadOnly Property IsWindowsXp As Boolean?
        Get
            If Not _isWindowsXp.HasValue Then _
                _isWindowsXp = (Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major = 5 AndAlso Environment.OSVersion.Version.Minor = 1)
            Return _isWindowsXp
        End Get
    End Property

    Public Shared ReadOnly Property IsWindows2003 As Boolean?
        Get
            If Not _isWindows2003.HasValue Then _
                _isWindows2003 = (Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major = 5 AndAlso Environment.OSVersion.Version.Minor = 2)
            Return _isWindows2003
        End Get
    End Property

    Public Shared ReadOnly Property IsWindowsVista As Boolean?
        Get
            If Not _isWindowsVista.HasValue Then _
                _isWindowsVista = (Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major = 6 AndAlso Environment.OSVersion.Version.Minor = 0)
            Return _isWindowsVista
        End Get
    End Property

    Public Shared ReadOnly Property IsWindows7 As Boolean?
        Get
            If Not _isWindows7.HasValue Then _
                _isWindows7 = (Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major = 6 AndAlso Environment.OSVersion.Version.Minor = 1)
            Return _isWindows7
        End Get
    End Property

    Public Shared ReadOnly Property IsWindows8 As Boolean?
        Get
            If Not _isWindows8.HasValue Then _
                _isWindows8 = (Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major = 6 AndAlso Environment.OSVersion.Version.Minor = 2)
            Return _isWindows8
        End Get
    End Property

    Public Shared ReadOnly Property IsWindows81 As Boolean?
        Get
            If Not _isWindows81.HasValue Then _
                _isWindows81 = (Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major = 6 AndAlso Environment.OSVersion.Version.Minor = 3)
            Return _isWindows81
        End Get
    End Property

    Public Shared ReadOnly Property IsWindows10 As Boolean?
        Get
            If Not _isWindows10.HasValue Then _
                _isWindows10 = (Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major = 10 AndAlso Environment.OSVersion.Version.Minor = 0)
            Return _isWindows10
        End Get
    End Property

    ''' <summary>
    ''' Major 5 compares the minor number, so 5.1 and 5.2 are true and 5.0 false; any other major is
    ''' true only above 5.
    ''' </summary>
    Public Shared ReadOnly Property IsWindowsXpOrAbove As Boolean?
        Get
            If Not _isWindowsXpOrAbove.HasValue Then
                ' XP is 5.1, so major 5 needs a minor of at least 1, and any major above 5 passes
                ' without a minor check. For example 5.2 gives True and 6.1 also gives True. Both
                ' branches repeat the Win32NT test, so the order of the two tests does not change
                ' the result.
                If Environment.OSVersion.Version.Major = 5 Then _
                    _isWindowsXpOrAbove = (Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Minor >= 1) _
                Else _
                    _isWindowsXpOrAbove = (Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major > 5)
            End If
            ' The field was set just above, so Value cannot throw; the same holds for the other
            ' OrAbove properties.
            Return New Boolean?(_isWindowsXpOrAbove.Value)
        End Get
    End Property

    Public Shared ReadOnly Property IsWindowsVistaOrAbove As Boolean?
        Get
            ' Only the major number matters here: 6.0, 6.3 and 10.0 give True, while 5.2 gives
            ' False.
            If Not _isWindowsVistaOrAbove.HasValue Then _
                _isWindowsVistaOrAbove = (Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major >= 6)
            Return New Boolean?(_isWindowsVistaOrAbove.Value)
        End Get
    End Property

    ''' <summary>
    ''' Major 6 compares the minor number: 6.2 gives true here and in IsWindows8orAbove, but false
    ''' in IsWindows81orAbove.
    ''' </summary>
    Public Shared ReadOnly Property IsWindows7orAbove As Boolean?
        Get
            If Not _isWindows7orAbove.HasValue Then
                ' The three branches cover major below 6, equal to 6 and above 6, so one of them
                ' always assigns the field. For example 6.1 takes the middle branch and gives
                ' True, and 10.0 takes the last.
                If Environment.OSVersion.Platform <> PlatformID.Win32NT OrElse Environment.OSVersion.Version.Major < 6 Then _
                    _isWindows7orAbove = False _
                Else If Environment.OSVersion.Version.Major = 6 Then _
                    _isWindows7orAbove = (Environment.OSVersion.Version.Minor >= 1) _
                Else If Environment.OSVersion.Version.Major > 6 Then _
                    _isWindows7orAbove = True
            End If
            Return New Boolean?(_isWindows7orAbove.Value)
        End Get
    End Property

    Public Shared ReadOnly Property IsWindows8orAbove As Boolean?
        Get
            If Not _isWindows8orAbove.HasValue Then
                ' Same shape as IsWindows7orAbove with a minor threshold of 2: 6.1 gives False,
                ' while 6.2 and 10.0 give True.
                If Environment.OSVersion.Platform <> PlatformID.Win32NT OrElse Environment.OSVersion.Version.Major < 6 Then _
                    _isWindows8orAbove = False _
                Else If Environment.OSVersion.Version.Major = 6 Then _
                    _isWindows8orAbove = (Environment.OSVersion.Version.Minor >= 2) _
                Else If Environment.OSVersion.Version.Major > 6 Then _
                    _isWindows8orAbove = True
            End If
            Return New Boolean?(_isWindows8orAbove.Value)
        End Get
    End Property

    Public Shared ReadOnly Property IsWindows81orAbove As Boolean?
        Get
            If Not _isWindows81orAbove.HasValue Then
                ' A minor threshold of 3 makes 6.2 False and 6.3 True. A process that sees 6.2
                ' because of the manifest rule therefore gets False here.
                If Environment.OSVersion.Platform <> PlatformID.Win32NT OrElse Environment.OSVersion.Version.Major < 6 Then _
                    _isWindows81orAbove = False _
                Else If Environment.OSVersion.Version.Major = 6 Then _
                    _isWindows81orAbove = (Environment.OSVersion.Version.Minor >= 3) _
                Else If Environment.OSVersion.Version.Major > 6 Then _
                    _isWindows81orAbove = True
            End If
            Return New Boolean?(_isWindows81orAbove.Value)
        End Get
    End Property

    Public Shared ReadOnly Property IsWindows10orAbove As Boolean?
        Get
            ' Only the major number is tested, so 10.0 gives True and 6.3 gives False.
            If Not _isWindows10orAbove.HasValue Then _
                _isWindows10orAbove = (Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major >= 10)
            Return New Boolean?(_isWindows10orAbove.Value)
        End Get
    End Property

    Public Shared ReadOnly Property IsThemingEnabled As Boolean?
        Get
            ' Reading IsWindowsVistaOrAbove here also fills its cache. When it is False,
            ' Application.RenderWithVisualStyles is never consulted.
            If Not IsWindowsVistaOrAbove.Value Then Return New Boolean?(False)
            ' The first result is kept, so read this only after Application.EnableVisualStyles; an
            ' earlier read fixes whatever it returned then for the process.
            If Not _isThemingEnabled.HasValue Then _isThemingEnabled = Application.RenderWithVisualStyles
            ' By this point the Vista test has passed and the field was set just above, so Value
            ' cannot throw.
            Return New Boolean?(_isThemingEnabled.Value)
        End Get
    End Property

#End Region

#Region "Convenience Properties"

    ''' <summary>
    ''' Every underlying property always holds a value, so these .Value calls do not throw.
    ''' </summary>
    Public Shared ReadOnly Property IsWindowsXpAndThemingBothAvailable As Boolean
        Get
            ' AndAlso skips IsThemingEnabled when the version test fails, so reading a convenience
            ' property does not always fill the theming cache.
            Return IsWindowsXp.Value AndAlso IsThemingEnabled.Value
        End Get
    End Property

    Public Shared ReadOnly Property IsWindowsVistaAndThemingBothAvailable As Boolean
        Get
            ' On any version other than 6.0 this returns False without reading the theming state.
            Return IsWindowsVista.Value AndAlso IsThemingEnabled.Value
        End Get
    End Property

    Public Shared ReadOnly Property IsWindowsXpOrAboveAndThemingBothAvailable As Boolean
        Get
            ' The version test runs first, so the XP-or-above cache is filled before the theming
            ' check.
            Return IsWindowsXpOrAbove.Value AndAlso IsThemingEnabled.Value
        End Get
    End Property

    Public Shared ReadOnly Property IsWindowsVistaOrAboveAndThemingBothAvailable As Boolean
        Get
            ' IsThemingEnabled already returns False below Vista, so this result always equals
            ' IsThemingEnabled.Value.
            Return IsWindowsVistaOrAbove.Value AndAlso IsThemingEnabled.Value
        End Get
    End Property

    Public Shared ReadOnly Property IsWindows8orAboveAndThemingBothAvailable As Boolean
        Get
            ' True only when the major is 6 with minor at least 2, or the major is above 6, and
            ' visual styles were being rendered on the first theming read.
            Return IsWindows8orAbove.Value AndAlso IsThemingEnabled.Value
        End Get
    End Property

    Public Shared ReadOnly Property IsWindows81orAboveAndThemingBothAvailable As Boolean
        Get
            ' The manifest note on the class applies here: a process reported as 6.2 gets False
            ' even when theming is on.
            Return IsWindows81orAbove.Value AndAlso IsThemingEnabled.Value
        End Get
    End Property

    Public Shared ReadOnly Property IsWindows10orAboveAndThemingBothAvailable As Boolean
        Get
            ' Requires major 10 or above on Win32NT, plus the cached theming answer.
            Return IsWindows10orAbove.Value AndAlso IsThemingEnabled.Value
        End Get
    End Property


#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Stays Nothing when the version matches none of the listed pairs, for example a major above
    ''' 10, and is then worked out again on every read.
    ''' </summary>
    Public Shared ReadOnly Property WindowsProductName As ProductName?
        Get
            ' Once a name is found it is cached, and the If chain below is skipped on later reads.
            If Not _windowsProductName.HasValue Then
                ' The chain is tested in version order and the first match wins. The eight pairs
                ' are distinct, so at most one can match. For example, version 6.3 fails the first
                ' six tests and stores Windows81. Each test reads an exact-version property, which
                ' fills that property's cache as a side effect.
                If IsWindows2000.Value Then _
                    _windowsProductName = ProductName.Windows2000 _
                Else If IsWindowsXp.Value Then _
                    _windowsProductName = ProductName.WindowsXP _
                Else If IsWindows2003.Value Then _
                    _windowsProductName = ProductName.Windows2003 _
                Else If IsWindowsVista.Value Then _
                    _windowsProductName = ProductName.WindowsVista _
                Else If IsWindows7.Value Then _
                    _windowsProductName = ProductName.Windows7 _
                Else If IsWindows8.Value Then _
                    _windowsProductName = ProductName.Windows8 _
                Else If IsWindows81.Value Then _
                    _windowsProductName = ProductName.Windows81 _
                Else If IsWindows10.Value Then _
                    _windowsProductName = ProductName.Windows10
            End If
            ' Callers must check HasValue, because a version outside the listed pairs or a
            ' non-Win32NT platform leaves this Nothing.
            Return _windowsProductName
        End Get
    End Property

#End Region

End Class
End Namespace
