' Shows news in a rich text box, preferring the news from the latest update check, then the copy
' stored in settings, else a prompt to check for updates. The footer button marks the news read
' and hides the main form's news indicator.
Imports VellaZa.Suite.Controls
Imports VellaZa.Suite.Core.ExtensionMethodsStringEmpty

Namespace Forms
Friend Class News

#Region "Form"

    ''' <summary>
    ''' Both news sources are assigned as RTF, so freshly fetched news takes priority over the
    ''' stored copy.
    ''' </summary>
    Private Sub News_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Updates.Update.News.IsNotEmpty Then
            rtbNews.Rtf = Updates.Update.News
            Exit Sub
        End If
        If Common.Settings.Main.Gui.LatestNews.IsNotEmpty Then
            rtbNews.Rtf = Common.Settings.Main.Gui.LatestNews
            Exit Sub
        End If
        rtbNews.Text = "Please perform an update check via the Help menu to get the latest news."
    End Sub

#End Region

#Region "Methods"

    Private Sub rtbNews_KeyUp(sender As Object, e As KeyEventArgs) Handles rtbNews.KeyUp
        If e.KeyCode = Keys.Escape Then
            Me.Close()
            Exit Sub
        End If
        ' Any key other than Escape goes to the shared keyboard handler.
        Core.Keyboard.HandleInput(e)
    End Sub

    Private Sub graFooter_Button1Clicked(sender As Object, e As EventArgs) Handles graFooter.Button1Clicked
        ' Settings are saved and the indicator hidden only on the first read, so later closes skip
        ' the save.
        If Common.Settings.Main.Gui.LatestNewsHasBeenRead = False Then
            Common.Settings.Main.Gui.LatestNewsHasBeenRead = True
            Common.Settings.Save()
            Common.Forms.Main.tssNews.Visible = False
        End If
        Me.Close()
    End Sub

#End Region

End Class
End Namespace
