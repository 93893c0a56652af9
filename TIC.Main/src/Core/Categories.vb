' Keeps the in-memory list of categories, loads it from disk and saves it back, and shows it in a
' list view. Load must run before Display, Save or the drop helpers, because they all read the
' shared List. Load reads a legacy XML file if one exists and rewrites it as JSON. Otherwise it
' reads the JSON file. Display builds grouped list view rows whose Tag is the category object
' itself. UpdateItemCount later finds rows again by that reference, and it can be called from any
' thread.
Imports VellaZa.Suite
Imports VellaZa.Suite.Controls
Imports VellaZa.Suite.Controls.ExtensionMethods
Imports VellaZa.Suite.Controls.ExtensionMethodsStringEmpty
Imports VellaZa.Suite.Core.ExtensionMethods
Imports TIC.Main.Common

Namespace Core

    Friend Class Categories
        <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Advanced)>
        Friend Enum CopyFileTypes
            Copy
            Move
        End Enum

        ''' <summary>
        ''' Shared by every method here and replaced as a whole by Load; after Load it is never
        ''' Nothing.
        ''' </summary>
        Friend Shared Property List As List(Of Plugins.Category)
        Friend Shared Property Active As Plugins.Category
        ''' <summary>
        ''' Bold copy of the category list font, created once on the first Display and reused for
        ''' every default category row.
        ''' </summary>
        Friend Shared Property IsDefaultItemFont As Font

        Friend Shared Sub Load()
            Dim isXmlLoad As Boolean

            ' When the XML file exists, its contents are loaded, the file is renamed to a backup,
            ' and the list is saved as JSON at the end. The next start then finds no XML and reads
            ' the JSON file.
            If Common.Locations.File.CategoriesXml.ExistsOnDisk Then
                isXmlLoad = True
                List = FileSystem.IO.File.Xml.Load(Of List(Of Plugins.Category))(Common.Locations.File.CategoriesXml)
                Common.Locations.File.CategoriesXml.RenameOnDisk("Categories.xml.backup", True)

            Else
                List = LoadAsJson(Of List(Of Plugins.Category))(Common.Locations.File.CategoriesJson)
            End If

            ' A missing or unreadable file can leave List as Nothing, so it becomes an empty list.
            ' That way Display and Save never see Nothing.
            If List Is Nothing Then
                List = New List(Of Plugins.Category)
            Else
                ' Sorting happens before the migration Save, so the first JSON file is already
                ' written in sorted order.
                List.Sort()
            End If

            If isXmlLoad Then
                Save()
            End If

        End Sub

        Friend Shared Sub Save()
            SaveAsJson(List, Common.Locations.File.CategoriesJson)
        End Sub

        Friend Shared Sub Display(listView As Controls.ListView, Optional preselectedCategory As Plugins.Category = Nothing, Optional showSelectedIndicator As Boolean = False, Optional isEditMode As Boolean = False)
            If IsDefaultItemFont Is Nothing Then IsDefaultItemFont = New Font(Common.Forms.Main.lvwCategories.Font.Name, Common.Forms.Main.lvwCategories.Font.Size, FontStyle.Bold)

            Common.Forms.Main.graNoCategories.Visible = List Is Nothing OrElse List.Count = 0

            listView.BeginUpdate()
            listView.Items.Clear()

            For Each category In List
                ' The group name uses the total category count, not a per-item number. With 5
                ' categories, every category that has no group becomes "Untitled 5", so they all
                ' share one group. The new name stays on the object and is written by the next
                ' Save.
                If category.Group.IsEmpty Then category.Group = $"Untitled {List.Count.ToString}"
                ' Disabled categories are listed only in edit mode, and there they are greyed out.
                If isEditMode OrElse category.IsEnabled Then
                    Dim group = listView.GetOrCreateGroup(category.Group, category.Group)
                    Dim lvi As ListViewItem = New ListViewItem(category.ToString, category.Icon, group) With {.Tag = category}
                    If category.IsDefault Then
                        lvi.Font = IsDefaultItemFont
                        ' If the caller gave no preselection, the first default category met in
                        ' list order is selected.
                        If preselectedCategory Is Nothing Then preselectedCategory = category
                    End If
                    If Not category.IsEnabled Then lvi.ForeColor = SystemColors.ControlDark
                    listView.Items.Add(lvi)
                    ' Uses reference comparison, so the preselection must be the same object held
                    ' in List.
                    If preselectedCategory Is category Then
                        lvi.Selected = True
                        lvi.Focused = True
                    End If
                End If

            Next

            listView.EndUpdate()

            ' If nothing was preselected, the first row is selected instead.
            If preselectedCategory Is Nothing AndAlso listView.Items.Count > 0 Then listView.Items(0).Select(False)

            If TypeOf listView Is Controls.ListView Then
                listView.AutoSizeLastColumn(20)
                listView.SetGroupState(Controls.ListView.ListViewGroupState.CollapsibleOpen)
            End If
        End Sub

        Friend Shared Sub UpdateItemCount(category As Plugins.Category)
            ' Can be called from worker threads. The call is queued onto the UI thread with
            ' BeginInvoke, and then the method runs again there.
            If Common.Forms.Main.lvwCategories.InvokeRequired Then
                Dim CB As New UpdateItemCountCB(AddressOf UpdateItemCount)
                Common.Forms.Main.lvwCategories.BeginInvoke(CB, New Object() {category})
            Else
                For Each lvi As ListViewItem In Common.Forms.Main.lvwCategories.Items
                    ' Rows are matched by the category reference stored in Tag by Display.
                    If lvi.Tag Is category Then lvi.Text = category.ToString
                Next

                Common.Forms.Main.lvwCategories.SetGroupState(Controls.ListView.ListViewGroupState.CollapsibleOpen)
            End If
        End Sub

        Private Delegate Sub UpdateItemCountCB(category As Plugins.Category)

        Friend Shared Function CopyFileDropToCategory(items As String(), category As Plugins.Category, copyType As CopyFileTypes) As Integer
            ' Nothing converts to 0 for an Integer return, so empty input or a missing category
            ' reports zero items.
            If items Is Nothing OrElse items.Count = 0 Then Return Nothing
            If category Is Nothing Then Return Nothing

            Dim result As Integer
            Dim success As Boolean

            For Each item In items
                ' Directories go into the category's real directory as a whole. Files go to the
                ' same file name inside it.
                If item.IsDirectory Then

                    If copyType = CopyFileTypes.Copy Then success = FileSystem.IO.Directory.Copy(item, category.RealDirectory, Nothing)
                    If copyType = CopyFileTypes.Move Then success = FileSystem.IO.Directory.Move(item, category.RealDirectory, Nothing)
                    If success Then result += 1

                ElseIf item.IsFile Then

                    Dim newLocation = IO.Path.Combine(category.RealDirectory, IO.Path.GetFileName(item))
                    ' A file whose target name already exists is skipped and not counted.
                    If Not newLocation.ExistsOnDisk Then
                        If copyType = CopyFileTypes.Copy Then success = FileSystem.IO.File.Copy(item, newLocation, 1048576)
                        If copyType = CopyFileTypes.Move Then success = FileSystem.IO.File.Move(item, newLocation)
                        If success Then result += 1
                    End If
                End If
            Next

            ' Count of dropped items whose copy or move reported success.
            Return result
        End Function


    End Class

End Namespace
