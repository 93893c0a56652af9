Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Categories
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tbrCategories = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.lnkName = New System.Windows.Forms.LinkLabel()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lnkIcon = New System.Windows.Forms.LinkLabel()
        Me.lnkGroup = New System.Windows.Forms.LinkLabel()
        Me.cboGroup = New System.Windows.Forms.ComboBox()
        Me.txtFolder = New System.Windows.Forms.TextBox()
        Me.lnkFolder = New System.Windows.Forms.LinkLabel()
        Me.dlgFolder = New System.Windows.Forms.FolderBrowserDialog()
        Me.lvwCategories = New VellaZa.Suite.Controls.ListView()
        Me.lvwCategories_Name = New System.Windows.Forms.ColumnHeader()
        Me.graFooter = New VellaZa.Suite.Controls.GradientPanel()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.labFolderCodes = New System.Windows.Forms.Label()
        Me.cmdFolder = New System.Windows.Forms.Button()
        Me.cboIcon = New VellaZa.Suite.Controls.ComboBoxEx()
        Me.tbrCategories_Add = New System.Windows.Forms.ToolStripButton()
        Me.tbrCategories_Remove = New System.Windows.Forms.ToolStripButton()
        Me.tbrCategories_ToggleEnabled = New System.Windows.Forms.ToolStripButton()
        Me.tbrCategories_SetAsDefault = New System.Windows.Forms.ToolStripButton()
        Me.tbrCategories_Sort = New System.Windows.Forms.ToolStripButton()
        Me.tbrMain_ValidateCategories = New System.Windows.Forms.ToolStripButton()
        Me.tbrCategories_CreateFolder = New System.Windows.Forms.ToolStripButton()
        Me.graHeader = New VellaZa.Suite.Controls.GradientPanel()
        Me.tbrCategories.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbrCategories
        '
        Me.tbrCategories.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tbrCategories.AutoSize = False
        Me.tbrCategories.Dock = System.Windows.Forms.DockStyle.None
        Me.tbrCategories.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tbrCategories.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbrCategories_Add, Me.tbrCategories_Remove, Me.ToolStripSeparator3, Me.tbrCategories_ToggleEnabled, Me.tbrCategories_SetAsDefault, Me.ToolStripSeparator1, Me.tbrCategories_Sort, Me.tbrMain_ValidateCategories, Me.tbrCategories_CreateFolder})
        Me.tbrCategories.Location = New System.Drawing.Point(6, 307)
        Me.tbrCategories.Name = "tbrCategories"
        Me.tbrCategories.Size = New System.Drawing.Size(189, 25)
        Me.tbrCategories.Stretch = True
        Me.tbrCategories.TabIndex = 1
        Me.tbrCategories.Text = "ToolStrip"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator1.Visible = False
        '
        'lnkName
        '
        Me.lnkName.AutoSize = True
        Me.lnkName.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkName.LinkColor = System.Drawing.SystemColors.ControlText
        Me.lnkName.Location = New System.Drawing.Point(209, 71)
        Me.lnkName.Name = "lnkName"
        Me.lnkName.Size = New System.Drawing.Size(34, 13)
        Me.lnkName.TabIndex = 4
        Me.lnkName.TabStop = True
        Me.lnkName.Text = "Name"
        Me.ToolTip.SetToolTip(Me.lnkName, "The name of the category. Use this to easily identify this category in the futur" &
        "e.")
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.Location = New System.Drawing.Point(253, 68)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(311, 21)
        Me.txtName.TabIndex = 2
        Me.ToolTip.SetToolTip(Me.txtName, "The name of the category. Use this to easily identify this category in the futur" &
        "e.")
        '
        'lnkIcon
        '
        Me.lnkIcon.AutoSize = True
        Me.lnkIcon.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkIcon.LinkColor = System.Drawing.SystemColors.ControlText
        Me.lnkIcon.Location = New System.Drawing.Point(209, 98)
        Me.lnkIcon.Name = "lnkIcon"
        Me.lnkIcon.Size = New System.Drawing.Size(28, 13)
        Me.lnkIcon.TabIndex = 6
        Me.lnkIcon.TabStop = True
        Me.lnkIcon.Text = "Icon"
        Me.ToolTip.SetToolTip(Me.lnkIcon, "The icon to display for the category")
        '
        'lnkGroup
        '
        Me.lnkGroup.AutoSize = True
        Me.lnkGroup.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkGroup.LinkColor = System.Drawing.SystemColors.ControlText
        Me.lnkGroup.Location = New System.Drawing.Point(209, 126)
        Me.lnkGroup.Name = "lnkGroup"
        Me.lnkGroup.Size = New System.Drawing.Size(36, 13)
        Me.lnkGroup.TabIndex = 8
        Me.lnkGroup.TabStop = True
        Me.lnkGroup.Text = "Group"
        Me.ToolTip.SetToolTip(Me.lnkGroup, "The group to place the category under; can be an existing group, or an entirely " &
        "new one")
        '
        'cboGroup
        '
        Me.cboGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboGroup.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cboGroup.FormattingEnabled = True
        Me.cboGroup.Location = New System.Drawing.Point(253, 123)
        Me.cboGroup.Name = "cboGroup"
        Me.cboGroup.Size = New System.Drawing.Size(311, 21)
        Me.cboGroup.TabIndex = 4
        Me.ToolTip.SetToolTip(Me.cboGroup, "The group to place the category under; can be an existing group, or an entirely " &
        "new one")
        '
        'txtFolder
        '
        Me.txtFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFolder.Location = New System.Drawing.Point(253, 150)
        Me.txtFolder.Name = "txtFolder"
        Me.txtFolder.Size = New System.Drawing.Size(277, 21)
        Me.txtFolder.TabIndex = 5
        Me.ToolTip.SetToolTip(Me.txtFolder, "The folder to place any items that are downloaded into the category")
        '
        'lnkFolder
        '
        Me.lnkFolder.AutoSize = True
        Me.lnkFolder.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkFolder.LinkColor = System.Drawing.SystemColors.ControlText
        Me.lnkFolder.Location = New System.Drawing.Point(209, 153)
        Me.lnkFolder.Name = "lnkFolder"
        Me.lnkFolder.Size = New System.Drawing.Size(37, 13)
        Me.lnkFolder.TabIndex = 10
        Me.lnkFolder.TabStop = True
        Me.lnkFolder.Text = "Folder"
        Me.ToolTip.SetToolTip(Me.lnkFolder, "The folder to place any items that are downloaded into the category")
        '
        'lvwCategories
        '
        Me.lvwCategories.AlternateLineColor = System.Drawing.Color.Empty
        Me.lvwCategories.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvwCategories.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvwCategories_Name})
        Me.lvwCategories.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvwCategories.Location = New System.Drawing.Point(6, 60)
        Me.lvwCategories.MultiSelect = False
        Me.lvwCategories.Name = "lvwCategories"
        Me.lvwCategories.Size = New System.Drawing.Size(189, 246)
        Me.lvwCategories.TabIndex = 0
        Me.lvwCategories.UseCompatibleStateImageBehavior = False
        Me.lvwCategories.View = System.Windows.Forms.View.Details
        '
        'lvwCategories_Name
        '
        Me.lvwCategories_Name.Text = "Categories"
        Me.lvwCategories_Name.Width = 132
        '
        'graFooter
        '
        Me.graFooter.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graFooter.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graFooter.Borders = VellaZa.Suite.Controls.GradientPanel.BordersFlag.Hidden
        Me.graFooter.Button1Text = "Cancel"
        Me.graFooter.Button2Text = "Save"
        Me.graFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.graFooter.EndColor = System.Drawing.Color.White
        Me.graFooter.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.graFooter.Location = New System.Drawing.Point(0, 336)
        Me.graFooter.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.graFooter.Name = "graFooter"
        Me.graFooter.Size = New System.Drawing.Size(578, 37)
        Me.graFooter.StartColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.graFooter.TabIndex = 7
        Me.graFooter.TitleColor = System.Drawing.SystemColors.ControlText
        Me.graFooter.TitleFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        '
        'ToolTip
        '
        '
        'labFolderCodes
        '
        Me.labFolderCodes.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.labFolderCodes.Location = New System.Drawing.Point(252, 178)
        Me.labFolderCodes.Name = "labFolderCodes"
        Me.labFolderCodes.Size = New System.Drawing.Size(278, 143)
        Me.labFolderCodes.TabIndex = 11
        Me.labFolderCodes.Text = "The following Folder codes are available:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "    %TICDRIVE%" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "        Denotes t" &
    "he drive that TIC is currently on, in the" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "        form of ""{ticdr" &
    "ive}"" (minus quotes)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'cmdFolder
        '
        Me.cmdFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFolder.Image = My.Resources.Resources.folder
        Me.cmdFolder.Location = New System.Drawing.Point(534, 148)
        Me.cmdFolder.Name = "cmdFolder"
        Me.cmdFolder.Size = New System.Drawing.Size(31, 25)
        Me.cmdFolder.TabIndex = 6
        Me.ToolTip.SetToolTip(Me.cmdFolder, "Browse for the destination folder for the category...")
        Me.cmdFolder.UseVisualStyleBackColor = True
        '
        'cboIcon
        '
        Me.cboIcon.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboIcon.BackColor = System.Drawing.SystemColors.Window
        Me.cboIcon.CueBanner = "Select an optional icon for this category..."
        Me.cboIcon.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboIcon.DropDownBackEndColor = System.Drawing.SystemColors.Window
        Me.cboIcon.DropDownBackStartColor = System.Drawing.SystemColors.Window
        Me.cboIcon.DropDownHeight = 200
        Me.cboIcon.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboIcon.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboIcon.FormattingEnabled = True
        Me.cboIcon.HighlightOverrideColor = System.Drawing.Color.Empty
        Me.cboIcon.IntegralHeight = False
        Me.cboIcon.Location = New System.Drawing.Point(253, 95)
        Me.cboIcon.Name = "cboIcon"
        Me.cboIcon.Size = New System.Drawing.Size(311, 22)
        Me.cboIcon.TabIndex = 3
        Me.ToolTip.SetToolTip(Me.cboIcon, "The icon to display for the category")
        '
        'tbrCategories_Add
        '
        Me.tbrCategories_Add.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbrCategories_Add.Image = My.Resources.Resources.bullet_square_glass_grey_add
        Me.tbrCategories_Add.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbrCategories_Add.Name = "tbrCategories_Add"
        Me.tbrCategories_Add.Size = New System.Drawing.Size(23, 22)
        Me.tbrCategories_Add.Text = "Add Category"
        '
        'tbrCategories_Remove
        '
        Me.tbrCategories_Remove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbrCategories_Remove.Image = My.Resources.Resources.bullet_square_glass_grey_delete
        Me.tbrCategories_Remove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbrCategories_Remove.Name = "tbrCategories_Remove"
        Me.tbrCategories_Remove.Size = New System.Drawing.Size(23, 22)
        Me.tbrCategories_Remove.Text = "Remove Category"
        '
        'tbrCategories_ToggleEnabled
        '
        Me.tbrCategories_ToggleEnabled.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbrCategories_ToggleEnabled.Image = My.Resources.Resources.bullet_square_glass_grey_toggle
        Me.tbrCategories_ToggleEnabled.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbrCategories_ToggleEnabled.Name = "tbrCategories_ToggleEnabled"
        Me.tbrCategories_ToggleEnabled.Size = New System.Drawing.Size(23, 22)
        Me.tbrCategories_ToggleEnabled.Text = "Enable/Disable"
        Me.tbrCategories_ToggleEnabled.ToolTipText = "Enable or disable the selected category (from appearing within the main window's " &
    "Categories list)"
        '
        'tbrCategories_SetAsDefault
        '
        Me.tbrCategories_SetAsDefault.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbrCategories_SetAsDefault.Image = My.Resources.Resources.bullet_square_glass_grey_checkbox_checked
        Me.tbrCategories_SetAsDefault.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbrCategories_SetAsDefault.Name = "tbrCategories_SetAsDefault"
        Me.tbrCategories_SetAsDefault.Size = New System.Drawing.Size(23, 22)
        Me.tbrCategories_SetAsDefault.Text = "Set Category as Default (pre-selected)"
        '
        'tbrCategories_Sort
        '
        Me.tbrCategories_Sort.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbrCategories_Sort.Image = My.Resources.Resources.sort_az_descending
        Me.tbrCategories_Sort.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbrCategories_Sort.Name = "tbrCategories_Sort"
        Me.tbrCategories_Sort.Size = New System.Drawing.Size(23, 22)
        Me.tbrCategories_Sort.Text = "Sort Categories in Ascending Order"
        Me.tbrCategories_Sort.Visible = False
        '
        'tbrMain_ValidateCategories
        '
        Me.tbrMain_ValidateCategories.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tbrMain_ValidateCategories.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbrMain_ValidateCategories.Image = My.Resources.Resources.folder_ok
        Me.tbrMain_ValidateCategories.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbrMain_ValidateCategories.Name = "tbrMain_ValidateCategories"
        Me.tbrMain_ValidateCategories.Size = New System.Drawing.Size(23, 22)
        Me.tbrMain_ValidateCategories.Text = "Check to ensure there are no problems with the category folders"
        '
        'tbrCategories_CreateFolder
        '
        Me.tbrCategories_CreateFolder.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tbrCategories_CreateFolder.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbrCategories_CreateFolder.Image = My.Resources.Resources.folder_new
        Me.tbrCategories_CreateFolder.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbrCategories_CreateFolder.Name = "tbrCategories_CreateFolder"
        Me.tbrCategories_CreateFolder.Size = New System.Drawing.Size(23, 22)
        Me.tbrCategories_CreateFolder.Text = "Create Folder for the selected Category"
        '
        'graHeader
        '
        Me.graHeader.Body = "Create and modify categories for your items."
        Me.graHeader.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graHeader.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graHeader.Borders = VellaZa.Suite.Controls.GradientPanel.BordersFlag.Bottom
        Me.graHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.graHeader.EndColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.graHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.graHeader.HighlightBottom = 9
        Me.graHeader.Image = My.Resources.Resources.bullet_square_glass_grey48
        Me.graHeader.ImageOffset = New System.Drawing.Point(7, 3)
        Me.graHeader.Location = New System.Drawing.Point(0, 0)
        Me.graHeader.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.graHeader.Name = "graHeader"
        Me.graHeader.Size = New System.Drawing.Size(578, 54)
        Me.graHeader.TabIndex = 0
        Me.graHeader.Title = "Item Categories"
        Me.graHeader.TitleBodyOffset = New System.Drawing.Point(60, 10)
        Me.graHeader.TitleColor = System.Drawing.SystemColors.ControlText
        Me.graHeader.TitleFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        '
        'Categories
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(578, 373)
        Me.Controls.Add(Me.cmdFolder)
        Me.Controls.Add(Me.txtFolder)
        Me.Controls.Add(Me.lnkFolder)
        Me.Controls.Add(Me.cboGroup)
        Me.Controls.Add(Me.lnkGroup)
        Me.Controls.Add(Me.cboIcon)
        Me.Controls.Add(Me.lnkIcon)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lnkName)
        Me.Controls.Add(Me.tbrCategories)
        Me.Controls.Add(Me.lvwCategories)
        Me.Controls.Add(Me.graFooter)
        Me.Controls.Add(Me.graHeader)
        Me.Controls.Add(Me.labFolderCodes)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 300)
        Me.Name = "Categories"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Categories"
        Me.tbrCategories.ResumeLayout(False)
        Me.tbrCategories.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents graHeader As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents graFooter As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents lvwCategories As VellaZa.Suite.Controls.ListView
    Friend WithEvents tbrCategories As ToolStrip
    Friend WithEvents tbrCategories_Add As ToolStripButton
    Friend WithEvents tbrCategories_Remove As ToolStripButton
    Friend WithEvents lvwCategories_Name As ColumnHeader
    Friend WithEvents lnkName As LinkLabel
    Friend WithEvents txtName As TextBox
    Friend WithEvents lnkIcon As LinkLabel
    Friend WithEvents cboIcon As VellaZa.Suite.Controls.ComboBoxEx
    Friend WithEvents lnkGroup As LinkLabel
    Friend WithEvents cboGroup As ComboBox
    Friend WithEvents txtFolder As TextBox
    Friend WithEvents lnkFolder As LinkLabel
    Friend WithEvents cmdFolder As Button
    Friend WithEvents dlgFolder As FolderBrowserDialog
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents tbrCategories_Sort As ToolStripButton
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents tbrCategories_SetAsDefault As ToolStripButton
    Friend WithEvents tbrCategories_ToggleEnabled As ToolStripButton
    Friend WithEvents ToolTip As ToolTip
    Friend WithEvents labFolderCodes As Label
    Friend WithEvents tbrCategories_CreateFolder As ToolStripButton
    Friend WithEvents tbrMain_ValidateCategories As ToolStripButton
End Class
End Namespace
