Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Browser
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
        Me.WebBrowser = New System.Windows.Forms.WebBrowser()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tbrMain_Back = New System.Windows.Forms.ToolStripButton()
        Me.tbrMain_Forward = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbrMain_Home = New System.Windows.Forms.ToolStripSplitButton()
        Me.tbrMain_Home_TheImageCollector = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbrMain_Home_PremiumPacks = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbrMain_Home_Forum = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbrMain_Home_AuthorTwitter = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbrMain_Address = New System.Windows.Forms.ToolStripTextBox()
        Me.tbrMain_GoRefresh = New System.Windows.Forms.ToolStripButton()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tssGeneral = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'WebBrowser
        '
        Me.WebBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser.Location = New System.Drawing.Point(0, 25)
        Me.WebBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser.Name = "WebBrowser"
        Me.WebBrowser.ScriptErrorsSuppressed = True
        Me.WebBrowser.Size = New System.Drawing.Size(781, 475)
        Me.WebBrowser.TabIndex = 0
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbrMain_Back, Me.tbrMain_Forward, Me.ToolStripSeparator2, Me.tbrMain_Home, Me.ToolStripSeparator1, Me.tbrMain_Address, Me.tbrMain_GoRefresh})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(781, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tbrMain_Back
        '
        Me.tbrMain_Back.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbrMain_Back.Enabled = False
        Me.tbrMain_Back.Image = My.Resources.Resources.nav_left_blue
        Me.tbrMain_Back.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbrMain_Back.Name = "tbrMain_Back"
        Me.tbrMain_Back.Size = New System.Drawing.Size(23, 22)
        Me.tbrMain_Back.Text = "Back"
        '
        'tbrMain_Forward
        '
        Me.tbrMain_Forward.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbrMain_Forward.Enabled = False
        Me.tbrMain_Forward.Image = My.Resources.Resources.nav_right_blue
        Me.tbrMain_Forward.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbrMain_Forward.Name = "tbrMain_Forward"
        Me.tbrMain_Forward.Size = New System.Drawing.Size(23, 22)
        Me.tbrMain_Forward.Text = "Forward"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tbrMain_Home
        '
        Me.tbrMain_Home.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbrMain_Home.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbrMain_Home_TheImageCollector, Me.tbrMain_Home_PremiumPacks, Me.tbrMain_Home_Forum, Me.ToolStripSeparator3, Me.tbrMain_Home_AuthorTwitter})
        Me.tbrMain_Home.Image = My.Resources.Resources.house
        Me.tbrMain_Home.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbrMain_Home.Name = "tbrMain_Home"
        Me.tbrMain_Home.Size = New System.Drawing.Size(32, 22)
        Me.tbrMain_Home.Text = "Home & Bookmarks"
        Me.tbrMain_Home.ToolTipText = "Home & Bookmarks"
        '
        'tbrMain_Home_TheImageCollector
        '
        Me.tbrMain_Home_TheImageCollector.Image = My.Resources.Resources.spy1
        Me.tbrMain_Home_TheImageCollector.Name = "tbrMain_Home_TheImageCollector"
        Me.tbrMain_Home_TheImageCollector.Size = New System.Drawing.Size(181, 22)
        Me.tbrMain_Home_TheImageCollector.Text = "The Image Collector"
        '
        'tbrMain_Home_PremiumPacks
        '
        Me.tbrMain_Home_PremiumPacks.Image = My.Resources.Resources.box_white_surprise2
        Me.tbrMain_Home_PremiumPacks.Name = "tbrMain_Home_PremiumPacks"
        Me.tbrMain_Home_PremiumPacks.Size = New System.Drawing.Size(181, 22)
        Me.tbrMain_Home_PremiumPacks.Text = "Premium Packs"
        '
        'tbrMain_Home_Forum
        '
        Me.tbrMain_Home_Forum.Image = My.Resources.Resources.messages
        Me.tbrMain_Home_Forum.Name = "tbrMain_Home_Forum"
        Me.tbrMain_Home_Forum.Size = New System.Drawing.Size(181, 22)
        Me.tbrMain_Home_Forum.Text = "Forum"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(178, 6)
        '
        'tbrMain_Home_AuthorTwitter
        '
        Me.tbrMain_Home_AuthorTwitter.Image = My.Resources.Resources._16_twitter
        Me.tbrMain_Home_AuthorTwitter.Name = "tbrMain_Home_AuthorTwitter"
        Me.tbrMain_Home_AuthorTwitter.Size = New System.Drawing.Size(181, 22)
        Me.tbrMain_Home_AuthorTwitter.Text = "Author's Twitter"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tbrMain_Address
        '
        Me.tbrMain_Address.Name = "tbrMain_Address"
        Me.tbrMain_Address.Size = New System.Drawing.Size(500, 25)
        '
        'tbrMain_GoRefresh
        '
        Me.tbrMain_GoRefresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbrMain_GoRefresh.Image = My.Resources.Resources.arrow_right_green
        Me.tbrMain_GoRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbrMain_GoRefresh.Name = "tbrMain_GoRefresh"
        Me.tbrMain_GoRefresh.Size = New System.Drawing.Size(23, 22)
        Me.tbrMain_GoRefresh.Text = "Go"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tssGeneral})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 500)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(781, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tssGeneral
        '
        Me.tssGeneral.Image = My.Resources.Resources.about
        Me.tssGeneral.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tssGeneral.Name = "tssGeneral"
        Me.tssGeneral.Size = New System.Drawing.Size(766, 17)
        Me.tssGeneral.Spring = True
        Me.tssGeneral.Text = "Waiting."
        Me.tssGeneral.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Browser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(781, 522)
        Me.Controls.Add(Me.WebBrowser)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "Browser"
        Me.Text = "TIC: Documentation"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents WebBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tbrMain_Back As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbrMain_Forward As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbrMain_Address As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tbrMain_GoRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbrMain_Home As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents tbrMain_Home_Forum As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbrMain_Home_TheImageCollector As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbrMain_Home_AuthorTwitter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbrMain_Home_PremiumPacks As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tssGeneral As System.Windows.Forms.ToolStripStatusLabel
End Class
End Namespace
