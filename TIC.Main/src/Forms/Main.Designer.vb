Namespace Forms
Partial Class [Main]
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolStripContainer = New System.Windows.Forms.ToolStripContainer()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.splitMenus = New System.Windows.Forms.SplitContainer()
        Me.lvwServices = New VellaZa.Suite.Controls.ListView()
        Me.lvwServices_Service = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.graNoServices = New VellaZa.Suite.Controls.GradientPanel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lvwCategories = New VellaZa.Suite.Controls.ListView()
        Me.lvwCategories_Category = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.graNoCategories = New VellaZa.Suite.Controls.GradientPanel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lvwItems = New VellaZa.Suite.Controls.ListView()
        Me.lvwItems_Item = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.graNoItems = New VellaZa.Suite.Controls.GradientPanel()
        Me.labNoItems_Title = New System.Windows.Forms.Label()
        Me.labNoItems_Body = New System.Windows.Forms.Label()
        Me.graNoItems2 = New VellaZa.Suite.Controls.GradientPanel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.graNoItems3 = New VellaZa.Suite.Controls.GradientPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lnkNoItems3_Documentation = New System.Windows.Forms.LinkLabel()
        Me.graWrongDotNet = New VellaZa.Suite.Controls.GradientPanel()
        Me.labWrongDotNet_Info = New System.Windows.Forms.Label()
        Me.lnkWrongDotNet_VisitMicrosoftDotNet = New System.Windows.Forms.LinkLabel()
        Me.graNav = New VellaZa.Suite.Controls.SimpleGradientPanel()
        Me.picNav_First = New System.Windows.Forms.PictureBox()
        Me.picNav_Previous = New System.Windows.Forms.PictureBox()
        Me.labNav_Position = New System.Windows.Forms.Label()
        Me.picNav_Next = New System.Windows.Forms.PictureBox()
        Me.picNav_Last = New System.Windows.Forms.PictureBox()
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_BackupRestore = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFile_Exit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuView_Viewer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuView_Bots = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuView_Log = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuView_Categories = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuView_LatestNews = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuView_ArrangeWindows = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDisplay = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDisplay_Tiles = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDisplay_LargeIcons = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDisplay_Separator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDisplay_GroupByFormat = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTools_Categories = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTools_PluginManager = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTools_DupeChecker = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTools_Options = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp_Documentation = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp_Documentation_Manual = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp_Documentation_Changes = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuHelp_OnTheWeb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp_OnTheWeb_TIC = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp_OnTheWeb_Plugins = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuHelp_OnTheWeb_Account = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp_OnTheWeb_Forum = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp_OnTheWeb_Wiki = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp_Separater = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuHelp_CheckForUpdates = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp_About = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBoss = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHide = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPremiumPack = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbrService = New System.Windows.Forms.ToolStrip()
        Me.tbrService_Download = New System.Windows.Forms.ToolStripButton()
        Me.tbrService_Previous = New System.Windows.Forms.ToolStripButton()
        Me.tbrService_Next = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbrService_Options = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbrService_Settings = New System.Windows.Forms.ToolStripButton()
        Me.tbrService_Website = New System.Windows.Forms.ToolStripButton()
        Me.tbrService_Information = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbrService_NothingSelected = New System.Windows.Forms.ToolStripLabel()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.tssGeneral = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tssNews = New System.Windows.Forms.ToolStripStatusLabel()
        Me.prgProgress = New System.Windows.Forms.ToolStripProgressBar()
        Me.tssProgressSize = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tssStop = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ctxItems = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ctxItems_PreviewSelected = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxItems_Download = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxItems_Download_Selected = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxItems_Download_All = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ctxItems_Download_SelectedToDirectory = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxItems_Download_AllToDirectory = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxItems_Separator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ctxItems_ReverseImageSearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxItems_ReverseImageSearch_Google = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxItems_CopyFilename = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxItems_CopyUrl = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxItems_OpenUrl = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxItems_Separator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ctxItems_HideSelected = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxItems_Separator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ctxItems_Clear = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxCategories = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ctxCategories_AddCategory = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxCategories_Separator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ctxCategories_OpenFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxCategories_Separator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ctxCategories_Rename = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxCategories_Edit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxCategories_Remove = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxSystray = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ctxSystray_ToggleWindow = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxSystray_Separator = New System.Windows.Forms.ToolStripSeparator()
        Me.ctxSystray_Exit = New System.Windows.Forms.ToolStripMenuItem()
        Me.icnSystray = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.tmrStartupUpdateCheck = New System.Windows.Forms.Timer(Me.components)
        Me.tmrGraNoItemsAnimator = New System.Windows.Forms.Timer(Me.components)
        Me.dlgFolder = New System.Windows.Forms.FolderBrowserDialog()
        Me.SystemMenu = New VellaZa.Suite.Controls.SystemMenu()
        Me.ToolStripContainer.BottomToolStripPanel.SuspendLayout()
        Me.ToolStripContainer.ContentPanel.SuspendLayout()
        Me.ToolStripContainer.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.splitMenus.Panel1.SuspendLayout()
        Me.splitMenus.Panel2.SuspendLayout()
        Me.splitMenus.SuspendLayout()
        Me.MenuStrip.SuspendLayout()
        Me.tbrService.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.ctxItems.SuspendLayout()
        Me.ctxCategories.SuspendLayout()
        Me.ctxSystray.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripContainer
        '
        Me.ToolStripContainer.BottomToolStripPanel.Controls.Add(Me.StatusStrip)
        Me.ToolStripContainer.ContentPanel.Controls.Add(Me.SplitContainer1)
        Me.ToolStripContainer.ContentPanel.Size = New System.Drawing.Size(784, 490)
        Me.ToolStripContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer.Name = "ToolStripContainer"
        Me.ToolStripContainer.Size = New System.Drawing.Size(784, 561)
        Me.ToolStripContainer.TabIndex = 0
        Me.ToolStripContainer.TopToolStripPanel.Controls.Add(Me.tbrService)
        Me.ToolStripContainer.TopToolStripPanel.Controls.Add(Me.MenuStrip)
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Panel1.Controls.Add(Me.splitMenus)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lvwItems)
        Me.SplitContainer1.Panel2.Controls.Add(Me.graNav)
        Me.SplitContainer1.Panel2.Controls.Add(Me.graNoItems3)
        Me.SplitContainer1.Panel2.Controls.Add(Me.graNoItems2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.graNoItems)
        Me.SplitContainer1.Panel2.Controls.Add(Me.graWrongDotNet)
        Me.SplitContainer1.Size = New System.Drawing.Size(784, 490)
        Me.SplitContainer1.SplitterDistance = 200
        Me.SplitContainer1.TabIndex = 0
        '
        'splitMenus
        '
        Me.splitMenus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMenus.Location = New System.Drawing.Point(0, 0)
        Me.splitMenus.Name = "splitMenus"
        Me.splitMenus.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.splitMenus.Panel1.Controls.Add(Me.graNoServices)
        Me.splitMenus.Panel1.Controls.Add(Me.lvwServices)
        Me.splitMenus.Panel2.Controls.Add(Me.graNoCategories)
        Me.splitMenus.Panel2.Controls.Add(Me.lvwCategories)
        Me.splitMenus.Size = New System.Drawing.Size(200, 490)
        Me.splitMenus.SplitterDistance = 250
        Me.splitMenus.TabIndex = 0
        '
        'lvwServices
        '
        Me.lvwServices.AlternateLineColor = System.Drawing.Color.Empty
        Me.lvwServices.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvwServices.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvwServices_Service})
        Me.lvwServices.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwServices.FullRowSelect = True
        Me.lvwServices.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvwServices.HideSelection = False
        Me.lvwServices.Location = New System.Drawing.Point(0, 0)
        Me.lvwServices.MultiSelect = False
        Me.lvwServices.Name = "lvwServices"
        Me.lvwServices.Size = New System.Drawing.Size(200, 250)
        Me.lvwServices.TabIndex = 0
        Me.lvwServices.UseCompatibleStateImageBehavior = False
        Me.lvwServices.View = System.Windows.Forms.View.Details
        '
        'lvwServices_Service
        '
        Me.lvwServices_Service.Text = "Service"
        Me.lvwServices_Service.Width = 180
        '
        'graNoServices
        '
        Me.graNoServices.Controls.Add(Me.Label6)
        Me.graNoServices.Controls.Add(Me.Label5)
        Me.graNoServices.Dock = System.Windows.Forms.DockStyle.Fill
        Me.graNoServices.EndColor = System.Drawing.Color.White
        Me.graNoServices.Location = New System.Drawing.Point(0, 0)
        Me.graNoServices.MiddleColor = System.Drawing.Color.White
        Me.graNoServices.Name = "graNoServices"
        Me.graNoServices.Size = New System.Drawing.Size(200, 250)
        Me.graNoServices.StartColor = System.Drawing.Color.White
        Me.graNoServices.TabIndex = 1
        Me.graNoServices.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label5.Location = New System.Drawing.Point(8, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "No services"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.ForeColor = System.Drawing.Color.DimGray
        Me.Label6.Location = New System.Drawing.Point(8, 26)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(185, 60)
        Me.Label6.Text = "No service packs are installed. Check for updates from the Help menu to get the baseline services."
        '
        'lvwCategories
        '
        Me.lvwCategories.AllowDrop = True
        Me.lvwCategories.AlternateLineColor = System.Drawing.Color.Empty
        Me.lvwCategories.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvwCategories.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvwCategories_Category})
        Me.lvwCategories.ContextMenuStrip = Me.ctxCategories
        Me.lvwCategories.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwCategories.FullRowSelect = True
        Me.lvwCategories.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvwCategories.HideSelection = False
        Me.lvwCategories.LabelEdit = True
        Me.lvwCategories.Location = New System.Drawing.Point(0, 0)
        Me.lvwCategories.MultiSelect = False
        Me.lvwCategories.Name = "lvwCategories"
        Me.lvwCategories.Size = New System.Drawing.Size(200, 236)
        Me.lvwCategories.TabIndex = 0
        Me.lvwCategories.UseCompatibleStateImageBehavior = False
        Me.lvwCategories.View = System.Windows.Forms.View.Details
        '
        'lvwCategories_Category
        '
        Me.lvwCategories_Category.Text = "Category"
        Me.lvwCategories_Category.Width = 180
        '
        'graNoCategories
        '
        Me.graNoCategories.Controls.Add(Me.Label4)
        Me.graNoCategories.Controls.Add(Me.Label3)
        Me.graNoCategories.Dock = System.Windows.Forms.DockStyle.Fill
        Me.graNoCategories.EndColor = System.Drawing.Color.White
        Me.graNoCategories.Location = New System.Drawing.Point(0, 0)
        Me.graNoCategories.MiddleColor = System.Drawing.Color.White
        Me.graNoCategories.Name = "graNoCategories"
        Me.graNoCategories.Size = New System.Drawing.Size(200, 236)
        Me.graNoCategories.StartColor = System.Drawing.Color.White
        Me.graNoCategories.TabIndex = 1
        Me.graNoCategories.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label3.Location = New System.Drawing.Point(8, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "No categories"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.ForeColor = System.Drawing.Color.DimGray
        Me.Label4.Location = New System.Drawing.Point(8, 26)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(185, 60)
        Me.Label4.Text = "Add a category from the Tools menu to choose the folders that downloads go to."
        '
        'lvwItems
        '
        Me.lvwItems.AlternateLineColor = System.Drawing.Color.Empty
        Me.lvwItems.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvwItems.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvwItems_Item})
        Me.lvwItems.ContextMenuStrip = Me.ctxItems
        Me.lvwItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwItems.HideSelection = False
        Me.lvwItems.Location = New System.Drawing.Point(0, 0)
        Me.lvwItems.MultiSelect = True
        Me.lvwItems.Name = "lvwItems"
        Me.lvwItems.ShowItemToolTips = True
        Me.lvwItems.Size = New System.Drawing.Size(580, 490)
        Me.lvwItems.TabIndex = 0
        Me.lvwItems.UseCompatibleStateImageBehavior = False
        Me.lvwItems.View = System.Windows.Forms.View.Tile
        '
        'lvwItems_Item
        '
        Me.lvwItems_Item.Text = "Item"
        Me.lvwItems_Item.Width = 400
        '
        'graNoItems
        '
        Me.graNoItems.Controls.Add(Me.labNoItems_Body)
        Me.graNoItems.Controls.Add(Me.labNoItems_Title)
        Me.graNoItems.Dock = System.Windows.Forms.DockStyle.Top
        Me.graNoItems.EndColor = System.Drawing.Color.White
        Me.graNoItems.Location = New System.Drawing.Point(0, 0)
        Me.graNoItems.MiddleColor = System.Drawing.Color.White
        Me.graNoItems.Name = "graNoItems"
        Me.graNoItems.Size = New System.Drawing.Size(580, 70)
        Me.graNoItems.StartColor = System.Drawing.Color.White
        Me.graNoItems.TabIndex = 1
        '
        'labNoItems_Title
        '
        Me.labNoItems_Title.AutoSize = True
        Me.labNoItems_Title.BackColor = System.Drawing.Color.Transparent
        Me.labNoItems_Title.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.labNoItems_Title.Location = New System.Drawing.Point(10, 10)
        Me.labNoItems_Title.Name = "labNoItems_Title"
        Me.labNoItems_Title.Text = "No items to display"
        '
        'labNoItems_Body
        '
        Me.labNoItems_Body.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labNoItems_Body.BackColor = System.Drawing.Color.Transparent
        Me.labNoItems_Body.ForeColor = System.Drawing.Color.DimGray
        Me.labNoItems_Body.Location = New System.Drawing.Point(12, 34)
        Me.labNoItems_Body.Name = "labNoItems_Body"
        Me.labNoItems_Body.Size = New System.Drawing.Size(556, 32)
        Me.labNoItems_Body.Text = "Select a service and press Download to list its items. {preview} previews an item and {download} downloads it to the selected category."
        '
        'graNoItems2
        '
        Me.graNoItems2.Controls.Add(Me.Label8)
        Me.graNoItems2.Controls.Add(Me.Label7)
        Me.graNoItems2.Dock = System.Windows.Forms.DockStyle.Top
        Me.graNoItems2.EndColor = System.Drawing.Color.White
        Me.graNoItems2.Location = New System.Drawing.Point(0, 70)
        Me.graNoItems2.MiddleColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.graNoItems2.Name = "graNoItems2"
        Me.graNoItems2.Size = New System.Drawing.Size(580, 62)
        Me.graNoItems2.StartColor = System.Drawing.Color.White
        Me.graNoItems2.TabIndex = 2
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label7.Location = New System.Drawing.Point(12, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Text = "Tip"
        '
        'Label8
        '
        Me.Label8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(12, 26)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(556, 32)
        Me.Label8.Text = "Right-click a service to see its options, and drop files on a category to copy them into its folder (hold CTRL to move them)."
        '
        'graNoItems3
        '
        Me.graNoItems3.Controls.Add(Me.lnkNoItems3_Documentation)
        Me.graNoItems3.Controls.Add(Me.Label1)
        Me.graNoItems3.Dock = System.Windows.Forms.DockStyle.Top
        Me.graNoItems3.EndColor = System.Drawing.Color.White
        Me.graNoItems3.Location = New System.Drawing.Point(0, 132)
        Me.graNoItems3.MiddleColor = System.Drawing.Color.White
        Me.graNoItems3.Name = "graNoItems3"
        Me.graNoItems3.Size = New System.Drawing.Size(580, 36)
        Me.graNoItems3.StartColor = System.Drawing.Color.White
        Me.graNoItems3.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.ForeColor = System.Drawing.Color.DimGray
        Me.Label1.Location = New System.Drawing.Point(12, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "New to The Image Collector?"
        '
        'lnkNoItems3_Documentation
        '
        Me.lnkNoItems3_Documentation.AutoSize = True
        Me.lnkNoItems3_Documentation.BackColor = System.Drawing.Color.Transparent
        Me.lnkNoItems3_Documentation.Location = New System.Drawing.Point(200, 10)
        Me.lnkNoItems3_Documentation.Name = "lnkNoItems3_Documentation"
        Me.lnkNoItems3_Documentation.TabStop = True
        Me.lnkNoItems3_Documentation.Text = "Read the documentation"
        '
        'graWrongDotNet
        '
        Me.graWrongDotNet.Controls.Add(Me.lnkWrongDotNet_VisitMicrosoftDotNet)
        Me.graWrongDotNet.Controls.Add(Me.labWrongDotNet_Info)
        Me.graWrongDotNet.Dock = System.Windows.Forms.DockStyle.Top
        Me.graWrongDotNet.EndColor = System.Drawing.Color.White
        Me.graWrongDotNet.Location = New System.Drawing.Point(0, 0)
        Me.graWrongDotNet.MiddleColor = System.Drawing.Color.MistyRose
        Me.graWrongDotNet.Name = "graWrongDotNet"
        Me.graWrongDotNet.Size = New System.Drawing.Size(580, 40)
        Me.graWrongDotNet.StartColor = System.Drawing.Color.White
        Me.graWrongDotNet.TabIndex = 4
        Me.graWrongDotNet.Visible = False
        '
        'labWrongDotNet_Info
        '
        Me.labWrongDotNet_Info.AutoSize = True
        Me.labWrongDotNet_Info.BackColor = System.Drawing.Color.Transparent
        Me.labWrongDotNet_Info.Location = New System.Drawing.Point(12, 6)
        Me.labWrongDotNet_Info.Name = "labWrongDotNet_Info"
        Me.labWrongDotNet_Info.Text = "The lists cannot be grouped: the .NET Framework 4.5.2 or later is needed."
        '
        'lnkWrongDotNet_VisitMicrosoftDotNet
        '
        Me.lnkWrongDotNet_VisitMicrosoftDotNet.AutoSize = True
        Me.lnkWrongDotNet_VisitMicrosoftDotNet.BackColor = System.Drawing.Color.Transparent
        Me.lnkWrongDotNet_VisitMicrosoftDotNet.Location = New System.Drawing.Point(12, 22)
        Me.lnkWrongDotNet_VisitMicrosoftDotNet.Name = "lnkWrongDotNet_VisitMicrosoftDotNet"
        Me.lnkWrongDotNet_VisitMicrosoftDotNet.TabStop = True
        Me.lnkWrongDotNet_VisitMicrosoftDotNet.Text = "Get the .NET Framework from Microsoft"
        '
        'graNav
        '
        Me.graNav.Controls.Add(Me.picNav_Last)
        Me.graNav.Controls.Add(Me.picNav_Next)
        Me.graNav.Controls.Add(Me.labNav_Position)
        Me.graNav.Controls.Add(Me.picNav_Previous)
        Me.graNav.Controls.Add(Me.picNav_First)
        Me.graNav.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.graNav.Location = New System.Drawing.Point(0, 466)
        Me.graNav.Name = "graNav"
        Me.graNav.Size = New System.Drawing.Size(580, 24)
        Me.graNav.TabIndex = 5
        Me.graNav.Visible = False
        '
        'picNav_First
        '
        Me.picNav_First.Location = New System.Drawing.Point(4, 4)
        Me.picNav_First.Name = "picNav_First"
        Me.picNav_First.Size = New System.Drawing.Size(16, 16)
        Me.picNav_First.TabStop = False
        '
        'picNav_Previous
        '
        Me.picNav_Previous.Image = My.Resources.nav_left_blue
        Me.picNav_Previous.Location = New System.Drawing.Point(24, 4)
        Me.picNav_Previous.Name = "picNav_Previous"
        Me.picNav_Previous.Size = New System.Drawing.Size(16, 16)
        Me.picNav_Previous.TabStop = False
        '
        'labNav_Position
        '
        Me.labNav_Position.AutoSize = True
        Me.labNav_Position.BackColor = System.Drawing.Color.Transparent
        Me.labNav_Position.Location = New System.Drawing.Point(46, 5)
        Me.labNav_Position.Name = "labNav_Position"
        Me.labNav_Position.Text = "Page 1"
        '
        'picNav_Next
        '
        Me.picNav_Next.Image = My.Resources.nav_right_blue
        Me.picNav_Next.Location = New System.Drawing.Point(96, 4)
        Me.picNav_Next.Name = "picNav_Next"
        Me.picNav_Next.Size = New System.Drawing.Size(16, 16)
        Me.picNav_Next.TabStop = False
        '
        'picNav_Last
        '
        Me.picNav_Last.Location = New System.Drawing.Point(116, 4)
        Me.picNav_Last.Name = "picNav_Last"
        Me.picNav_Last.Size = New System.Drawing.Size(16, 16)
        Me.picNav_Last.TabStop = False
        '
        'MenuStrip
        '
        Me.MenuStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuView, Me.mnuDisplay, Me.mnuTools, Me.mnuHelp, Me.HelpToolStripMenuItem, Me.mnuBoss, Me.mnuHide, Me.mnuPremiumPack})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Size = New System.Drawing.Size(784, 24)
        Me.MenuStrip.TabIndex = 0
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile_BackupRestore, Me.ToolStripSeparator8, Me.mnuFile_Exit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Text = "&File"
        Me.mnuFile_BackupRestore.Image = My.Resources.data_floppy_disk
        Me.mnuFile_BackupRestore.Name = "mnuFile_BackupRestore"
        Me.mnuFile_BackupRestore.Text = "&Backup && Restore..."
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.mnuFile_Exit.Name = "mnuFile_Exit"
        Me.mnuFile_Exit.Text = "E&xit"
        '
        'mnuView
        '
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuView_Viewer, Me.mnuView_Bots, Me.mnuView_Log, Me.mnuView_Categories, Me.ToolStripSeparator7, Me.mnuView_LatestNews, Me.ToolStripSeparator11, Me.mnuView_ArrangeWindows})
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Text = "&View"
        Me.mnuView_Viewer.Name = "mnuView_Viewer"
        Me.mnuView_Viewer.Text = "&Viewer"
        Me.mnuView_Bots.Image = My.Resources.robot
        Me.mnuView_Bots.Name = "mnuView_Bots"
        Me.mnuView_Bots.Text = "&Bots"
        Me.mnuView_Log.Name = "mnuView_Log"
        Me.mnuView_Log.Text = "&Log"
        Me.mnuView_Categories.Checked = True
        Me.mnuView_Categories.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuView_Categories.Name = "mnuView_Categories"
        Me.mnuView_Categories.Text = "&Categories List"
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.mnuView_LatestNews.Name = "mnuView_LatestNews"
        Me.mnuView_LatestNews.Text = "Latest &News"
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.mnuView_ArrangeWindows.Name = "mnuView_ArrangeWindows"
        Me.mnuView_ArrangeWindows.Text = "&Arrange Windows"
        '
        'mnuDisplay
        '
        Me.mnuDisplay.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDisplay_Tiles, Me.mnuDisplay_LargeIcons, Me.mnuDisplay_Separator1, Me.mnuDisplay_GroupByFormat})
        Me.mnuDisplay.Name = "mnuDisplay"
        Me.mnuDisplay.Text = "&Display"
        Me.mnuDisplay_Tiles.Name = "mnuDisplay_Tiles"
        Me.mnuDisplay_Tiles.Text = "&Tiles"
        Me.mnuDisplay_LargeIcons.Name = "mnuDisplay_LargeIcons"
        Me.mnuDisplay_LargeIcons.Text = "&Large Icons"
        Me.mnuDisplay_Separator1.Name = "mnuDisplay_Separator1"
        Me.mnuDisplay_GroupByFormat.Name = "mnuDisplay_GroupByFormat"
        Me.mnuDisplay_GroupByFormat.Text = "&Group by Format"
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTools_Categories, Me.ToolStripSeparator5, Me.mnuTools_PluginManager, Me.mnuTools_DupeChecker, Me.ToolStripSeparator3, Me.mnuTools_Options})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Text = "&Tools"
        Me.mnuTools_Categories.Image = My.Resources.folder
        Me.mnuTools_Categories.Name = "mnuTools_Categories"
        Me.mnuTools_Categories.Text = "&Categories..."
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.mnuTools_PluginManager.Image = My.Resources.component_blue
        Me.mnuTools_PluginManager.Name = "mnuTools_PluginManager"
        Me.mnuTools_PluginManager.Text = "&Plugin Manager..."
        Me.mnuTools_DupeChecker.Name = "mnuTools_DupeChecker"
        Me.mnuTools_DupeChecker.Text = "&Dupe Checker..."
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.mnuTools_Options.Name = "mnuTools_Options"
        Me.mnuTools_Options.Text = "&Options..."
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelp_Documentation, Me.ToolStripSeparator9, Me.mnuHelp_OnTheWeb, Me.mnuHelp_Separater, Me.mnuHelp_CheckForUpdates, Me.mnuHelp_About})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Text = "&Help"
        Me.mnuHelp_Documentation.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelp_Documentation_Manual, Me.mnuHelp_Documentation_Changes})
        Me.mnuHelp_Documentation.Image = My.Resources.help
        Me.mnuHelp_Documentation.Name = "mnuHelp_Documentation"
        Me.mnuHelp_Documentation.Text = "&Documentation"
        Me.mnuHelp_Documentation_Manual.Name = "mnuHelp_Documentation_Manual"
        Me.mnuHelp_Documentation_Manual.Text = "&Manual"
        Me.mnuHelp_Documentation_Changes.Name = "mnuHelp_Documentation_Changes"
        Me.mnuHelp_Documentation_Changes.Text = "&Changes"
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.mnuHelp_OnTheWeb.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelp_OnTheWeb_TIC, Me.mnuHelp_OnTheWeb_Plugins, Me.ToolStripSeparator10, Me.mnuHelp_OnTheWeb_Account, Me.mnuHelp_OnTheWeb_Forum, Me.mnuHelp_OnTheWeb_Wiki})
        Me.mnuHelp_OnTheWeb.Image = My.Resources.house
        Me.mnuHelp_OnTheWeb.Name = "mnuHelp_OnTheWeb"
        Me.mnuHelp_OnTheWeb.Text = "On the &Web"
        Me.mnuHelp_OnTheWeb_TIC.Name = "mnuHelp_OnTheWeb_TIC"
        Me.mnuHelp_OnTheWeb_TIC.Text = "&The Image Collector"
        Me.mnuHelp_OnTheWeb_Plugins.Name = "mnuHelp_OnTheWeb_Plugins"
        Me.mnuHelp_OnTheWeb_Plugins.Text = "&Plugins"
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.mnuHelp_OnTheWeb_Account.Name = "mnuHelp_OnTheWeb_Account"
        Me.mnuHelp_OnTheWeb_Account.Text = "&Account"
        Me.mnuHelp_OnTheWeb_Forum.Name = "mnuHelp_OnTheWeb_Forum"
        Me.mnuHelp_OnTheWeb_Forum.Text = "&Forum"
        Me.mnuHelp_OnTheWeb_Wiki.Name = "mnuHelp_OnTheWeb_Wiki"
        Me.mnuHelp_OnTheWeb_Wiki.Text = "&Wiki"
        Me.mnuHelp_Separater.Name = "mnuHelp_Separater"
        Me.mnuHelp_CheckForUpdates.Image = My.Resources.refresh
        Me.mnuHelp_CheckForUpdates.Name = "mnuHelp_CheckForUpdates"
        Me.mnuHelp_CheckForUpdates.Text = "Check for &Updates"
        Me.mnuHelp_About.Image = My.Resources.about
        Me.mnuHelp_About.Name = "mnuHelp_About"
        Me.mnuHelp_About.Text = "&About"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Text = "Help"
        Me.HelpToolStripMenuItem.Visible = False
        '
        'mnuBoss
        '
        Me.mnuBoss.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.mnuBoss.Name = "mnuBoss"
        Me.mnuBoss.Text = "Boss"
        '
        'mnuHide
        '
        Me.mnuHide.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.mnuHide.Name = "mnuHide"
        Me.mnuHide.Text = "Hide"
        '
        'mnuPremiumPack
        '
        Me.mnuPremiumPack.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.mnuPremiumPack.Image = My.Resources.box_white_surprise2
        Me.mnuPremiumPack.Name = "mnuPremiumPack"
        Me.mnuPremiumPack.Text = "Premium Pack"
        '
        'tbrService
        '
        Me.tbrService.Dock = System.Windows.Forms.DockStyle.None
        Me.tbrService.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tbrService.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbrService_Download, Me.tbrService_Previous, Me.tbrService_Next, Me.ToolStripSeparator1, Me.tbrService_Options, Me.ToolStripSeparator2, Me.tbrService_Settings, Me.tbrService_Website, Me.tbrService_Information, Me.ToolStripSeparator4, Me.tbrService_NothingSelected})
        Me.tbrService.Location = New System.Drawing.Point(3, 24)
        Me.tbrService.Name = "tbrService"
        Me.tbrService.Size = New System.Drawing.Size(781, 25)
        Me.tbrService.Stretch = True
        Me.tbrService.TabIndex = 1
        '
        'tbrService_Download
        '
        Me.tbrService_Download.Image = My.Resources.arrow_right_green
        Me.tbrService_Download.Name = "tbrService_Download"
        Me.tbrService_Download.Text = "Download"
        Me.tbrService_Download.ToolTipText = "Get the items of the selected service [Space]"
        Me.tbrService_Download.Visible = False
        '
        'tbrService_Previous
        '
        Me.tbrService_Previous.Image = My.Resources.nav_left_blue
        Me.tbrService_Previous.Name = "tbrService_Previous"
        Me.tbrService_Previous.Text = "Previous"
        Me.tbrService_Previous.Visible = False
        '
        'tbrService_Next
        '
        Me.tbrService_Next.Image = My.Resources.nav_right_blue
        Me.tbrService_Next.Name = "tbrService_Next"
        Me.tbrService_Next.Text = "Next"
        Me.tbrService_Next.Visible = False
        '
        'tbrService_Options
        '
        Me.tbrService_Options.Image = My.Resources.navigate_down
        Me.tbrService_Options.Name = "tbrService_Options"
        Me.tbrService_Options.Text = "Options"
        Me.tbrService_Options.Visible = False
        '
        'tbrService_Settings
        '
        Me.tbrService_Settings.Image = My.Resources.component_blue
        Me.tbrService_Settings.Name = "tbrService_Settings"
        Me.tbrService_Settings.Text = "Settings"
        Me.tbrService_Settings.Visible = False
        '
        'tbrService_Website
        '
        Me.tbrService_Website.Image = My.Resources.house
        Me.tbrService_Website.Name = "tbrService_Website"
        Me.tbrService_Website.Text = "Website"
        Me.tbrService_Website.Visible = False
        '
        'tbrService_Information
        '
        Me.tbrService_Information.Image = My.Resources.about
        Me.tbrService_Information.Name = "tbrService_Information"
        Me.tbrService_Information.Text = "Information"
        Me.tbrService_Information.Visible = False
        '
        'tbrService_NothingSelected
        '
        Me.tbrService_NothingSelected.ForeColor = System.Drawing.Color.DimGray
        Me.tbrService_NothingSelected.Name = "tbrService_NothingSelected"
        Me.tbrService_NothingSelected.Text = "Select a service from the list."
        '
        'StatusStrip
        '
        Me.StatusStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tssGeneral, Me.tssNews, Me.prgProgress, Me.tssProgressSize, Me.tssStop})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 0)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(784, 22)
        Me.StatusStrip.TabIndex = 0
        '
        'tssGeneral
        '
        Me.tssGeneral.Image = My.Resources.about
        Me.tssGeneral.Name = "tssGeneral"
        Me.tssGeneral.Spring = True
        Me.tssGeneral.Text = "Ready."
        Me.tssGeneral.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tssNews
        '
        Me.tssNews.Image = My.Resources.messages
        Me.tssNews.IsLink = True
        Me.tssNews.Name = "tssNews"
        Me.tssNews.Text = "News"
        Me.tssNews.Visible = False
        '
        'prgProgress
        '
        Me.prgProgress.Name = "prgProgress"
        Me.prgProgress.Size = New System.Drawing.Size(120, 16)
        Me.prgProgress.Visible = False
        '
        'tssProgressSize
        '
        Me.tssProgressSize.Name = "tssProgressSize"
        Me.tssProgressSize.Visible = False
        '
        'tssStop
        '
        Me.tssStop.Image = My.Resources.sign_stop
        Me.tssStop.Name = "tssStop"
        Me.tssStop.Visible = False
        '
        'ctxItems
        '
        Me.ctxItems.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ctxItems_PreviewSelected, Me.ctxItems_Download, Me.ctxItems_Separator1, Me.ctxItems_ReverseImageSearch, Me.ctxItems_CopyFilename, Me.ctxItems_CopyUrl, Me.ctxItems_OpenUrl, Me.ctxItems_Separator2, Me.ctxItems_HideSelected, Me.ctxItems_Separator3, Me.ctxItems_Clear})
        Me.ctxItems.Name = "ctxItems"
        Me.ctxItems_PreviewSelected.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ctxItems_PreviewSelected.Name = "ctxItems_PreviewSelected"
        Me.ctxItems_PreviewSelected.Text = "&Preview Selected"
        Me.ctxItems_Download.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ctxItems_Download_Selected, Me.ctxItems_Download_All, Me.ToolStripSeparator6, Me.ctxItems_Download_SelectedToDirectory, Me.ctxItems_Download_AllToDirectory})
        Me.ctxItems_Download.Image = My.Resources.arrow_right_green
        Me.ctxItems_Download.Name = "ctxItems_Download"
        Me.ctxItems_Download.Text = "&Download"
        Me.ctxItems_Download_Selected.Name = "ctxItems_Download_Selected"
        Me.ctxItems_Download_Selected.Text = "&Selected"
        Me.ctxItems_Download_All.Name = "ctxItems_Download_All"
        Me.ctxItems_Download_All.Text = "&All"
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ctxItems_Download_SelectedToDirectory.Image = My.Resources.folder
        Me.ctxItems_Download_SelectedToDirectory.Name = "ctxItems_Download_SelectedToDirectory"
        Me.ctxItems_Download_SelectedToDirectory.Text = "Selected to &Folder..."
        Me.ctxItems_Download_AllToDirectory.Name = "ctxItems_Download_AllToDirectory"
        Me.ctxItems_Download_AllToDirectory.Text = "All to F&older..."
        Me.ctxItems_Separator1.Name = "ctxItems_Separator1"
        Me.ctxItems_ReverseImageSearch.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ctxItems_ReverseImageSearch_Google})
        Me.ctxItems_ReverseImageSearch.Image = My.Resources.spy
        Me.ctxItems_ReverseImageSearch.Name = "ctxItems_ReverseImageSearch"
        Me.ctxItems_ReverseImageSearch.Text = "&Reverse Image Search"
        Me.ctxItems_ReverseImageSearch_Google.Name = "ctxItems_ReverseImageSearch_Google"
        Me.ctxItems_ReverseImageSearch_Google.Text = "&Google"
        Me.ctxItems_CopyFilename.Name = "ctxItems_CopyFilename"
        Me.ctxItems_CopyFilename.Text = "Copy File&name"
        Me.ctxItems_CopyUrl.Name = "ctxItems_CopyUrl"
        Me.ctxItems_CopyUrl.Text = "Copy &URL"
        Me.ctxItems_OpenUrl.Name = "ctxItems_OpenUrl"
        Me.ctxItems_OpenUrl.Text = "&Open URL in Browser"
        Me.ctxItems_Separator2.Name = "ctxItems_Separator2"
        Me.ctxItems_HideSelected.Name = "ctxItems_HideSelected"
        Me.ctxItems_HideSelected.Text = "&Hide Selected"
        Me.ctxItems_Separator3.Name = "ctxItems_Separator3"
        Me.ctxItems_Clear.Image = My.Resources.delete
        Me.ctxItems_Clear.Name = "ctxItems_Clear"
        Me.ctxItems_Clear.Text = "&Clear List"
        '
        'ctxCategories
        '
        Me.ctxCategories.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ctxCategories_AddCategory, Me.ctxCategories_Separator2, Me.ctxCategories_OpenFolder, Me.ctxCategories_Separator1, Me.ctxCategories_Rename, Me.ctxCategories_Edit, Me.ctxCategories_Remove})
        Me.ctxCategories.Name = "ctxCategories"
        Me.ctxCategories_AddCategory.Image = My.Resources.bullet_square_glass_grey_add
        Me.ctxCategories_AddCategory.Name = "ctxCategories_AddCategory"
        Me.ctxCategories_AddCategory.Text = "&Add Category..."
        Me.ctxCategories_Separator2.Name = "ctxCategories_Separator2"
        Me.ctxCategories_OpenFolder.Image = My.Resources.folder
        Me.ctxCategories_OpenFolder.Name = "ctxCategories_OpenFolder"
        Me.ctxCategories_OpenFolder.Text = "&Open Folder"
        Me.ctxCategories_Separator1.Name = "ctxCategories_Separator1"
        Me.ctxCategories_Rename.Name = "ctxCategories_Rename"
        Me.ctxCategories_Rename.Text = "Re&name"
        Me.ctxCategories_Edit.Name = "ctxCategories_Edit"
        Me.ctxCategories_Edit.Text = "&Edit..."
        Me.ctxCategories_Remove.Image = My.Resources.bullet_square_glass_grey_delete
        Me.ctxCategories_Remove.Name = "ctxCategories_Remove"
        Me.ctxCategories_Remove.Text = "&Remove"
        '
        'ctxSystray
        '
        Me.ctxSystray.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ctxSystray_ToggleWindow, Me.ctxSystray_Separator, Me.ctxSystray_Exit})
        Me.ctxSystray.Name = "ctxSystray"
        Me.ctxSystray_ToggleWindow.Name = "ctxSystray_ToggleWindow"
        Me.ctxSystray_ToggleWindow.Text = "&Hide Window"
        Me.ctxSystray_Separator.Name = "ctxSystray_Separator"
        Me.ctxSystray_Exit.Name = "ctxSystray_Exit"
        Me.ctxSystray_Exit.Text = "E&xit"
        '
        'icnSystray
        '
        Me.icnSystray.ContextMenuStrip = Me.ctxSystray
        Me.icnSystray.Text = "The Image Collector"
        '
        'tmrStartupUpdateCheck
        '
        Me.tmrStartupUpdateCheck.Interval = 2000
        '
        'tmrGraNoItemsAnimator
        '
        Me.tmrGraNoItemsAnimator.Interval = 30
        '
        'SystemMenu
        '
        Me.SystemMenu.Form = Me
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.ToolStripContainer)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainMenuStrip = Me.MenuStrip
        Me.MinimumSize = New System.Drawing.Size(400, 300)
        Me.Name = "Main"
        Me.Text = "The Image Collector"
        Me.ToolStripContainer.BottomToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer.BottomToolStripPanel.PerformLayout()
        Me.ToolStripContainer.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer.ResumeLayout(False)
        Me.ToolStripContainer.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.splitMenus.Panel1.ResumeLayout(False)
        Me.splitMenus.Panel2.ResumeLayout(False)
        Me.splitMenus.ResumeLayout(False)
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.tbrService.ResumeLayout(False)
        Me.tbrService.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ctxItems.ResumeLayout(False)
        Me.ctxCategories.ResumeLayout(False)
        Me.ctxSystray.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
