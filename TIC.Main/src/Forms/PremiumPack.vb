Namespace Forms
''' <summary>
''' Lists the installed premium packs and links to the purchase page. Nothing is unlocked here.
''' </summary>
Friend Class PremiumPack

    Private Sub PremiumPack_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        graFooter.SetupDefaultButtons()
        For Each name As String In PremiumPackNames()
            lstPacks.Items.Add(name)
        Next
        If lstPacks.Items.Count = 0 Then lstPacks.Items.Add("None.")
    End Sub

    Private Sub graFooter_Button1Clicked(sender As Object, e As EventArgs) Handles graFooter.Button1Clicked
        Close()
    End Sub

    Private Sub lnkPurchase_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkPurchase.LinkClicked
        VellaZa.Suite.FileSystem.Shell.LaunchBrowser(Common.Locations.Web.ApplicationPurchase)
    End Sub

    ''' <summary>
    ''' The names of the loaded packs marked premium, each once.
    ''' </summary>
    Friend Shared Function PremiumPackNames() As List(Of String)
        Dim names As New List(Of String)
        For Each container As Plugins.Container In Plugins.Handler.List
            Dim information As Plugins.PackInformation = container.IPack.Information()
            If information.IsPremium AndAlso Not names.Contains(information.Name) Then names.Add(information.Name)
        Next
        Return names
    End Function

End Class
End Namespace
