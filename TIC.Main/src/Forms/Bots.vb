Namespace Forms
Friend Class Bots

    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            ' The tool window appears without taking focus from the active window.
            Return True
        End Get
    End Property

    Private Sub Bots_Load(sender As Object, e As EventArgs) Handles Me.Load
        Icon = Common.Gui.IconFromBitmap(My.Resources.robot)

        Common.Settings.Main.Metrics.Bots.Apply(Me)
        Common.Settings.Main.Metrics.BotsOpen = True

        Core.Executive.DisplayBots(lvwBots)
    End Sub

    Private Sub Bots_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        lvwBots.AutoSizeLastColumn()
    End Sub

    Private Sub Bots_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Common.Settings.Main.Metrics.Bots.Update(Me)

        ' Closing along with the owner leaves BotsOpen set, so the window is recorded as open; any
        ' other close clears it.
        If e.CloseReason <> CloseReason.FormOwnerClosing Then Common.Settings.Main.Metrics.BotsOpen = False
        Common.Forms.Bots = Nothing
    End Sub

    Private Sub lvwBots_DoubleClick(sender As Object, e As EventArgs) Handles lvwBots.DoubleClick
        ' Nonzero only when a row is selected, and MultiSelect is off, so there is at most one.
        ' Each row's Tag must hold a Core.Bot.
        If lvwBots.SelectedItems.Count Then
            Common.Messages.Bots_BotInformation(CType(lvwBots.SelectedItems(0).Tag, Core.Bot))
        End If
    End Sub

    Private Sub lvwBots_KeyUp(sender As Object, e As KeyEventArgs) Handles lvwBots.KeyUp
        If e.KeyCode = Keys.Escape Then Close() : Exit Sub
        If e.KeyCode = Keys.F5 Then Core.Executive.DisplayBots(lvwBots) : Exit Sub

        Core.Keyboard.HandleInput(e)
    End Sub

    Private Sub tbrMain_Stop_Click(sender As Object, e As EventArgs) Handles tbrMain_Stop.Click

    End Sub

    Private Sub tbrMain_Kill_Click(sender As Object, e As EventArgs) Handles tbrMain_Kill.Click

    End Sub

End Class
End Namespace
