' Keeps the application's settings in shared state and moves them between disk and the forms. Load
' runs first: it migrates a legacy XML file to JSON when one exists, otherwise reads JSON, and
' builds defaults when nothing was read. Save records window metrics from the forms and writes
' JSON unless DoNotSave is set. Apply copies the values onto the main and viewer form controls.
Imports System.Windows.Forms
Imports VellaZa.Suite.FileSystem
Imports TIC.Main.Plugins
Imports TIC.Main.Types

Namespace Common
    Friend Class Settings

#Region "Properties"
        Friend Shared Property Main As TIC.Main.Types.Settings
        Friend Shared Property DoNotSave As Boolean

#End Region

#Region "Methods [Static]"
        Friend Shared Sub Load()
            Dim bXml As Boolean
            If IO.File.Exists(Locations.File.SettingsXml) Then
                bXml = True
                Main = IO.File.Xml.Load(Of Types.Settings)(Locations.File.SettingsXml)
                ' Renaming the XML file sends later loads down the JSON branch, and the Save at
                ' the end of Load writes the migrated values as JSON.
                IO.File.Rename(Locations.File.SettingsXml, "Settings.xml.backup", True)
            Else
                Main = IO.File.Serializer.LoadJson(Of TIC.Main.Types.Settings)(Locations.File.SettingsJson, IO.File.Serializer.SerializerOptions.Source_Generator)
            End If
            ' Initialise class
            If Main Is Nothing Then
                ' Reached when loading returned Nothing; the defaults need the main window metric
                ' created explicitly.
                Main = New Types.Settings
                Main.Metrics.Main = New Types.Metric()
                ' An OS name containing " xp", in any case, selects the system toolbar renderer.
                If My.Computer.Info.OSFullName.ToLower.Contains(" xp") Then
                    Main.Gui.ToolstripRenderMode = ToolStripRenderMode.System
                End If
            End If
            If bXml = True Then Save()
        End Sub
        Friend Shared Sub Save()
            If DoNotSave Then Exit Sub
            Main.Metrics.Main.Update(Forms.Main)
            Main.Metrics.Viewer.Update(Forms.Viewer)
            Try
                IO.File.Serializer.SaveJson(Main, Locations.File.SettingsJson, IO.File.Serializer.SerializerOptions.Source_Generator)
            Catch ex As Exception
                ' Failures are reported to the user rather than thrown to the caller.
                Messages.Serialisation_Error("Settings.Save", ex.Message)
            End Try
        End Sub
        Friend Shared Sub Apply()
            ' Main form
            Forms.Main.mnuBoss.Visible = Main.Gui.ShowBossButton
            Forms.Main.mnuHide.Visible = Main.Gui.ShowHideButton
            Forms.Main.icnSystray.Visible = Main.Gui.DisplaySystemTrayIcon
            Forms.Main.mnuView_Categories.Checked = Main.Gui.ShowCategoriesList
            ' The splitter panel follows the check state set just above.
            Forms.Main.splitMenus.Panel2Collapsed = Not Forms.Main.mnuView_Categories.Checked
            Forms.Main.TopMost = Main.Gui.AlwaysOnTop
            If Forms.Main.lvwCategories.Items.Count > 0 Then
                Dim oCategory As Plugins.Category = Nothing
                ' The selected category, if any, is passed back so the redisplayed list keeps that
                ' selection.
                If Forms.Main.lvwCategories.SelectedItems.Count > 0 Then oCategory = CType(Forms.Main.lvwCategories.SelectedItems(0).Tag, Plugins.Category)
                Core.Categories.Display(Forms.Main.lvwCategories, oCategory, False, False)
            End If
            Forms.Main.lvwItems.View = Main.Items.ViewMode
            Forms.Main.lvwItems.ShowGroups = Main.Items.GroupByFormat
            Forms.Main.lvwItems.ShowItemToolTips = Main.Items.ShowTooltips
            Forms.Main.mnuDisplay_LargeIcons.Checked = Main.Items.ViewMode = View.LargeIcon
            Forms.Main.mnuDisplay_Tiles.Checked = Main.Items.ViewMode = View.Tile
            Forms.Main.mnuDisplay_GroupByFormat.Checked = Main.Items.GroupByFormat
            ToolStripManager.RenderMode = CType(Main.Gui.ToolstripRenderMode, ToolStripManagerRenderMode)

            ' Viewer form
            If Forms.Viewer IsNot Nothing Then
                Forms.Viewer.ShowAnimationControls = Main.Viewer.ShowAnimationControls
            End If
        End Sub

#End Region

    End Class
End Namespace
