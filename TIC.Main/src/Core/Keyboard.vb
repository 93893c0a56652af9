' Maps key presses passed in from forms to main-window actions: Ctrl+W and Shift+Escape exit,
' Escape toggles the window, F11 toggles boss mode, Space triggers a download and Delete clears
' the viewer.
Namespace Core
    Friend Class Keyboard

        Friend Shared Sub HandleInput(ByVal e As KeyEventArgs)
            Select Case e.KeyCode
                Case Keys.W
                    ' Ctrl+W exits only when the CloseOnCtrlW setting is on; W alone does nothing.
                    If Common.Settings.Main.Gui.CloseOnCtrlW AndAlso My.Computer.Keyboard.CtrlKeyDown() Then
                        Common.Forms.Main.mnuFile_Exit.PerformClick()
                    End If
                Case Keys.F11
                    ' F11 works only while the boss menu item is visible.
                    If Common.Forms.Main.mnuBoss.Visible Then
                        Common.Gui.ToggleBossMode()
                    End If
                Case Keys.Space
                    Common.Forms.Main.tbrService_Download.PerformClick()
                Case Keys.Delete
                    If Common.Forms.Viewer IsNot Nothing Then
                        Common.Forms.Viewer.Clear()
                    End If
                Case Keys.Escape
                    If Not e.Shift Then
                        Common.Forms.Main.ctxSystray_ToggleWindow_Click(Nothing, Nothing)
                    Else
                        Common.Forms.Main.mnuFile_Exit.PerformClick()
                    End If
            End Select
        End Sub
    End Class
End Namespace
