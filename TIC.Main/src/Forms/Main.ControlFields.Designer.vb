Namespace Forms
Partial Class Main
    Inherits System.Windows.Forms.Form

    Friend WithEvents ctxItems_Download_Selected As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents ctxItems_Download_All As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator

    Friend WithEvents ctxItems_Download_SelectedToDirectory As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents ctxItems_Download_AllToDirectory As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents dlgFolder As System.Windows.Forms.FolderBrowserDialog

    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator

    Friend WithEvents mnuView_ArrangeWindows As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents mnuView_Categories As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents mnuDisplay As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents mnuDisplay_Tiles As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents mnuDisplay_LargeIcons As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents mnuDisplay_Separator1 As System.Windows.Forms.ToolStripSeparator

    Friend WithEvents mnuDisplay_GroupByFormat As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents graNav As VellaZa.Suite.Controls.SimpleGradientPanel

    Friend WithEvents picNav_First As System.Windows.Forms.PictureBox

    Friend WithEvents labNav_Position As System.Windows.Forms.Label

    Friend WithEvents picNav_Last As System.Windows.Forms.PictureBox

    Friend WithEvents picNav_Next As System.Windows.Forms.PictureBox

    Friend WithEvents picNav_Previous As System.Windows.Forms.PictureBox

    Friend WithEvents ctxItems_ReverseImageSearch As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents ctxItems_ReverseImageSearch_Google As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents Label1 As System.Windows.Forms.Label

    Friend WithEvents graNoItems3 As VellaZa.Suite.Controls.GradientPanel

    Friend WithEvents lnkNoItems3_Documentation As System.Windows.Forms.LinkLabel

    Friend WithEvents ctxCategories_Rename As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents graWrongDotNet As VellaZa.Suite.Controls.GradientPanel

    Friend WithEvents lnkWrongDotNet_VisitMicrosoftDotNet As System.Windows.Forms.LinkLabel

    Friend WithEvents labWrongDotNet_Info As System.Windows.Forms.Label

    Friend WithEvents SystemMenu As VellaZa.Suite.Controls.SystemMenu

    Friend WithEvents ctxCategories_AddCategory As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents ctxItems_OpenUrl As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents ctxCategories_Separator2 As System.Windows.Forms.ToolStripSeparator

    Friend WithEvents mnuTools_DupeChecker As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
End Class
End Namespace
