Namespace Forms
Partial Class [Main]
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolStripContainer As System.Windows.Forms.ToolStripContainer
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents splitMenus As System.Windows.Forms.SplitContainer
    Friend WithEvents lvwServices As VellaZa.Suite.Controls.ListView
    Friend WithEvents lvwCategories As VellaZa.Suite.Controls.ListView
    Friend WithEvents lvwItems As VellaZa.Suite.Controls.ListView
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents tssGeneral As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnuFile_Exit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_Options As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents prgProgress As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents mnuTools_Categories As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lvwCategories_Category As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwServices_Service As System.Windows.Forms.ColumnHeader
    Friend WithEvents tbrService As System.Windows.Forms.ToolStrip
    Friend WithEvents tbrService_Previous As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbrService_Next As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbrService_Download As System.Windows.Forms.ToolStripButton
    Friend WithEvents lvwItems_Item As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbrService_NothingSelected As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbrService_Information As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbrService_Options As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ctxItems As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ctxItems_CopyFilename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxCategories As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ctxCategories_OpenFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxCategories_Separator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ctxCategories_Edit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp_About As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssStop As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tssProgressSize As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnuHelp_CheckForUpdates As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp_Separater As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbrService_Website As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuTools_PluginManager As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents graNoItems As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents labNoItems_Title As System.Windows.Forms.Label
End Class
End Namespace
