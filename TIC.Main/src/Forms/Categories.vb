' Edits the category list: the list view holds one Category per item in its Tag, and the
' SelectedCategory setter copies the selected one into the editor controls, whose change handlers
' write edits back into that Category. The userFired flag is cleared around programmatic selection
' changes so that filling the controls does not echo back into the object. Edits stay in the Tag
' objects until the OK footer button validates names, replaces the shared category list with the
' list view's items, sorts it and redisplays the main window's list. Closing stores the window
' metrics and clears the shared form reference.
Imports VellaZa.Suite.Controls
Imports VellaZa.Suite.Controls.ExtensionMethods
Imports VellaZa.Suite.Controls.ExtensionMethodsStringEmpty
Imports VellaZa.Suite.Core.ExtensionMethods
Imports VellaZa.Suite.FileSystem
Imports TIC.Main.Plugins

Namespace Forms
Friend Class Categories

    ''' <summary>
    ''' Handed to Core.Categories.Display on load so that category starts selected.
    ''' </summary>
    Private preselectedCategory As Category
    ''' <summary>
    ''' True only while control changes should be written back to SelectedCategory; it stays False
    ''' until Load finishes, so control changes made during initialization and loading are ignored.
    ''' </summary>
    Private userFired As Boolean
    Private _selectedCategory As Category

    Friend Property SelectedCategory As Category
        Get
            Return _selectedCategory
        End Get
        Set(value As Category)
            ' Each control assignment below raises its change handler, so callers clear userFired
            ' first when the values must not be written back.
            _selectedCategory = value
            If _selectedCategory IsNot Nothing Then
                txtName.Text = _selectedCategory.Name
                ' An empty icon clears the combo selection instead of searching for an item with
                ' empty text.
                If _selectedCategory.Icon.IsNotEmpty Then
                    cboIcon.SelectItemByText(_selectedCategory.Icon, "")
                Else
                    cboIcon.SelectedIndex = -1
                End If
                cboGroup.Text = _selectedCategory.Group
                txtFolder.Text = _selectedCategory.Directory
            Else
                txtName.Clear()
                cboIcon.SelectedIndex = -1
                cboGroup.SelectedIndex = -1
                cboGroup.Text = ""
                txtFolder.Clear()
            End If
            ' The per-category buttons and editors are usable only while a category is selected,
            ' which keeps the toolbar handlers that dereference SelectedCategory from running
            ' without one.
            tbrCategories_Remove.Enabled = (value IsNot Nothing)
            tbrCategories_ToggleEnabled.Enabled = (value IsNot Nothing)
            tbrCategories_SetAsDefault.Enabled = (value IsNot Nothing)
            tbrCategories_CreateFolder.Enabled = (value IsNot Nothing)
            txtName.Enabled = (value IsNot Nothing)
            cboIcon.Enabled = (value IsNot Nothing)
            cboGroup.Enabled = (value IsNot Nothing)
            txtFolder.Enabled = (value IsNot Nothing)
            cmdFolder.Enabled = (value IsNot Nothing)
            labFolderCodes.Enabled = (value IsNot Nothing)

            ' The group choices come from the saved shared list, so a group typed for an unsaved
            ' category is not offered until the categories are saved.
            PopulateGroupComboBox()
        End Set
    End Property

    ''' <summary>
    ''' Only stores the preselection; the list and editors are filled in Load.
    ''' </summary>
    Public Sub New(Optional preselectedCategory As Category = Nothing)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.preselectedCategory = preselectedCategory

    End Sub

    Private Sub Categories_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.graFooter.SetupDefaultButtons()
        Me.lvwCategories.SmallImageList = Common.Gui.CategoriesImageList
        Me.lvwCategories.StateImageList = Common.Gui.CategoriesImageList
        ' Shows the actual drive in place of the placeholder in the help label.
        labFolderCodes.Text = labFolderCodes.Text.Replace("{ticdrive}", Common.Locations.TicDrive)

        PopulateImageComboBox()
        PopulateGroupComboBox()

        ' Restores the stored form metrics; FormClosing saves them back.
        Common.Settings.Main.Metrics.Categories.Apply(Me)

        Core.Categories.Display(Me.lvwCategories, preselectedCategory, False, True)

        tbrMain_ValidateCategories.Enabled = Me.lvwCategories.Items.Count > 0
        If Me.lvwCategories.SelectedItems.Count > 0 Then
            Me.lvwCategories.SelectedItems(0).EnsureVisible()
        End If

        ' Called directly to set the selection marker and fill the editors for whatever Display
        ' selected. userFired is set afterward so only later user edits reach the Category.
        lvwCategories_SelectedIndexChanged(Nothing, Nothing)
        userFired = True
    End Sub

    Private Sub Categories_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Common.Settings.Main.Metrics.Categories.Update(Me)
        Common.Forms.Categories = Nothing
    End Sub

    Private Sub lvwCategories_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvwCategories.SelectedIndexChanged
        lvwCategories.BeginUpdate()
        For Each lvi As ListViewItem In lvwCategories.Items
            ' State image 2 flags a missing folder (set by ValidateCategories) and survives
            ' selection changes; 1 marks the selected item and -1 clears the marker.
            If lvi.StateImageIndex <> 2 Then lvi.StateImageIndex = -1
        Next
        If lvwCategories.SelectedItems.Count > 0 Then
            lvwCategories.SelectedItems(0).StateImageIndex = 1
        End If
        lvwCategories.EndUpdate()
        ' Suppresses write-back while the setter loads the newly selected category into the
        ' controls.
        userFired = False
        SelectedCategory = If(lvwCategories.SelectedItems.Count > 0, DirectCast(lvwCategories.SelectedItems(0).Tag, Category), Nothing)
        userFired = True
    End Sub

    Private Sub lvwCategories_DoubleClick(sender As Object, e As EventArgs) Handles lvwCategories.DoubleClick
        ' Opens the folder only when it exists, using RealDirectory rather than the raw Directory
        ' text.
        If SelectedCategory IsNot Nothing AndAlso SelectedCategory.DirectoryExists Then
            VellaZa.Suite.FileSystem.IO.Directory.Explore(SelectedCategory.RealDirectory, False)
        End If
    End Sub

    Private Sub tbrCategories_Add_Click(sender As Object, e As EventArgs) Handles tbrCategories_Add.Click
        lvwCategories.SelectedItems.Clear()
        Dim targetGroup As ListViewGroup = Nothing
        ' With no groups, a "Default" group is created first. The new item always joins the last
        ' group, so with groups A and B it goes into B.
        If lvwCategories.Groups.Count = 0 Then targetGroup = lvwCategories.GetOrCreateGroup("Default")
        If lvwCategories.Groups.Count > 0 Then targetGroup = lvwCategories.Groups(lvwCategories.Groups.Count - 1)

        ' The number is the item count before adding, so with 3 items the name is "Untitled 3";
        ' after removals, names can repeat.
        Dim c As New Category("Untitled " & lvwCategories.Items.Count.ToString) With {.Group = targetGroup.Name}
        Dim lvi As ListViewItem = lvwCategories.Items.Add(New ListViewItem(c.Name) With {.Group = targetGroup, .Tag = c})
        lvi.Selected = True
        lvi.Focused = True
        lvi.EnsureVisible()
        SelectedCategory = c

        ' Selecting the default name lets the user's typing replace it.
        txtName.SelectAll()
        txtName.Focus()
        tbrMain_ValidateCategories.Enabled = lvwCategories.Items.Count > 0
    End Sub

    Private Sub tbrCategories_Remove_Click(sender As Object, e As EventArgs) Handles tbrCategories_Remove.Click
        'Remove all from end
        For i As Integer = lvwCategories.Items.Count - 1 To 0 Step -1
            ' Removing an item shifts later items down, so walking from the end keeps the indexes
            ' still to be checked valid.
            If lvwCategories.Items(i).Selected Then lvwCategories.Items(i).Remove()
        Next
        If lvwCategories.Items.Count > 0 Then
            ' Selects the last remaining item so the editors show a category again.
            lvwCategories.Items(lvwCategories.Items.Count - 1).Select(False)
        Else
            ' Nothing is left, so the editors are cleared and disabled without the handlers
            ' writing into a removed category.
            userFired = False
            SelectedCategory = Nothing
            userFired = True
        End If
        tbrMain_ValidateCategories.Enabled = lvwCategories.Items.Count > 0
    End Sub

    Private Sub tbrCategories_ToggleEnabled_Click(sender As Object, e As EventArgs) Handles tbrCategories_ToggleEnabled.Click
        ' Disabled categories stay listed but are drawn in the dimmed system color.
        SelectedCategory.IsEnabled = Not SelectedCategory.IsEnabled
        If SelectedCategory.IsEnabled Then
            lvwCategories.SelectedItems(0).ForeColor = SystemColors.ControlText
        Else
            lvwCategories.SelectedItems(0).ForeColor = SystemColors.ControlDark
        End If
    End Sub

    Private Sub tbrCategories_SetAsDefault_Click(sender As Object, e As EventArgs) Handles tbrCategories_SetAsDefault.Click
        lvwCategories.BeginUpdate()
        Dim category As Category
        For Each lvi As ListViewItem In lvwCategories.Items
            category = DirectCast(lvi.Tag, Category)
            ' Selected items toggle and all others are cleared. Clicking the current default
            ' therefore leaves no default, and clicking another item moves the default to it.
            If lvi.Selected Then
                category.IsDefault = Not category.IsDefault
            Else
                category.IsDefault = False
            End If
            If category.IsDefault Then
                lvi.Font = Core.Categories.IsDefaultItemFont
            Else
                lvi.Font = lvwCategories.Font
            End If
        Next
        lvwCategories.EndUpdate()
    End Sub

    Private Sub tbrCategories_Sort_Click(sender As Object, e As EventArgs) Handles tbrCategories_Sort.Click
        ' Orders only the list view by item text; SaveCategories sorts the shared list separately.
        lvwCategories.Sorting = SortOrder.Ascending
        lvwCategories.Sort()
    End Sub

    Private Sub tbrMain_ValidateCategories_Click(sender As Object, e As EventArgs) Handles tbrMain_ValidateCategories.Click
        ValidateCategories()
    End Sub

    Private Sub tbrCategories_CreateFolder_Click(sender As Object, e As EventArgs) Handles tbrCategories_CreateFolder.Click
        ' Checks run in order: empty, already exists, then create. %TICDRIVE% is expanded to
        ' the real drive before the path is checked or created.
        Dim folder As String = txtFolder.Text.Replace("%TICDRIVE%", Common.Locations.TicDrive)
        ' Tests the raw text, so a value holding only the placeholder still counts as entered.
        If txtFolder.Text.IsEmpty Then
            MessageBox.Show("Enter a folder path before attempting to create it.", "Create Folder for Category", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf folder.DirectoryExistsOnDisk Then
            MessageBox.Show("The folder for the current category already exists.", "Create Folder for Category", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf folder.CreateDirectory() Then
            MessageBox.Show("The folder for the selected category has been created.", "Folder Created", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("There was an error creating the folder for the selected category.", "Create Folder Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        If userFired Then
            ' The item text is refreshed from Category.ToString, not copied from the text box.
            SelectedCategory.Name = txtName.Text
            lvwCategories.SelectedItems(0).Text = SelectedCategory.ToString
        End If
    End Sub

    Private Sub cboIcon_SelectedItemChanged(sender As Object, e As ComboBoxEx.SelectedItemChangedEventArgs) Handles cboIcon.SelectedItemChanged
        If userFired Then
            ' The icon's item text is its key in CategoriesImageList, so it is also the list
            ' item's ImageKey.
            SelectedCategory.Icon = e.NewItem.Text
            lvwCategories.SelectedItems(0).ImageKey = SelectedCategory.Icon
        End If
    End Sub

    Private Sub cboGroup_TextChanged(sender As Object, e As EventArgs) Handles cboGroup.TextChanged
        If userFired Then
            ' Only the Category's Group text changes; the list view item keeps its current
            ' ListViewGroup.
            SelectedCategory.Group = cboGroup.Text
        End If
    End Sub

    Private Sub txtFolder_TextChanged(sender As Object, e As EventArgs) Handles txtFolder.TextChanged
        If userFired Then
            ' Stored as typed, placeholder included; %TICDRIVE% is expanded only where the path is
            ' used.
            SelectedCategory.Directory = txtFolder.Text
        End If
    End Sub

    Private Sub cmdFolder_Click(sender As Object, e As EventArgs) Handles cmdFolder.Click
        dlgFolder.Description = "Select the folder that should contain the images that are downloaded into the " & SelectedCategory.Name & " category."
        ' The placeholder is expanded so the dialog opens at the real folder. The chosen path is
        ' written back literally, and its TextChanged stores it in the Category.
        dlgFolder.SelectedPath = txtFolder.Text.Replace("%TICDRIVE%", Common.Locations.TicDrive)
        If dlgFolder.ShowDialog(Me) = DialogResult.OK Then
            txtFolder.Text = dlgFolder.SelectedPath
        End If
    End Sub

    Private Sub graFooter_Button2Clicked(sender As Object, e As EventArgs) Handles graFooter.Button2Clicked
        ' A missing name keeps the form open with the offending item selected.
        If AreCategoriesValid() Then
            SaveCategories()
            ' Refreshes the main window's list from the newly saved shared list.
            Core.Categories.Display(Common.Forms.Main.lvwCategories, Nothing, False, False)
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub graFooter_Button1Clicked(sender As Object, e As EventArgs) Handles graFooter.Button1Clicked
        Me.Close()
    End Sub

#Region "Functions"

    Private Sub ValidateCategories()
        lvwCategories.BeginUpdate()
        For Each lvi As ListViewItem In lvwCategories.Items
            ' A missing folder is flagged with state image 2. Once the folder exists, the flag
            ' becomes the selection marker or is cleared.
            If Not DirectCast(lvi.Tag, Category).DirectoryExists Then
                lvi.StateImageIndex = 2
            ElseIf lvi.StateImageIndex = 2 Then
                lvi.StateImageIndex = If(lvi.Selected, 1, -1)
            End If
        Next
        lvwCategories.EndUpdate()
    End Sub

    Private Function AreCategoriesValid() As Boolean
        For Each lvi As ListViewItem In lvwCategories.Items
            ' Stops at the first category without a name, selecting it and focusing the name box
            ' for correction.
            If DirectCast(lvi.Tag, Category).Name.IsEmpty Then
                Common.Messages.Category_NoNameSpecified()
                lvi.Select(False)
                txtName.Focus()
                Return False
            End If
        Next

        Return True
    End Function

    Private Sub PopulateImageComboBox()
        cboIcon.BeginUpdate()
        cboIcon.Items.Clear()
        With Common.Gui.CategoriesImageList.Images
            For Each k As String In .Keys
                ' Keys that start with an underscore are left out of the icon choices.
                If Not k.StartsWith("_") Then
                    cboIcon.Items.Add(k, .Item(k))
                End If
            Next
        End With
        cboIcon.EndUpdate()
    End Sub

    Private Sub PopulateGroupComboBox()
        With cboGroup
            .BeginUpdate()
            .Items.Clear()
            For Each category As Category In Core.Categories.List
                ' Each group name is added once, however many categories share it.
                If Not .Items.Contains(category.Group) Then
                    .Items.Add(category.Group)
                    .AutoCompleteCustomSource.Add(category.Group)
                End If
            Next
            .EndUpdate()
        End With
    End Sub

    Private Sub SaveCategories()
        ' Rebuilds the shared list from the list view, so removals and additions take effect, then
        ' sorts it with Category's default comparison.
        Core.Categories.List.Clear()
        For Each lvi As ListViewItem In lvwCategories.Items
            Core.Categories.List.Add(DirectCast(lvi.Tag, Category))
        Next
        Core.Categories.List.Sort()
    End Sub

#End Region

End Class
End Namespace
