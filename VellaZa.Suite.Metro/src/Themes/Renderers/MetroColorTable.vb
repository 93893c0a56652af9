Imports VellaZa.Suite.Metro.Themes

Namespace Themes.Renderers

    ''' <summary>
    ''' Colour table for ProfessionalColorTable consumers. The constructor first assigns fixed
    ''' defaults, then overwrites most of them from ActiveTheme.Colors, and the later assignment
    ''' wins. Color is a structure, so the values are copied once and do not follow later theme
    ''' changes.
    ''' </summary>
    Public Class MetroColorTable : Inherits ProfessionalColorTable

        ''' <summary>
        ''' Starts as White and is overwritten in the constructor by the desktop window manager's
        ''' colorization colour; none of the colour overrides below return this field.
        ''' </summary>
        Private colorizationColor As Color = Color.White

        ''' <summary>
        ''' Every backing field is written in two passes. The plain assignments give each property a
        ''' value even where the theme block leaves it alone, and the With block then replaces a
        ''' subset with theme accents or SystemColors. Moving a fixed default below the With block
        ''' would let it win over the theme value.
        ''' </summary>
        Public Sub New()

            ' For each property overridden here, the base table's own colour is never consulted,
            ' because the override returns a field of this class instead.
            MyBase.New()

            'Standard Internal Colors
            _toolStripBorder = Color.FromArgb(0, 242, 242, 242)
            ' FromArgb takes alpha as its first argument, and every value in this tool strip group
            ' passes zero, so each colour is fully transparent whatever its red, green and blue
            ' parts are.
            _toolStripDropDownBackground = Color.FromArgb(0, 253, 253, 253)
            _toolStripGradientBegin = Color.FromArgb(0, 252, 252, 252)
            _toolStripGradientMiddle = Color.FromArgb(0, 248, 248, 248)
            _toolStripGradientEnd = Color.FromArgb(0, 240, 240, 240)
            _toolStripPanelGradientBegin = Color.FromArgb(0, 240, 240, 240)
            _toolStripPanelGradientEnd = Color.FromArgb(0, 252, 252, 252)
            _toolStripContentPanelGradientBegin = Color.FromArgb(0, 63, 0, 64)
            _toolStripContentPanelGradientEnd = Color.FromArgb(0, 252, 252, 252)
            ' Both status strip values are replaced by the theme accent below.
            _statusStripGradientBegin = SystemColors.ButtonFace
            _statusStripGradientEnd = Color.FromArgb(255, 252, 252, 252)

            ' All checked-button colours, plus the pressed highlight, pressed highlight border and
            ' pressed border, keep this Purple. The pressed gradients are replaced below.
            _buttonCheckedHighlightBorder = Color.Purple
            ' The theme block never assigns a checked-button field, so a checked item draws with
            ' purple highlight, border and gradient under any active theme.
            _buttonCheckedHighlight = Color.Purple
            _buttonCheckedGradientBegin = Color.Purple
            _buttonCheckedGradientMiddle = Color.Purple
            _buttonCheckedGradientEnd = Color.Purple
            _buttonPressedHighlight = Color.Purple
            _buttonPressedHighlightBorder = Color.Purple
            _buttonPressedBorder = Color.Purple
            _buttonPressedGradientBegin = Color.Purple
            _buttonPressedGradientMiddle = Color.Purple
            _buttonPressedGradientEnd = Color.Purple

            ' Selected border and selected highlight are replaced below, while the selected
            ' highlight border keeps Purple.
            _buttonSelectedBorder = Color.Orange
            _buttonSelectedHighlight = Color.Purple
            _buttonSelectedHighlightBorder = Color.Purple
            ' After both theme passes the selected gradient runs Window, Window, AccentLightLight
            ' and the pressed gradient runs AccentLightLight, Window, Window, so the two sweeps go
            ' in opposite directions.
            _buttonSelectedGradientBegin = Color.Purple
            _buttonSelectedGradientMiddle = Color.Purple
            _buttonSelectedGradientEnd = Color.Purple

            'Checkbox
            _checkBackground = Color.FromArgb(255, 196, 225, 255)
            ' Only the pressed value survives; background and selected are replaced by accent
            ' colours below.
            _checkPressedBackground = Color.FromArgb(255, 153, 204, 255)
            _checkSelectedBackground = Color.FromArgb(255, 153, 204, 255)

            'Resizing grip
            _gripLight = SystemColors.Window
            ' Grip colours are never taken from the theme.
            _gripDark = Color.FromArgb(255, 184, 184, 184)

            'Menu headline
            _imageMarginGradientBegin = Color.FromArgb(255, 252, 252, 252)
            ' Both image margin sets are replaced by AccentLightest below.
            _imageMarginGradientMiddle = Color.FromArgb(255, 248, 248, 248)
            _imageMarginGradientEnd = SystemColors.Control

            'Menu headline in menu with icons displayed
            _imageMarginRevealedGradientBegin = Color.FromArgb(255, 249, 249, 249)
            _imageMarginRevealedGradientMiddle = Color.WhiteSmoke
            _imageMarginRevealedGradientEnd = Color.FromArgb(255, 242, 242, 242)

            'Border
            _menuBorder = Color.Gray
            _menuItemBorder = SystemColors.Highlight

            'Pressed
            _menuItemPressedGradientBegin = Color.FromArgb(255, 252, 252, 252)
            ' Replaced below by an AccentLightLight to Window gradient.
            _menuItemPressedGradientMiddle = Color.WhiteSmoke
            _menuItemPressedGradientEnd = Color.FromArgb(255, 248, 248, 248)

            'Selected

            _menuItemSelected = Color.FromArgb(255, 196, 225, 255)
            ' MenuItemSelected is replaced below, while the selected gradient keeps this light
            ' blue.
            _menuItemSelectedGradientBegin = Color.FromArgb(255, 194, 224, 255)
            _menuItemSelectedGradientEnd = Color.FromArgb(255, 194, 224, 255)

            ' The menu strip begin is replaced below, but the end and the rafting container
            ' colours stay as set here.
            _menuStripGradientBegin = SystemColors.ButtonFace
            _menuStripGradientEnd = Color.FromArgb(255, 252, 252, 252)
            ' The overflow button gradient is fully transparent.
            _overflowButtonGradientBegin = Color.Transparent
            _overflowButtonGradientMiddle = Color.Transparent
            _overflowButtonGradientEnd = Color.Transparent
            _raftingContainerGradientBegin = SystemColors.ButtonFace
            _raftingContainerGradientEnd = Color.FromArgb(255, 252, 252, 252)
            _separatorLight = Color.FromArgb(255, 189, 189, 189)
            _separatorDark = SystemColors.ButtonHighlight

            ' The query runs each time a table is constructed, before the theme block, and its
            ' result is only stored in the field.
            colorizationColor = Utility.SystemParameters.DesktopWindowManager.ColorizationColor

            'Get ActiveTheme Colors
            With ActiveTheme.Colors

                ' ActiveTheme must be set before a table is built. This value is assigned again
                ' further down, and that later .Accent wins.
                _toolStripGradientEnd = .AccentLightest

                ' Not reassigned later, so ButtonSelectedBorder returns AccentLightLight, the same
                ' colour as the end of the final selected gradient and the start of the pressed
                ' gradient.
                _buttonSelectedBorder = .AccentLightLight
                'Draws a rectangle
                _buttonSelectedHighlight = .AccentLight

                'Selected with Mouse over

                _buttonSelectedGradientBegin = .AccentLightest
                ' Both selected-gradient values set here are overwritten a few lines below.
                _buttonSelectedGradientMiddle = .AccentLightest

                _buttonSelectedGradientEnd = SystemColors.Window

                'Button pressed -> mouse down
                _buttonPressedGradientBegin = .AccentLightLight

                'Left - Middle
                _buttonPressedGradientMiddle = SystemColors.Window

                'Middle - Right
                _buttonPressedGradientEnd = SystemColors.Window

                ' These overwrite the selected gradient set above, so the final sweep runs Window,
                ' Window, AccentLightLight.
                _buttonSelectedGradientBegin = SystemColors.Window
                _buttonSelectedGradientMiddle = SystemColors.Window
                _buttonSelectedGradientEnd = .AccentLightLight

                'ToolBar BorderColor
                _menuBorder = .Accent
                ' The menu strip begin is taken from the theme like the rest of the block.
                ' The gradient ends in the 252 grey set earlier.
                _menuStripGradientBegin = .AccentLightest

                _menuItemBorder = .Accent

                ' The pressed menu item runs AccentLightLight, Window, Window, the same as a
                ' pressed button.
                _menuItemPressedGradientBegin = .AccentLightLight

                ' Middle and end are both Window, so after the AccentLightLight start the rest of
                ' the pressed item's gradient has no colour change.
                _menuItemPressedGradientMiddle = SystemColors.Window
                _menuItemPressedGradientEnd = SystemColors.Window

                ' The renderer's accentBrush takes its colour from this value.
                _menuItemSelected = .AccentLightLight

                ' Checked items draw on plain Accent, while CheckSelectedBackground becomes
                ' AccentDark two lines down.
                _checkBackground = .Accent

                _checkSelectedBackground = .AccentDark
                ' Begin, middle and end are equal, so the strip background is solid accent.
                _toolStripGradientBegin = .Accent
                _toolStripGradientMiddle = .Accent
                _toolStripGradientEnd = .Accent

                ' A transparent border colour means no visible border line.
                _toolStripBorder = Color.Transparent

                'Iconmargin on the left side of the item
                _imageMarginGradientBegin = .AccentLightest
                ' All three values are equal, so the icon margin is a solid fill, with or without
                ' icons revealed.
                _imageMarginGradientMiddle = .AccentLightest
                _imageMarginGradientEnd = .AccentLightest

                _imageMarginRevealedGradientBegin = .AccentLightest
                _imageMarginRevealedGradientMiddle = .AccentLightest
                _imageMarginRevealedGradientEnd = .AccentLightest

                'Complete Separator = SeparatorLight -> SeparatorDark
                _separatorLight = Color.Transparent
                ' Only the dark line of each separator shows. In drop-down menus the renderer also
                ' draws its own AccentLight line.
                _separatorDark = .AccentLightLight

                ' Equal begin and end give a solid accent status strip.
                _statusStripGradientBegin = .Accent
                ' Last theme assignment. Values written after the fixed defaults win, so a new
                ' theme-driven colour belongs in this block rather than above it.
                _statusStripGradientEnd = .Accent


            End With

        End Sub

        ''' <summary>
        ''' Each override returns its backing field unchanged, and nothing is computed on read.
        ''' </summary>
        Public Overrides ReadOnly Property ToolStripBorder() As Color
            Get

                ' Returns Color.Transparent, written in the theme block over the alpha-zero
                ' default.
                Return Me._toolStripBorder

            End Get
        End Property

        ''' <summary>
        ''' Returns the alpha-zero default written first in the constructor, because the theme block
        ''' has no assignment for this field.
        ''' </summary>
        Public Overrides ReadOnly Property ToolStripDropDownBackground() As Color
            Get

                Return Me._toolStripDropDownBackground

            End Get
        End Property

        Public Overrides ReadOnly Property ToolStripGradientBegin() As Color
            Get

                Return Me._toolStripGradientBegin

            End Get
        End Property

        ''' <summary>
        ''' Returns Accent. The constructor writes this field three times, a grey default, then
        ''' AccentLightest, then Accent, and the last write stands.
        ''' </summary>
        Public Overrides ReadOnly Property ToolStripGradientEnd() As Color
            Get

                Return Me._toolStripGradientEnd

            End Get
        End Property

        Public Overrides ReadOnly Property ToolStripGradientMiddle() As Color
            Get

                Return Me._toolStripGradientMiddle

            End Get
        End Property

        ''' <summary>
        ''' Returns the alpha-zero default, as does ToolStripPanelGradientEnd, since the theme block
        ''' leaves both untouched.
        ''' </summary>
        Public Overrides ReadOnly Property ToolStripPanelGradientBegin() As Color
            Get

                Return Me._toolStripPanelGradientBegin

            End Get
        End Property

        Public Overrides ReadOnly Property ToolStripPanelGradientEnd() As Color
            Get

                Return Me._toolStripPanelGradientEnd

            End Get
        End Property

        ''' <summary>
        ''' Returns the alpha-zero default. The theme block reassigns neither of the content panel
        ''' colours.
        ''' </summary>
        Public Overrides ReadOnly Property ToolStripContentPanelGradientBegin() As Color
            Get

                Return Me._toolStripContentPanelGradientBegin

            End Get
        End Property

        Public Overrides ReadOnly Property ToolStripContentPanelGradientEnd() As Color
            Get

                Return Me._toolStripContentPanelGradientEnd

            End Get
        End Property

        Public Overrides ReadOnly Property StatusStripGradientBegin() As Color
            Get

                Return Me._statusStripGradientBegin

            End Get
        End Property

        ''' <summary>
        ''' Returns Accent, which replaced the opaque 252 grey default.
        ''' </summary>
        Public Overrides ReadOnly Property StatusStripGradientEnd() As Color
            Get

                Return Me._statusStripGradientEnd

            End Get
        End Property

        Public Overrides ReadOnly Property ButtonCheckedHighlightBorder() As Color
            Get

                Return Me._buttonCheckedHighlightBorder

            End Get
        End Property

        ''' <summary>
        ''' Returns Color.Purple under any theme, since no checked-button field is reassigned after
        ''' the defaults.
        ''' </summary>
        Public Overrides ReadOnly Property ButtonCheckedHighlight() As Color
            Get
                Return Me._buttonCheckedHighlight

            End Get
        End Property

        Public Overrides ReadOnly Property ButtonPressedHighlightBorder() As Color
            Get

                Return Me._buttonPressedHighlightBorder

            End Get
        End Property

        Public Overrides ReadOnly Property ButtonPressedHighlight() As Color
            Get

                Return Me._buttonPressedHighlight

            End Get
        End Property

        Public Overrides ReadOnly Property ButtonSelectedHighlightBorder() As Color
            Get

                Return Me._buttonSelectedHighlightBorder

            End Get
        End Property

        ''' <summary>
        ''' Returns AccentLight from the theme block.
        ''' </summary>
        Public Overrides ReadOnly Property ButtonSelectedHighlight() As Color
            Get

                Return Me._buttonSelectedHighlight

            End Get
        End Property

        Public Overrides ReadOnly Property ButtonCheckedGradientBegin() As Color
            Get

                Return Me._buttonCheckedGradientBegin

            End Get
        End Property

        Public Overrides ReadOnly Property ButtonCheckedGradientMiddle() As Color
            Get

                Return Me._buttonCheckedGradientMiddle

            End Get
        End Property

        Public Overrides ReadOnly Property ButtonCheckedGradientEnd() As Color
            Get

                Return Me._buttonCheckedGradientEnd

            End Get
        End Property

        Public Overrides ReadOnly Property ButtonPressedBorder() As Color
            Get

                Return Me._buttonPressedBorder

            End Get
        End Property

        ''' <summary>
        ''' Returns AccentLightLight, the first stop of the pressed sweep whose middle and end are
        ''' Window.
        ''' </summary>
        Public Overrides ReadOnly Property ButtonPressedGradientBegin() As Color
            Get

                Return Me._buttonPressedGradientBegin

            End Get
        End Property

        Public Overrides ReadOnly Property ButtonPressedGradientMiddle() As Color
            Get

                Return Me._buttonPressedGradientMiddle

            End Get
        End Property

        Public Overrides ReadOnly Property ButtonPressedGradientEnd() As Color
            Get

                Return Me._buttonPressedGradientEnd

            End Get
        End Property

        Public Overrides ReadOnly Property ButtonSelectedBorder() As Color
            Get

                Return Me._buttonSelectedBorder

            End Get
        End Property

        ''' <summary>
        ''' Returns SystemColors.Window, the second of two writes in the theme block. The first,
        ''' AccentLightest, never reaches a caller.
        ''' </summary>
        Public Overrides ReadOnly Property ButtonSelectedGradientBegin() As Color
            Get

                Return Me._buttonSelectedGradientBegin

            End Get
        End Property

        Public Overrides ReadOnly Property ButtonSelectedGradientMiddle() As Color
            Get

                Return Me._buttonSelectedGradientMiddle

            End Get
        End Property

        ''' <summary>
        ''' Returns AccentLightLight, the same colour that ButtonSelectedBorder returns.
        ''' </summary>
        Public Overrides ReadOnly Property ButtonSelectedGradientEnd() As Color
            Get

                Return Me._buttonSelectedGradientEnd

            End Get
        End Property

        ''' <summary>
        ''' Returns Accent from the theme block.
        ''' </summary>
        Public Overrides ReadOnly Property CheckBackground() As Color
            Get

                Return Me._checkBackground

            End Get
        End Property

        Public Overrides ReadOnly Property CheckPressedBackground() As Color
            Get

                Return Me._checkPressedBackground

            End Get
        End Property

        ''' <summary>
        ''' Returns AccentDark from the theme block, which replaced the fixed default.
        ''' </summary>
        Public Overrides ReadOnly Property CheckSelectedBackground() As Color
            Get

                Return Me._checkSelectedBackground

            End Get
        End Property

        Public Overrides ReadOnly Property GripLight() As Color
            Get

                Return Me._gripLight

            End Get
        End Property

        ''' <summary>
        ''' Returns the fixed opaque grey default. GripLight likewise returns its default,
        ''' SystemColors.Window.
        ''' </summary>
        Public Overrides ReadOnly Property GripDark() As Color
            Get

                Return Me._gripDark

            End Get
        End Property

        ''' <summary>
        ''' Returns AccentLightest, the same colour as the middle and end properties and all three
        ''' revealed margin properties.
        ''' </summary>
        Public Overrides ReadOnly Property ImageMarginGradientBegin() As Color
            Get

                Return Me._imageMarginGradientBegin

            End Get
        End Property

        Public Overrides ReadOnly Property ImageMarginGradientMiddle() As Color
            Get

                Return Me._imageMarginGradientMiddle

            End Get
        End Property

        Public Overrides ReadOnly Property ImageMarginGradientEnd() As Color
            Get

                Return Me._imageMarginGradientEnd

            End Get
        End Property

        Public Overrides ReadOnly Property ImageMarginRevealedGradientBegin() As Color
            Get

                Return Me._imageMarginRevealedGradientBegin

            End Get
        End Property

        Public Overrides ReadOnly Property ImageMarginRevealedGradientMiddle() As Color
            Get

                Return Me._imageMarginRevealedGradientMiddle

            End Get
        End Property

        Public Overrides ReadOnly Property ImageMarginRevealedGradientEnd() As Color
            Get

                Return Me._imageMarginRevealedGradientEnd

            End Get
        End Property

        Public Overrides ReadOnly Property MenuBorder() As Color
            Get

                Return Me._menuBorder

            End Get
        End Property

        ''' <summary>
        ''' Returns Accent, the same colour as MenuBorder.
        ''' </summary>
        Public Overrides ReadOnly Property MenuItemBorder() As Color
            Get

                Return Me._menuItemBorder

            End Get
        End Property

        Public Overrides ReadOnly Property MenuItemPressedGradientBegin() As Color
            Get

                Return Me._menuItemPressedGradientBegin

            End Get
        End Property

        ''' <summary>
        ''' Returns SystemColors.Window. The begin colour is AccentLightLight and the end colour is
        ''' Window as well.
        ''' </summary>
        Public Overrides ReadOnly Property MenuItemPressedGradientMiddle() As Color
            Get

                Return Me._menuItemPressedGradientMiddle

            End Get
        End Property

        Public Overrides ReadOnly Property MenuItemPressedGradientEnd() As Color
            Get

                Return Me._menuItemPressedGradientEnd

            End Get
        End Property

        Public Overrides ReadOnly Property MenuItemSelected() As Color
            Get

                Return Me._menuItemSelected

            End Get
        End Property

        Public Overrides ReadOnly Property MenuItemSelectedGradientBegin() As Color
            Get

                Return Me._menuItemSelectedGradientBegin

            End Get
        End Property

        ''' <summary>
        ''' Returns the fixed light blue default, equal to MenuItemSelectedGradientBegin.
        ''' </summary>
        Public Overrides ReadOnly Property MenuItemSelectedGradientEnd() As Color
            Get

                Return Me._menuItemSelectedGradientEnd

            End Get
        End Property

        Public Overrides ReadOnly Property MenuStripGradientBegin() As Color
            Get

                Return Me._menuStripGradientBegin

            End Get
        End Property

        ''' <summary>
        ''' Returns the opaque 252 grey default, which ends a gradient that starts at
        ''' AccentLightest.
        ''' </summary>
        Public Overrides ReadOnly Property MenuStripGradientEnd() As Color
            Get

                Return Me._menuStripGradientEnd

            End Get
        End Property

        Public Overrides ReadOnly Property OverflowButtonGradientBegin() As Color
            Get

                Return Me._overflowButtonGradientBegin

            End Get
        End Property

        ''' <summary>
        ''' Returns Color.Transparent, like the begin and end overflow properties.
        ''' </summary>
        Public Overrides ReadOnly Property OverflowButtonGradientMiddle() As Color
            Get

                Return Me._overflowButtonGradientMiddle

            End Get
        End Property

        Public Overrides ReadOnly Property OverflowButtonGradientEnd() As Color
            Get

                Return Me._overflowButtonGradientEnd

            End Get
        End Property

        Public Overrides ReadOnly Property RaftingContainerGradientBegin() As Color
            Get

                Return Me._raftingContainerGradientBegin

            End Get
        End Property

        ''' <summary>
        ''' Returns the opaque 252 grey default. The begin property returns SystemColors.ButtonFace.
        ''' </summary>
        Public Overrides ReadOnly Property RaftingContainerGradientEnd() As Color
            Get

                Return Me._raftingContainerGradientEnd

            End Get
        End Property

        Public Overrides ReadOnly Property SeparatorLight() As Color
            Get

                Return Me._separatorLight

            End Get
        End Property

        Public Overrides ReadOnly Property SeparatorDark() As Color
            Get

                ' Returns AccentLightLight, while SeparatorLight returns Color.Transparent.
                Return Me._separatorDark

            End Get
        End Property

