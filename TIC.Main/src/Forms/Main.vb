' Declares the main window titled "The Image Collector" as a designer-marked partial form, with a
' title constant, a few private state fields and Friend WithEvents references to its menus,
' toolbar, list views, gradient panels, timers, context menus and tray icon. The constructor calls
' InitializeComponent before anything else, so code that runs after construction can use the
' control references. Friend scope lets other code in the same assembly reach the controls
' directly. WithEvents lets handlers attach through Handles clauses. The private fields carry
' state between events and are shared by every method of the partial class.
Imports VellaZa.Suite.Network
Imports VellaZa.Suite.FileSystem
Imports VellaZa.Pique
Imports VellaZa.Suite.Core
Imports System.Threading
Imports System.ComponentModel
Imports System.IO.Compression
Imports Newtonsoft.Json
Imports VellaZa.Suite.Controls
Imports System.Drawing.Drawing2D
Imports VellaZa.Suite
Imports VellaZa.Suite.Services
Imports System.Xml.XPath

Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Main
    Inherits System.Windows.Forms.Form
#Region "The Meta"

    ''' <summary>
    ''' The title keeps the literal marker %portablemode% inside the string. Any text shown from
    ''' this constant keeps that marker unless a caller replaces it before assigning the window
    ''' text.
    ''' </summary>
    Private Const WINDOW_TITLE As String = "The Image Collector%portablemode%"
        ''' <summary>
        ''' Holds a single list item reference. It starts as Nothing, so any code that reads it must
        ''' allow for no item being set.
        ''' </summary>
        Private preDragDropItem As System.Windows.Forms.ListViewItem
        ''' <summary>
        ''' Starts at 0, because Integer fields default to zero. It is paired by name with
        ''' tmrGraNoItemsAnimator and graNoItems, so it belongs to that animation's state.
        ''' </summary>
        Private graNoItemsAnimator_Value As Integer
        ''' <summary>
        ''' This is an Integer set to 1 rather than a Boolean. It can therefore carry a signed step
        ''' such as 1 or -1, where a Boolean could only hold a flag.
        ''' </summary>
        Private graNoItemsAnimator_GoingUp As Integer = 1

#End Region

    ''' <summary>
    ''' Declared with no initializer, so it is Nothing until something assigns a container to it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The constructor takes no arguments. InitializeComponent must run first so the WithEvents
    ''' fields below are populated before other initialisation code touches them.
    ''' </summary>
    Public Sub New()
        ' Dit is nodig voor de Windows Form Designer.
        InitializeComponent()

        ' Voeg eventuele initialisatie na de InitializeComponent()-aanroep toe

    End Sub

    ''' <summary>
    ''' Assigning a new object to any WithEvents field detaches handlers from the old object and
    ''' attaches them to the new one. Replacing a control at run time therefore keeps its
    ''' Handles-wired events.
    ''' </summary>
    Friend WithEvents ToolStripContainer As System.Windows.Forms.ToolStripContainer
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents splitMenus As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' The three list views use the VellaZa.Suite.Controls.ListView type rather than the standard
    ''' Windows Forms one. Code that changes them should expect that control's behaviour.
    ''' </summary>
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
    ''' <summary>
    ''' Column headers are separate objects from their list views. Each one serves as the named
    ''' handle for its view's single visible column.
    ''' </summary>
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
    ''' <summary>
    ''' The items, categories and systray context menus each have their own separator and action
    ''' items. Adding an action means declaring its menu item here alongside the others.
    ''' </summary>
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
    ''' <summary>
    ''' graNoItems, graNoCategories, graNoServices and graNoItems2 are gradient panels, each paired
    ''' with labels. The names match the three list views, so each panel stands beside the list it
    ''' relates to.
    ''' </summary>
    Friend WithEvents graNoItems As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents labNoItems_Title As System.Windows.Forms.Label
    Friend WithEvents labNoItems_Body As System.Windows.Forms.Label
    Friend WithEvents graNoCategories As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents graNoServices As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ctxCategories_Remove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHide As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The NotifyIcon and ctxSystray give the window a presence in the notification area.
    ''' ctxSystray_ToggleWindow and ctxSystray_Exit are the actions reachable from there.
    ''' </summary>
    Friend WithEvents icnSystray As System.Windows.Forms.NotifyIcon
    Friend WithEvents ctxSystray As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ctxSystray_Exit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxSystray_ToggleWindow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxSystray_Separator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbrService_Settings As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuPremiumPack As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxItems_Separator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ctxItems_Clear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp_Documentation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBoss As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssNews As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnuView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuView_Viewer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuView_Bots As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuView_LatestNews As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_BackupRestore As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' The two fields here and at tmrGraNoItemsAnimator are System.Windows.Forms.Timer. Their Tick
    ''' events run on the UI thread, so handlers can touch controls without marshalling.
    ''' </summary>
    Friend WithEvents tmrStartupUpdateCheck As System.Windows.Forms.Timer
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuHelp_OnTheWeb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp_OnTheWeb_TIC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp_OnTheWeb_Plugins As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuHelp_OnTheWeb_Account As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp_OnTheWeb_Forum As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuView_Log As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxItems_CopyUrl As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents graNoItems2 As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ctxItems_PreviewSelected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxItems_Separator1 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' This timer shares its name stem with graNoItemsAnimator_Value and
    ''' graNoItemsAnimator_GoingUp. Those private fields are where its state persists between ticks.
    ''' </summary>
    Friend WithEvents tmrGraNoItemsAnimator As System.Windows.Forms.Timer
    Friend WithEvents ctxItems_Separator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ctxItems_HideSelected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp_OnTheWeb_Wiki As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp_Documentation_Manual As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp_Documentation_Changes As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Declared last among the controls. ctxItems_Download belongs to the items context menu with
    ''' the copy, preview, hide and clear entries.
    ''' </summary>
    Friend WithEvents ctxItems_Download As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
