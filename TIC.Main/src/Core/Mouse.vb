' Turns an item action back into the mouse button configured for it, as a full or short label for
' display.
Namespace Core
    Public Class Mouse

        ''' <summary>
        ''' Checks left, middle, XButton1 and XButton2 in that order and returns the first match. An
        ''' action bound to both left and middle therefore reads Left Mouse Button, and no match
        ''' gives Unused.
        ''' </summary>
        Public Shared Function GetInputForMouseAction(ByVal action As Main.Plugins.Item.ItemAction) As String
            If Common.Settings.Main.Items.ItemMouseClickLeftAction = action Then
                Return "Left Mouse Button"
            ElseIf Common.Settings.Main.Items.ItemMouseClickMiddleAction = action Then
                Return "Middle Mouse Button"
            ElseIf Common.Settings.Main.Items.ItemMouseClickXButton1Action = action Then
                Return "Mouse XButton1"
            ElseIf Common.Settings.Main.Items.ItemMouseClickXButton2Action = action Then
                Return "Mouse XButton2"
            End If
            Return "Unused"
        End Function
        ''' <summary>
        ''' Uses the same order and matching as the full version, but returns an empty string when
        ''' no button is bound.
        ''' </summary>
        Public Shared Function GetInputForMouseActionAbbreviated(ByVal action As Main.Plugins.Item.ItemAction) As String
            If Common.Settings.Main.Items.ItemMouseClickLeftAction = action Then
                Return "LMB"
            ElseIf Common.Settings.Main.Items.ItemMouseClickMiddleAction = action Then
                Return "MMB"
            ElseIf Common.Settings.Main.Items.ItemMouseClickXButton1Action = action Then
                Return "MXB1"
            ElseIf Common.Settings.Main.Items.ItemMouseClickXButton2Action = action Then
                Return "MXB2"
            End If
            Return ""
        End Function
    End Class
End Namespace