#Region "PublicColors"

        ''' <summary>
        ''' Assigned only in the constructor, so a table's colours are fixed for its lifetime.
        ''' </summary>
        Private _toolStripBorder As Color
        Private _toolStripDropDownBackground As Color
        Private _toolStripGradientBegin As Color
        Private _toolStripGradientMiddle As Color
        Private _toolStripGradientEnd As Color
        Private _toolStripPanelGradientBegin As Color
        Private _toolStripPanelGradientEnd As Color
        Private _toolStripContentPanelGradientBegin As Color
        Private _toolStripContentPanelGradientEnd As Color
        Private _statusStripGradientBegin As Color
        Private _statusStripGradientEnd As Color
        Private _buttonCheckedHighlightBorder As Color
        Private _buttonCheckedHighlight As Color
        Private _buttonCheckedGradientBegin As Color
        Private _buttonCheckedGradientMiddle As Color
        Private _buttonCheckedGradientEnd As Color
        Private _buttonPressedHighlight As Color
        Private _buttonPressedHighlightBorder As Color
        Private _buttonPressedBorder As Color
        Private _buttonPressedGradientBegin As Color
        Private _buttonPressedGradientMiddle As Color
        Private _buttonPressedGradientEnd As Color
        Private _buttonSelectedBorder As Color
        Private _buttonSelectedHighlight As Color
        Private _buttonSelectedHighlightBorder As Color
        Private _buttonSelectedGradientBegin As Color
        Private _buttonSelectedGradientMiddle As Color
        Private _buttonSelectedGradientEnd As Color
        Private _checkBackground As Color
        Private _checkPressedBackground As Color
        Private _checkSelectedBackground As Color
        Private _gripLight As Color
        Private _gripDark As Color
        Private _imageMarginGradientBegin As Color
        Private _imageMarginGradientMiddle As Color
        Private _imageMarginGradientEnd As Color
        Private _imageMarginRevealedGradientBegin As Color
        Private _imageMarginRevealedGradientMiddle As Color
        Private _imageMarginRevealedGradientEnd As Color
        Private _menuBorder As Color
        Private _menuItemBorder As Color
        Private _menuItemPressedGradientBegin As Color
        Private _menuItemPressedGradientMiddle As Color
        Private _menuItemPressedGradientEnd As Color
        Private _menuItemSelected As Color
        Private _menuItemSelectedGradientBegin As Color
        Private _menuItemSelectedGradientEnd As Color
        Private _menuStripGradientBegin As Color
        Private _menuStripGradientEnd As Color
        Private _overflowButtonGradientBegin As Color
        Private _overflowButtonGradientMiddle As Color
        Private _overflowButtonGradientEnd As Color
        Private _raftingContainerGradientBegin As Color
        Private _raftingContainerGradientEnd As Color
        Private _separatorLight As Color
        Private _separatorDark As Color

#End Region

    End Class

End Namespace
