' Enumerates named color slots: back and fore colors, an accent with darker and lighter variants,
' accent text, and control colors.
Namespace Themes

    <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Advanced)>
    Public Enum AccentedColors
        BackColor
        ForeColor

        Accent
        AccentDark
        AccentDarkDark
        AccentLight
        AccentLightLight
        AccentLightest

        AccentText

        Control
        ControlDark
        ControlText
        ControlGreyText
    End Enum
End Namespace
