' Shows an About dialog with the product version, the names of loaded premium plugin packs and
' links that open web pages in the browser. Loading fills the version and pack labels, and the
' update link starts a manual update check. Closing the dialog clears the shared reference that
' Common.Forms.About holds to it.
Imports System.Windows.Forms.Application
Imports TIC.Main.Plugins

Namespace Forms
Friend Class About

    Private Sub About_Load(sender As Object, e As EventArgs) Handles Me.Load
        labVersion.Text = New Version(Application.ProductVersion).ToString(2)
        PopulatePremiumPackList()
    End Sub

    Private Sub About_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Setting the shared reference to Nothing stops it pointing at this closed form.
        TIC.Main.Common.Forms.About = Nothing
    End Sub

    Private Sub lnkCheckForUpdates_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkCheckForUpdates.LinkClicked
        ' IsAutoCheck is set to False before DownloadInformation runs, so the check starts with
        ' the flag already cleared.
        Updates.Update.IsAutoCheck = False
        Updates.Update.DownloadInformation(False)
    End Sub

#Region " Links Links "

    Private Sub lnkLinks_TicWebsite_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkLinks_TicWebsite.LinkClicked
        VellaZa.Suite.FileSystem.Shell.LaunchBrowser("http://tic.software-author.example/")
    End Sub

    Private Sub lnkLinks_TicForum_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkLinks_TicForum.LinkClicked
        VellaZa.Suite.FileSystem.Shell.LaunchBrowser("http://software.software-author.example/?id=theimagecollector&view=forum")
    End Sub

    Private Sub lnkLinks_MoreSoftware_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkLinks_MoreSoftware.LinkClicked
        VellaZa.Suite.FileSystem.Shell.LaunchBrowser("http://software.software-author.example/")
    End Sub

    Private Sub lnkLinks_AuthorWebsite_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkLinks_AuthorWebsite.LinkClicked
        VellaZa.Suite.FileSystem.Shell.LaunchBrowser("http://www.software-author.example/")
    End Sub

    Private Sub lnkLinks_AuthorTwitter_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkLinks_AuthorTwitter.LinkClicked
        VellaZa.Suite.FileSystem.Shell.LaunchBrowser("http://twitter.com/example_author")
    End Sub

#End Region

    Private Sub lnkPremiumPackInformation_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkPremiumPackInformation.LinkClicked
        VellaZa.Suite.FileSystem.Shell.LaunchBrowser("http://tic.software-author.example/premium.php")
    End Sub

    ''' <summary>
    ''' Gathers distinct premium pack names from the plugin containers and writes at most four of
    ''' them into the labels.
    ''' </summary>
    Private Sub PopulatePremiumPackList()
        Dim toPass As New List(Of String)
        For Each obj As Container In Handler.List
            If obj.IPack.Information().IsPremium Then
                ' Containers that report the same pack name add it only once, and names keep the
                ' order of Handler.List.
                If Not toPass.Contains(obj.IPack.Information().Name) Then
                    toPass.Add(obj.IPack.Information.Name)
                End If
            End If
        Next
        ' Labels with no matching name keep their current text, so with three names
        ' labPremiumPack4 stays unchanged. Any names after the fourth are not shown.
        If toPass.Count >= 1 Then
            labPremiumPack1.Text = toPass(0)
        End If
        If toPass.Count >= 2 Then
            labPremiumPack2.Text = toPass(1)
        End If
        If toPass.Count >= 3 Then
            labPremiumPack3.Text = toPass(2)
        End If
        If toPass.Count >= 4 Then
            labPremiumPack4.Text = toPass(3)
        End If
    End Sub

End Class
End Namespace
