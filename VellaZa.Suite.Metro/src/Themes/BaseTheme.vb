' Holds a theme's palette as colors, with matching GDI+ brushes and pens, and animates the accent
' color toward a target. Setting Colors.Accent recomputes every dependent color through the other
' color setters. Each of those setters disposes its old brush and pen in Brushes and Pens and
' creates new ones, then Accent calls MetroBackend.NotifySubscriptions. AnimateToAccent uses that
' same path: the ColorRamp raises ColorChanging, and the handler writes each step's color into
' Colors.Accent. The four nested holders reach the owning theme through the reference passed to
' their constructors, so the color setters need that theme's Brushes and Pens already in place.
Imports System.ComponentModel
Imports VellaZa.Suite.Metro.Forms.Controls.Internal

Namespace Themes
''' <summary>
''' Abstract base for concrete themes. It builds the four resource holders but assigns no colors or
''' fonts. Every brush, pen and font except the AccentSystem brush and pen stays Nothing until a
''' derived theme or caller sets Colors.Accent or the individual properties.
''' </summary>
Public MustInherit Class BaseTheme
    ' Members
    Private WithEvents colorRamp As ColorRamp

    ' Constructor
    Public Sub New()

        ' Store a reference to the parent theme
        _Colors = New BaseColors(Me)
        ' Colors is created before Brushes and Pens, but its setters write into them through the
        ' theme. That works only because the constructor assigns no colors; a color set placed
        ' before these two lines would dereference Nothing.
        _Brushes = New BaseBrushes(Me)
        _Pens = New BasePens(Me)
        ' Fonts are not loaded here; every BaseFonts property is Nothing until something assigns
        ' it.
        _Fonts = New BaseFonts(Me)

    End Sub

    ' Name
    Public Property Name As String

    ' Group
    Public Property Colors As BaseColors
    ''' <summary>
    ''' These holders have public setters. A replacement holder keeps the theme reference it was
    ''' built with, and a BaseColors setter writes into the Brushes and Pens of that referenced
    ''' theme, whichever theme holds the BaseColors.
    ''' </summary>
    Public Property Brushes As BaseBrushes
    Public Property Pens As BasePens
    Public Property Fonts As BaseFonts

    ''' <summary>
    ''' Protected Friend, so derived themes and code in this assembly can set it. Nothing in this
    ''' class writes it, so IsDefaultColor reads False until one of them does.
    ''' </summary>
    Protected Friend _isDefaultColor As Boolean

    ' Get if a theme has initialized Metro resources
    Public ReadOnly Property IsDefaultColor As Boolean
        Get
            Return _isDefaultColor
        End Get
    End Property


   ' Get if a theme is currently animating
    Public ReadOnly Property IsAnimating As Boolean
        Get
            ' Reads False until the first AnimateToAccent call, because the ramp is only created
            ' there.
            Return If(colorRamp IsNot Nothing, colorRamp.IsAnimating, False)
        End Get
    End Property

    '''<summary>
    '''Animate the current accent color to another color
    '''</summary>
    Public Sub AnimateToAccent(destinationColor As Color, Optional steps As Integer = 92)

        ' Steps is applied on every call. Later calls reuse the same ramp but use the step count
        ' they pass.
        If colorRamp Is Nothing Then
            ' Created on first use. Because the field is WithEvents, assigning it attaches
            ' colorRamp_ColorChanging through its Handles clause, so no AddHandler is needed.
            colorRamp = New ColorRamp With {.Steps = steps}
        Else
            ' Halting first means the step count, start and end colors below are changed on an
            ' idle ramp rather than while it is running.
            colorRamp.StopAnimation()
        End If
        colorRamp.Steps = steps
        ' The start is the accent as it is now, not the previous target. A call made mid-animation
        ' therefore continues from the in-between color last written by the ColorChanging handler.
        ' For example, partway from red to blue, a new call toward green ramps from that
        ' reddish-blue.
        colorRamp.StartColor = Colors.Accent
        ' Nothing compares the destination with the current accent, so a call whose target equals
        ' the present color still starts the ramp.
        colorRamp.EndColor = destinationColor
        ' Progress reaches the palette only through ColorChanging. Each event rebuilds every
        ' derived color, brush and pen and calls NotifySubscriptions.
        colorRamp.StartAnimation()

    End Sub

    '''<summary>
    '''Stop animating
    '''</summary>
    Public Sub StopAnimation()

        ' Does nothing before the first AnimateToAccent call. It calls the ramp's FinishAnimation,
        ' whereas AnimateToAccent calls StopAnimation before retargeting.
        If colorRamp IsNot Nothing Then colorRamp.FinishAnimation()

    End Sub

    '''<summary>
    '''Update the new accent color during animating
    '''</summary>
    Private Sub colorRamp_ColorChanging(sender As Object, e As ColorRamp.ColorChangedEventArgs) Handles colorRamp.ColorChanging

        ' Going through the Accent setter rather than the field is what makes each animation step
        ' recompute all derived colors, replace their brushes and pens, and notify subscribers.
        Colors.Accent = e.Color

    End Sub

    '''<summary>
    ''' Internal object that holds the current theme's colors
    ''' These should not be referenced by external controls because they
    ''' aren't updated after they change themes
    '''</summary>
    <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Advanced)>
    Public Class BaseColors
        ''' <summary>
        ''' Keeps a back-reference to the owning theme, which every setter uses to reach that
        ''' theme's Brushes and Pens. This holder stores only Color values and owns no GDI+ objects
        ''' itself.
        ''' </summary>
        Public Sub New(theme As BaseTheme)
            _baseTheme = theme
        End Sub

        Private _baseTheme As BaseTheme
        ''' <summary>
        ''' Read-only, so a holder always writes into the theme it was constructed with.
        ''' </summary>
        Public ReadOnly Property BaseTheme As BaseTheme
            Get
                Return _baseTheme
            End Get
        End Property

        ''' <summary>
        ''' Starts as Color.Empty, and the dependent colors keep their own initial values until
        ''' Accent is first set.
        ''' </summary>
        Private _accent As Color = Color.Empty
        ''' <summary>
        ''' DefaultValue, here and on the other color properties, tells designer serialization and
        ''' Reset which value counts as unchanged. The string is converted through the Color type
        ''' converter.
        ''' </summary>
        <Category("Appearance")>
        <ComponentModel.DefaultValue(GetType(Color), "0,0,0,0")>
        <ComponentModel.Browsable(True)>
        <Description("")>
        Public Property Accent As Color
            Get
                Return _accent
            End Get
            Set(value As Color)
                ' The fan-out below runs in a fixed order. AccentText is assigned before
                ' AccentGreyText, and ControlText before ControlGreyText, because each later value
                ' is built from the earlier property's new value. Every assignment goes through
                ' its own setter, so one Accent set disposes and recreates 18 brushes and 18 pens:
                ' its own pair, ten neutral roles and seven accent shades. The neutral roles are
                ' constants that do not depend on the incoming color.
                _accent = value

                ' Transform the Accents into something better for background colors
                AccentText = Color.White

                ' This should be the semi-transparent background color of any controls that need it a la disabled buttons
                AccentGreyText = color.FromArgb(40, AccentText)

                ' This is the transparent opaque color when everything is at idle and you don't need to add shading or anything
                Control = color.FromArgb(45, color.Black)

                ' This would be for a barely visible glow or tint of background color
                ControlLight = color.FromArgb(25, color.Black)

                ' This could be for a slight glow or light highlight
                ControlLightLight = color.FromArgb(11, color.Black)

                ' This color is often just slightly less visible than ControlDarkDark and is used for the background color of things because
                ' some people might have issues with having a background completely off
                ControlDark = color.FromArgb(70, color.Black)

                ' Low accent color for background of controls. Changing this can lead to less contrast of background elements.
                '   Good choices for darker themes are: 80, 100, 150
                '   Good choices for lighter themes are: 0, 10, 30, 45
                ControlDarkDark = color.FromArgb(120, color.Black)

                ' This should be the normal text color of a control when it is not focused.
                ControlText = color.Black

                ' This color should be halfway between the background color and a normal or disabled text color
                ControlGreyText = Utility.Color.ChangeColorBrightness(ControlText, 160)

                ' This color should, where bold lines need to be visible, take on a color to contrast against
                Glyph = Color.Black

                ' Dependant Brushes
                DisposeOld(BaseTheme.Brushes.Accent)
                ' By now the neutral roles hold translucent black or white from
                ' Color.FromArgb(alpha, base), which keeps the base RGB and replaces the alpha.
                ' Control is alpha 45, about 18% opaque black; ControlDarkDark is 120, about 47%;
                ' AccentGreyText is white at alpha 40. Accent's own brush and pen are replaced
                ' directly here, because no dependent property does it for them.
                BaseTheme.Brushes.Accent = New SolidBrush(_accent)

                ' Dependant Pens
                DisposeOld(BaseTheme.Pens.Accent)
                ' The old pen is disposed before it is replaced. Code that kept an earlier
                ' Pens.Accent must fetch it again after each change, including every animation
                ' step.
                BaseTheme.Pens.Accent = New Pen(_accent)

                ' The three light shades come from ControlPaint.Light with growing factors 0.33,
                ' 0.75 and 1.7. Unlike the dark shades below, they keep whatever alpha
                ' ControlPaint returns rather than a fixed one.
                AccentLight = ControlPaint.Light(_accent, 0.33F)
                AccentLightLight = ControlPaint.Light(_accent, 0.75F)
                AccentLightest = ControlPaint.Light(_accent, 1.7F)
                ' The dark shades are made translucent. AccentDark takes a barely darkened accent
                ' (factor 0.01) at alpha 128, about half opacity. AccentDarkDark uses factor 0.1
                ' at alpha 200, about 78%.
                AccentDark = color.FromArgb(128, ControlPaint.Dark(_accent, 0.01F))
                AccentDarkDark = color.FromArgb(200, ControlPaint.Dark(_accent, 0.1F))
                ' AccentContrast takes the RGB of whatever Utility.Color.GetContrastingColor
                ' returns for the accent and sets its alpha to 50.
                AccentContrast = color.FromArgb(50, Utility.Color.GetContrastingColor(_accent))
                ' AccentDisabled keeps the accent's own RGB at alpha 50, so an accent of A=255,
                ' R=0, G=120, B=215 becomes A=50 with the same RGB. The notification that follows
                ' runs only after every brush and pen above is rebuilt, so subscribers see a
                ' complete palette. Only Accent notifies; setting any other color alone updates
                ' its brush and pen silently.
                AccentDisabled = color.FromArgb(50, _accent)

                ' Notify the theme that a change needs to occur
                MetroBackend.NotifySubscriptions()

            End Set
        End Property

        ''' <summary>
        ''' Read-only here. Its value lives in the Protected Friend field below, and no setter in
        ''' this class derives a brush or pen from it, so Brushes.AccentSystem and Pens.AccentSystem
        ''' are kept separately.
        ''' </summary>
        <Category("")>
        <Description("")>
        <ComponentModel.Browsable(True)>
        <ComponentModel.DefaultValue(GetType(Color), "0,0,0,0")>
        Public ReadOnly Property AccentSystem As Color
            Get
                Return _accentSystem
            End Get
        End Property
        ''' <summary>
        ''' Starts as Color.Empty, and nothing in this class changes it.
        ''' </summary>
        Protected Friend _accentSystem As Color = Color.Empty


        <Category("")>
        <ComponentModel.DefaultValue(GetType(Color), "0,0,0,0")>
        <ComponentModel.Browsable(True)>
        <Description("")>
        Public Property AccentLight As Color
            Get
                Return _accentLight
            End Get
            Set(value As Color)
                ' Each dependent color setter follows one pattern: store the value, dispose the
                ' old brush and pen, then create new ones from the stored value. It neither
                ' notifies subscribers nor touches other colors.
                _accentLight = value

                ' Dependant Brushes
                DisposeOld(BaseTheme.Brushes.AccentLight)
                ' After DisposeOld above, any reference obtained earlier from Brushes.AccentLight
                ' points to a disposed brush and must be fetched again.
                BaseTheme.Brushes.AccentLight = New SolidBrush(_accentLight)

                ' Dependant Pens
                DisposeOld(BaseTheme.Pens.AccentLight)
                BaseTheme.Pens.AccentLight = New Pen(_accentLight)

            End Set
        End Property
        Private _accentLight As Color = Color.Empty

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Color), "0,0,0,0")>
        <ComponentModel.Browsable(True)>
        Public Property AccentLightLight As Color
            Get
                Return _accentLightLight
            End Get
            Set(value As Color)
                ' Accent assigns this with ControlPaint.Light factor 0.75. Setting it directly
                ' afterwards overrides only this shade, and the next Accent set overwrites it
                ' again.
                _accentLightLight = value

                ' Dependant Brushes
                DisposeOld(BaseTheme.Brushes.AccentLightLight)
                BaseTheme.Brushes.AccentLightLight = New SolidBrush(_accentLightLight)

                ' Dependant Pens
                DisposeOld(BaseTheme.Pens.AccentLightLight)
                BaseTheme.Pens.AccentLightLight = New Pen(_accentLightLight)

            End Set
        End Property
        Private _accentLightLight As Color = Color.Empty

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Color), "0,0,0,0")>
        <ComponentModel.Browsable(True)>
        Public Property AccentLightest As Color
            Get
                Return _accentLightest
            End Get
            Set(value As Color)
                ' Accent assigns this with the largest light factor, 1.7. Like every shade, a
                ' direct set lasts only until Accent changes.
                _accentLightest = value

                ' Dependant Brushes
                DisposeOld(BaseTheme.Brushes.AccentLightest)
                BaseTheme.Brushes.AccentLightest = New SolidBrush(_accentLightest)

                ' Dependant Pens
                DisposeOld(BaseTheme.Pens.AccentLightest)
                BaseTheme.Pens.AccentLightest = New Pen(_accentLightest)

            End Set
        End Property
        Private _accentLightest As Color = Color.Empty

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Color), "0,0,0,0")>
        <ComponentModel.Browsable(True)>
        Public Property AccentDark As Color
            Get
                Return _accentDark
            End Get
            Set(value As Color)
                ' Accent assigns this at alpha 128, so its brush and pen paint at about half
                ' opacity whatever accent is chosen.
                _accentDark = value

                ' Dependant Brushes
                DisposeOld(BaseTheme.Brushes.AccentDark)
                BaseTheme.Brushes.AccentDark = New SolidBrush(_accentDark)

                ' Dependant Pens
                DisposeOld(BaseTheme.Pens.AccentDark)
                BaseTheme.Pens.AccentDark = New Pen(_accentDark)

            End Set
        End Property
        Private _accentDark As Color = Color.Empty

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Color), "0,0,0,0")>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property AccentDarkDark As Color
            Get
                Return _accentDarkDark
            End Get
            Set(value As Color)
                ' Accent assigns this at alpha 200 after darkening by factor 0.1.
                _accentDarkDark = value

                ' Dependant Brushes
                DisposeOld(BaseTheme.Brushes.AccentDarkDark)
                BaseTheme.Brushes.AccentDarkDark = New SolidBrush(_accentDarkDark)

                ' Dependant Pens
                DisposeOld(BaseTheme.Pens.AccentDarkDark)
                BaseTheme.Pens.AccentDarkDark = New Pen(_accentDarkDark)

            End Set
        End Property
        Private _accentDarkDark As Color

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Color), "0,0,0,0")>
        <ComponentModel.Browsable(True)>
        Public Property AccentContrast As Color
            Get
                Return _accentContrast
            End Get
            Set(value As Color)
                ' Accent gives this a fixed alpha of 50, so its brush tints rather than covers
                ' what is beneath it.
                _accentContrast = value

                ' Dependant Brushes
                DisposeOld(BaseTheme.Brushes.AccentContrast)
                BaseTheme.Brushes.AccentContrast = New SolidBrush(_accentContrast)

                ' Dependant Pens
                DisposeOld(BaseTheme.Pens.AccentContrast)
                BaseTheme.Pens.AccentContrast = New Pen(_accentContrast)

            End Set
        End Property
        Private _accentContrast As Color = Color.Empty

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Color), "0,0,0,0")>
        <ComponentModel.Browsable(True)>
        Public Property AccentDisabled As Color
            Get
                Return _accentDisabled
            End Get
            Set(value As Color)
                ' Accent assigns this as the accent's RGB at alpha 50.
                _accentDisabled = value

                ' Dependant Brushes
                DisposeOld(BaseTheme.Brushes.AccentDisabled)
                BaseTheme.Brushes.AccentDisabled = New SolidBrush(_accentDisabled)

                ' Dependant Pens
                DisposeOld(BaseTheme.Pens.AccentDisabled)
                BaseTheme.Pens.AccentDisabled = New Pen(_accentDisabled)

            End Set
        End Property
        Private _accentDisabled As Color = Color.Empty

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Color), "0,0,0,0")>
        <ComponentModel.Browsable(True)>
        Public Property AccentText As Color
            Get
                Return _accentText
            End Get
            Set(value As Color)
                ' Accent sets this to opaque white on every change, before AccentGreyText reads
                ' it.
                _accentText = value

                ' Dependant Brushes
                DisposeOld(BaseTheme.Brushes.AccentText)
                BaseTheme.Brushes.AccentText = New SolidBrush(_accentText)

                ' Dependant Pens
                DisposeOld(BaseTheme.Pens.AccentText)
                BaseTheme.Pens.AccentText = New Pen(_accentText)

            End Set
        End Property
        Private _accentText As Color = Color.Empty

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Color), "0,0,0,0")>
        <ComponentModel.Browsable(True)>
        Public Property AccentGreyText As Color
            Get
                Return _accentGreyText
            End Get
            Set(value As Color)
                ' Accent builds this from AccentText at alpha 40. A direct set of AccentText alone
                ' does not refresh it.
                _accentGreyText = value

                ' Dependant Brushes
                DisposeOld(BaseTheme.Brushes.AccentGreyText)
                BaseTheme.Brushes.AccentGreyText = New SolidBrush(_accentGreyText)

                ' Dependant Pens
                DisposeOld(BaseTheme.Pens.AccentGreyText)
                BaseTheme.Pens.AccentGreyText = New Pen(_accentGreyText)

            End Set
        End Property
        Private _accentGreyText As Color = Color.Empty

        ''' <summary>
        ''' Unlike its neighbours, this defaults to White in both the field and the DefaultValue
        ''' attribute. Accent still overwrites it with 45-alpha black on every set.
        ''' </summary>
        <Category("")>
        <ComponentModel.DefaultValue(GetType(Color), "White")>
        <ComponentModel.Browsable(True)>
        Public Property Control As Color
            Get
                Return _control
            End Get
            Set(value As Color)
                _control = value

                ' Dependant Brushes
                DisposeOld(BaseTheme.Brushes.Control)
                ' Brushes.Control has a Friend setter, which this assignment can use because both
                ' classes live in the same assembly.
                BaseTheme.Brushes.Control = New SolidBrush(_control)

                ' Dependant Pens
                DisposeOld(BaseTheme.Pens.Control)
                BaseTheme.Pens.Control = New Pen(_control)

            End Set
        End Property
        Private _control As Color = Color.White

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Color), "0,0,0,0")>
        <ComponentModel.Browsable(True)>
        <Description("")>
        Public Property ControlLight As Color
            Get
                Return _controlLight
            End Get
            Set(value As Color)
                ' Accent sets this to black at alpha 25, about 10% opacity.
                _controlLight = value

                ' Dependant Brushes
                DisposeOld(BaseTheme.Brushes.ControlLight)
                BaseTheme.Brushes.ControlLight = New SolidBrush(_controlLight)

                ' Dependant Pens
                DisposeOld(BaseTheme.Pens.ControlLight)
                BaseTheme.Pens.ControlLight = New Pen(_controlLight)

            End Set
        End Property
        Private _controlLight As Color = Color.Empty

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Color), "0,0,0,0")>
        <ComponentModel.Browsable(True)>
        Public Property ControlLightLight As Color
            Get
                Return _controlLightLight
            End Get
            Set(value As Color)
                ' Accent sets this to black at alpha 11, about 4% opacity, the faintest of the
                ' neutral tints.
                _controlLightLight = value

                ' Dependant Brushes
                DisposeOld(BaseTheme.Brushes.ControlLightLight)
                BaseTheme.Brushes.ControlLightLight = New SolidBrush(_controlLightLight)

                ' Dependant Pens
                DisposeOld(BaseTheme.Pens.ControlLightLight)
                BaseTheme.Pens.ControlLightLight = New Pen(_controlLightLight)

            End Set
        End Property
        Private _controlLightLight As Color = Color.Empty

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Color), "0,0,0,0")>
        <ComponentModel.Browsable(True)>
        Public Property ControlDark As Color
            Get
                Return _controlDark
            End Get
            Set(value As Color)
                ' Accent sets this to black at alpha 70, about 27% opacity, between ControlLight
                ' and ControlDarkDark.
                _controlDark = value

                ' Dependant Brushes
                DisposeOld(BaseTheme.Brushes.ControlDark)
                BaseTheme.Brushes.ControlDark = New SolidBrush(_controlDark)

                ' Dependant Pens
                DisposeOld(BaseTheme.Pens.ControlDark)
                BaseTheme.Pens.ControlDark = New Pen(_controlDark)

            End Set
        End Property
        Private _controlDark As Color = Color.Empty

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Color), "0,0,0,0")>
        <ComponentModel.Browsable(True)>
        Public Property ControlDarkDark As Color
            Get
                Return _controlDarkDark
            End Get
            Set(value As Color)
                ' Accent sets this to black at alpha 120, about 47% opacity, the strongest of the
                ' neutral tints.
                _controlDarkDark = value

                ' Dependant Brushes
                DisposeOld(BaseTheme.Brushes.ControlDarkDark)
                BaseTheme.Brushes.ControlDarkDark = New SolidBrush(_controlDarkDark)

                ' Dependant Pens
                DisposeOld(BaseTheme.Pens.ControlDarkDark)
                BaseTheme.Pens.ControlDarkDark = New Pen(_controlDarkDark)

            End Set
        End Property
        Private _controlDarkDark As Color = Color.Empty

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Color), "0,0,0,0")>
        <ComponentModel.Browsable(True)>
        Public Property ControlText As Color
            Get
                Return _controlText
            End Get
            Set(value As Color)
                ' Accent sets this to opaque black before ControlGreyText is computed from it.
                _controlText = value

                ' Dependant Brushes
                DisposeOld(BaseTheme.Brushes.ControlText)
                BaseTheme.Brushes.ControlText = New SolidBrush(_controlText)

                ' Dependant Pens
                DisposeOld(BaseTheme.Pens.ControlText)
                BaseTheme.Pens.ControlText = New Pen(_controlText)

            End Set
        End Property
        Private _controlText As Color = Color.Empty

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Color), "0,0,0,0")>
        <ComponentModel.Browsable(True)>
        Public Property ControlGreyText As Color
            Get
                Return _controlGreyText
            End Get
            Set(value As Color)
                ' Accent computes this by passing the ControlText just set, with 160, to
                ' Utility.Color.ChangeColorBrightness. Changing ControlText directly does not
                ' recompute it.
                _controlGreyText = value

                ' Dependant Brushes
                DisposeOld(BaseTheme.Brushes.ControlGreyText)
                BaseTheme.Brushes.ControlGreyText = New SolidBrush(_controlGreyText)

                ' Dependant Pens
                DisposeOld(BaseTheme.Pens.ControlGreyText)
                BaseTheme.Pens.ControlGreyText = New Pen(_controlGreyText)

            End Set
        End Property
        Private _controlGreyText As Color = Color.Empty

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Color), "0,0,0,0")>
        <ComponentModel.Browsable(True)>
        Public Property Glyph As Color
            Get
                Return _glyph
            End Get
            Set(value As Color)
                ' Accent sets this to opaque black on every change.
                _glyph = value

                ' Dependant Brushes
                DisposeOld(BaseTheme.Brushes.Glyph)
                BaseTheme.Brushes.Glyph = New SolidBrush(_glyph)

                ' Dependant Pens
                DisposeOld(BaseTheme.Pens.Glyph)
                BaseTheme.Pens.Glyph = New Pen(_glyph)

            End Set
        End Property
        Private _glyph As Color = Color.Empty

        ''' <summary>
        ''' Tolerates Nothing, so the first set of each property creates a brush or pen without
        ''' disposing anything. It disposes whatever is currently stored, including a brush or pen a
        ''' caller assigned directly into Brushes or Pens. Those holders therefore own their
        ''' contents once assigned. The AccentSystem brush and pen, which default to the shared
        ''' DodgerBlue instances, are never passed here.
        ''' </summary>
        Private Shared Sub DisposeOld(item As IDisposable)
            If item IsNot Nothing Then item.Dispose()
        End Sub

    End Class

    '''<summary>
    ''' Internal object that holds the current theme's brushes
    ''' These should not be referenced by external controls because they
    ''' aren't updated after they change themes
    '''</summary>
    <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Advanced)>
    Public Class BaseBrushes
        ''' <summary>
        ''' Stores brushes only; it never creates or disposes them. BaseColors setters replace these
        ''' properties and dispose the previous values.
        ''' </summary>
        Public Sub New(theme As BaseTheme)
            _baseTheme = theme
        End Sub

        Private _baseTheme As BaseTheme
        Public ReadOnly Property BaseTheme As BaseTheme
            Get
                Return _baseTheme
            End Get
        End Property

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Brush), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property Accent As Brush
            Get
                ' Assigning here does not dispose the previous brush. A brush set here is disposed
                ' by BaseColors the next time the matching color or Accent changes.
                Return _accent
            End Get
            Set(value As Brush)
                _accent = value
            End Set
        End Property
        Private _accent As Brush

        <Category("")>
        <Description("")>
        <ComponentModel.Browsable(True)>
        <ComponentModel.DefaultValue(GetType(Brush), Nothing)>
        Public ReadOnly Property AccentSystem As Brush
            Get
                Return _accentSystem
            End Get
        End Property
        ''' <summary>
        ''' Defaults to the shared Drawing.Brushes.DodgerBlue instance. This holder never replaces
        ''' it, and nothing in BaseColors touches it.
        ''' </summary>
        Protected Friend _accentSystem As Brush = Drawing.Brushes.DodgerBlue

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Brush), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property AccentLight As Brush
            Get
                ' Nothing until Accent or AccentLight is first set on Colors.
                Return _accentLight
            End Get
            Set(value As Brush)
                _accentLight = value
            End Set
        End Property
        Private _accentLight As Brush

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Brush), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property AccentLightLight As Brush
            Get
                Return _accentLightLight
            End Get
            Set(value As Brush)
                _accentLightLight = value
            End Set
        End Property
        Private _accentLightLight As Brush

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Brush), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property AccentLightest As Brush
            Get
                Return _accentLightest
            End Get
            Set(value As Brush)
                _accentLightest = value
            End Set
        End Property
        Private _accentLightest As Brush

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Brush), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property AccentDark As Brush
            Get
                Return _accentDark
            End Get
            Set(value As Brush)
                _accentDark = value
            End Set
        End Property
        Private _accentDark As Brush

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Brush), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property AccentDarkDark As Brush
            Get
                Return _accentDarkDark
            End Get
            Set(value As Brush)
                _accentDarkDark = value
            End Set
        End Property
        Private _accentDarkDark As Brush

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Brush), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property AccentContrast As Brush
            Get
                Return _accentContrast
            End Get
            Set(value As Brush)
                _accentContrast = value
            End Set
        End Property
        Private _accentContrast As Brush

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Brush), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property AccentDisabled As Brush
            Get
                Return _accentDisabled
            End Get
            Set(value As Brush)
                _accentDisabled = value
            End Set
        End Property
        Private _accentDisabled As Brush

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Brush), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property AccentText As Brush
            Get
                Return _accentText
            End Get
            Set(value As Brush)
                _accentText = value
            End Set
        End Property
        Private _accentText As Brush

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Brush), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property AccentGreyText As Brush
            Get
                Return _accentGreyText
            End Get
            Set(value As Brush)
                _accentGreyText = value
            End Set
        End Property
        Private _accentGreyText As Brush

        ''' <summary>
        ''' Its setter is Friend, so only code in this assembly can replace this brush, while the
        ''' other brush roles can be set from outside.
        ''' </summary>
        <Category("")>
        <ComponentModel.DefaultValue(GetType(Brush), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property Control As Brush
            Get
                Return _control
            End Get
            Friend Set(value As Brush)
                _control = value
            End Set
        End Property
        Private _control As Brush

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Brush), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property ControlLight As Brush
            Get
                Return _controlLight
            End Get
            Set(value As Brush)
                _controlLight = value
            End Set
        End Property
        Private _controlLight As Brush

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Brush), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property ControlLightLight As Brush
            Get
                Return _controlLightLight
            End Get
            Set(value As Brush)
                _controlLightLight = value
            End Set
        End Property
        Private _controlLightLight As Brush

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Brush), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property ControlDark As Brush
            Get
                Return _controlDark
            End Get
            Set(value As Brush)
                _controlDark = value
            End Set
        End Property
        Private _controlDark As Brush

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Brush), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property ControlDarkDark As Brush
            Get
                Return _controlDarkDark
            End Get
            Set(value As Brush)
                _controlDarkDark = value
            End Set
        End Property
        Private _controlDarkDark As Brush

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Brush), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property ControlText As Brush
            Get
                Return _controlText
            End Get
            Set(value As Brush)
                _controlText = value
            End Set
        End Property
        Private _controlText As Brush

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Brush), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property ControlGreyText As Brush
            Get
                Return _controlGreyText
            End Get
            Set(value As Brush)
                _controlGreyText = value
            End Set
        End Property
        Private _controlGreyText As Brush

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Brush), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property Glyph As Brush
            Get
                ' Like every role except AccentSystem, this stays Nothing until the matching color
                ' is first set.
                Return _glyph
            End Get
            Set(value As Brush)
                _glyph = value
            End Set
        End Property
        Private _glyph As Brush

    End Class

    '''<summary>
    ''' Internal object that holds the current theme's pens
    ''' These should not be referenced by external controls because they
    ''' aren't updated after they change themes
    '''</summary>
    <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
    Public Class BasePens
        ''' <summary>
        ''' Matches BaseBrushes role for role, with the same ownership: BaseColors disposes each pen
        ''' before replacing it. Its EditorBrowsable state is Never rather than Advanced, so editors
        ''' hide it entirely.
        ''' </summary>
        Public Sub New(theme As BaseTheme)
            _baseTheme = theme
        End Sub

        Private _baseTheme As BaseTheme
        Public ReadOnly Property BaseTheme As BaseTheme
            Get
                Return _baseTheme
            End Get
        End Property

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Pen), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property Accent As Pen
            Get
                ' Assigning here does not dispose the previous pen. The next Colors.Accent set
                ' disposes whatever pen is stored.
                Return _accent
            End Get
            Set(value As Pen)
                _accent = value
            End Set
        End Property
        Private _accent As Pen

        <Category("")>
        <Description("")>
        <ComponentModel.Browsable(True)>
        <ComponentModel.DefaultValue(GetType(Pen), Nothing)>
        Public ReadOnly Property AccentSystem As Pen
            Get
                Return _accentSystem
            End Get
        End Property
        ''' <summary>
        ''' Defaults to the shared Drawing.Pens.DodgerBlue instance, which no setter in this class
        ''' replaces or disposes.
        ''' </summary>
        Protected Friend _accentSystem As Pen = Drawing.Pens.DodgerBlue

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Pen), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property AccentLight As Pen
            Get
                Return _accentLight
            End Get
            Set(value As Pen)
                _accentLight = value
            End Set
        End Property
        Private _accentLight As Pen

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Pen), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property AccentLightLight As Pen
            Get
                Return _accentLightLight
            End Get
            Set(value As Pen)
                _accentLightLight = value
            End Set
        End Property
        Private _accentLightLight As Pen

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Pen), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property AccentLightest As Pen
            Get
                Return _accentLightest
            End Get
            Set(value As Pen)
                _accentLightest = value
            End Set
        End Property
        Private _accentLightest As Pen

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Pen), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property AccentDark As Pen
            Get
                Return _accentDark
            End Get
            Set(value As Pen)
                _accentDark = value
            End Set
        End Property
        Private _accentDark As Pen

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Pen), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property AccentDarkDark As Pen
            Get
                Return _accentDarkDark
            End Get
            Set(value As Pen)
                _accentDarkDark = value
            End Set
        End Property
        Private _accentDarkDark As Pen

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Pen), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property AccentContrast As Pen
            Get
                Return _accentContrast
            End Get
            Set(value As Pen)
                _accentContrast = value
            End Set
        End Property
        Private _accentContrast As Pen

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Pen), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property AccentDisabled As Pen
            Get
                Return _accentDisabled
            End Get
            Set(value As Pen)
                _accentDisabled = value
            End Set
        End Property
        Private _accentDisabled As Pen

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Pen), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property AccentText As Pen
            Get
                Return _accentText
            End Get
            Set(value As Pen)
                _accentText = value
            End Set
        End Property
        Private _accentText As Pen

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Pen), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property AccentGreyText As Pen
            Get
                Return _accentGreyText
            End Get
            Set(value As Pen)
                _accentGreyText = value
            End Set
        End Property
        Private _accentGreyText As Pen

        ''' <summary>
        ''' Unlike the Control brush, this pen has a public setter.
        ''' </summary>
        <Category("")>
        <ComponentModel.DefaultValue(GetType(Pen), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property Control As Pen
            Get
                Return _control
            End Get
            Set(value As Pen)
                _control = value
            End Set
        End Property
        Private _control As Pen

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Pen), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property ControlLight As Pen
            Get
                Return _controlLight
            End Get
            Set(value As Pen)
                _controlLight = value
            End Set
        End Property
        Private _controlLight As Pen

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Pen), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property ControlLightLight As Pen
            Get
                Return _controlLightLight
            End Get
            Set(value As Pen)
                _controlLightLight = value
            End Set
        End Property
        Private _controlLightLight As Pen

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Pen), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property ControlDark As Pen
            Get
                Return _controlDark
            End Get
            Set(value As Pen)
                _controlDark = value
            End Set
        End Property
        Private _controlDark As Pen

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Pen), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property ControlDarkDark As Pen
            Get
                Return _controlDarkDark
            End Get
            Set(value As Pen)
                _controlDarkDark = value
            End Set
        End Property
        Private _controlDarkDark As Pen

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Pen), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property ControlText As Pen
            Get
                Return _controlText
            End Get
            Set(value As Pen)
                _controlText = value
            End Set
        End Property
        Private _controlText As Pen

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Pen), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property ControlGreyText As Pen
            Get
                Return _controlGreyText
            End Get
            Set(value As Pen)
                _controlGreyText = value
            End Set
        End Property
        Private _controlGreyText As Pen

        <Category("")>
        <ComponentModel.DefaultValue(GetType(Pen), Nothing)>
        <Description("")>
        <ComponentModel.Browsable(True)>
        Public Property Glyph As Pen
            Get
                Return _glyph
            End Get
            Set(value As Pen)
                _glyph = value
            End Set
        End Property
        Private _glyph As Pen

    End Class

    '''<summary>
    ''' Internal object that holds the current theme's fonts
    ''' These should be referenced directly without touching FontManager
    '''</summary>
    Public Class BaseFonts
        ''' <summary>
        ''' Nothing here creates or disposes fonts. Every property starts as Nothing, and no color
        ''' change or animation touches them.
        ''' </summary>
        Public Sub New(theme As BaseTheme)
            _baseTheme = theme
        End Sub

        Private _baseTheme As BaseTheme
        Public ReadOnly Property BaseTheme As BaseTheme
            Get
                Return _baseTheme
            End Get
        End Property
        Public Property Header1 As Font
        Public Property Header2 As Font
        Public Property Header3 As Font
        Public Property Header4 As Font
        Public Property Section As Font
        Public Property Caption As Font
        Public Property Body As Font
        ''' <summary>
        ''' A font property separate from Colors.Glyph; setting the Glyph color does not affect it.
        ''' </summary>
        Public Property Glyph As Font

        ''' <summary>
        ''' One-character string constants, one per window-button role. Nothing in this class draws
        ''' them or ties them to a font.
        ''' </summary>
        Public Class Glyphs
            Public Const WINDOWBUTTON_CLOSE As String = "r"
            Public Const WINDOWBUTTON_MINIMIZE As String = "0"
            Public Const WINDOWBUTTON_MAXIMIZE As String = "1"
            Public Const WINDOWBUTTON_RESTORE As String = "2"
            Public Const WINDOWBUTTON_HELP As String = "s"
            Public Const WINDOWBUTTON_DROPDOWN As String = "6"
        End Class

    End Class

End Class
End Namespace
