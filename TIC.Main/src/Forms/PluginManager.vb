Namespace Forms
''' <summary>
''' Lists the loaded plugin packs. Remove marks a pack so that Handler.ClearUninstalled deletes
''' its file at the next start.
''' </summary>
Friend Class PluginManager

    Private Sub PluginManager_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        graFooter.SetupDefaultButtons()
        ' The list is filled from Plugins.Handler.List each time the dialog loads.
        DisplayPacks()
    End Sub

    Private Sub PluginManager_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Clears the shared reference so that a later open builds a new window.
        Common.Forms.PluginManager = Nothing
    End Sub

    Private Sub graFooter_Button1Clicked(sender As Object, e As EventArgs) Handles graFooter.Button1Clicked
        Close()
    End Sub

    Private Sub lvwPacks_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvwPacks.SelectedIndexChanged
        Dim container As Plugins.Container = SelectedContainer()
        ' Remove is enabled only when the selected pack is not already marked, so a pack cannot be
        ' marked twice.
        tbrMain_Remove.Enabled = container IsNot Nothing AndAlso Not container.IsMarkedForRemoval
    End Sub

    Private Sub tbrMain_Remove_Click(sender As Object, e As EventArgs) Handles tbrMain_Remove.Click
        Dim container As Plugins.Container = SelectedContainer()
        If container Is Nothing Then Exit Sub
        ' Any answer other than Yes leaves the pack unmarked.
        If MessageBox.Show(Me, $"Remove the {container.IPack.Information.Name} pack? Its file is deleted the next time The Image Collector starts.",
                           "Plugin Manager", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
        MarkForRemoval(container)
        ' Redrawing shows the new status text and leaves Remove disabled until the user selects a
        ' row again.
        DisplayPacks()
    End Sub

    ''' <summary>
    ''' Marks the pack and saves the metadata at once, so the mark holds even if the program
    ''' does not exit normally.
    ''' </summary>
    Friend Shared Sub MarkForRemoval(ByVal container As Plugins.Container)
        ' The flag is set before SaveMetadata, because the save writes the whole Handler.List, and
        ' this mark must be part of what is written.
        container.IsMarkedForRemoval = True
        Plugins.Handler.SaveMetadata()
        Common.Logging.Add($"Plugin pack {container.FileName} marked for removal at the next start.")
    End Sub

    Private Sub DisplayPacks()
        lvwPacks.BeginUpdate()
        lvwPacks.Items.Clear()
        For Each container As Plugins.Container In Plugins.Handler.List
            Dim information As Plugins.PackInformation = container.IPack.Information()
            Dim listViewItem As New ListViewItem(information.Name)
            ' A container with no version gets an empty cell.
            listViewItem.SubItems.Add(If(container.Version Is Nothing, "", container.Version.ToString))
            listViewItem.SubItems.Add(If(information.IsPremium, "Yes", "No"))
            listViewItem.SubItems.Add(If(container.IsMarkedForRemoval, "Removed at next start", "Installed"))
            ' The Tag carries the container so that SelectedContainer can recover it from the row.
            listViewItem.Tag = container
            lvwPacks.Items.Add(listViewItem)
        Next
        lvwPacks.EndUpdate()
        ' Clearing the items dropped the selection, so Remove is disabled to match.
        tbrMain_Remove.Enabled = False
    End Sub

    Private Function SelectedContainer() As Plugins.Container
        ' Only the first selected row is used; Nothing is returned when no row is selected.
        If lvwPacks.SelectedItems.Count = 0 Then Return Nothing
        Return DirectCast(lvwPacks.SelectedItems(0).Tag, Plugins.Container)
    End Function

End Class
End Namespace
