Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class About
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(About))
        Me.GradientPanel2 = New VellaZa.Suite.Controls.GradientPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.labVersion = New System.Windows.Forms.Label()
        Me.labReleaseDate = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.labPremiumPack4 = New System.Windows.Forms.Label()
        Me.lnkPremiumPackInformation = New System.Windows.Forms.LinkLabel()
        Me.labPremiumPack3 = New System.Windows.Forms.Label()
        Me.labPremiumPack2 = New System.Windows.Forms.Label()
        Me.labPremiumPack1 = New System.Windows.Forms.Label()
        Me.lnkLinks_AuthorTwitter = New System.Windows.Forms.LinkLabel()
        Me.lnkLinks_AuthorWebsite = New System.Windows.Forms.LinkLabel()
        Me.lnkLinks_MoreSoftware = New System.Windows.Forms.LinkLabel()
        Me.lnkLinks_TicForum = New System.Windows.Forms.LinkLabel()
        Me.lnkLinks_TicWebsite = New System.Windows.Forms.LinkLabel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lnkCheckForUpdates = New System.Windows.Forms.LinkLabel()
        Me.graTop = New VellaZa.Suite.Controls.GradientPanel()
        Me.ScrollLabel1 = New VellaZa.Suite.Controls.ScrollLabel()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GradientPanel2
        '
        Me.GradientPanel2.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.GradientPanel2.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.GradientPanel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GradientPanel2.EndColor = System.Drawing.Color.White
        Me.GradientPanel2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GradientPanel2.Location = New System.Drawing.Point(0, 345)
        Me.GradientPanel2.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.GradientPanel2.Name = "GradientPanel2"
        Me.GradientPanel2.Size = New System.Drawing.Size(498, 49)
        Me.GradientPanel2.StartColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.GradientPanel2.TabIndex = 1
        Me.GradientPanel2.TitleColor = System.Drawing.SystemColors.ControlText
        Me.GradientPanel2.TitleFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(13, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(49, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Version"
        '
        'labVersion
        '
        Me.labVersion.AutoSize = True
        Me.labVersion.BackColor = System.Drawing.Color.Transparent
        Me.labVersion.Location = New System.Drawing.Point(26, 26)
        Me.labVersion.Name = "labVersion"
        Me.labVersion.Size = New System.Drawing.Size(29, 13)
        Me.labVersion.TabIndex = 3
        Me.labVersion.Text = "1.00"
        '
        'labReleaseDate
        '
        Me.labReleaseDate.AutoSize = True
        Me.labReleaseDate.BackColor = System.Drawing.Color.Transparent
        Me.labReleaseDate.Location = New System.Drawing.Point(26, 63)
        Me.labReleaseDate.Name = "labReleaseDate"
        Me.labReleaseDate.Size = New System.Drawing.Size(110, 13)
        Me.labReleaseDate.TabIndex = 5
        Me.labReleaseDate.Text = "21st February, 2017."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(13, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(59, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Released"
        '
        'Panel1
        '
        Me.Panel1.BackgroundImage = Global.TIC.Main.My.Resources.Resources.AboutWindowWatermarkLogo256
        Me.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.labPremiumPack4)
        Me.Panel1.Controls.Add(Me.lnkPremiumPackInformation)
        Me.Panel1.Controls.Add(Me.labPremiumPack3)
        Me.Panel1.Controls.Add(Me.labPremiumPack2)
        Me.Panel1.Controls.Add(Me.labPremiumPack1)
        Me.Panel1.Controls.Add(Me.lnkLinks_AuthorTwitter)
        Me.Panel1.Controls.Add(Me.lnkLinks_AuthorWebsite)
        Me.Panel1.Controls.Add(Me.lnkLinks_MoreSoftware)
        Me.Panel1.Controls.Add(Me.lnkLinks_TicForum)
        Me.Panel1.Controls.Add(Me.lnkLinks_TicWebsite)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.lnkCheckForUpdates)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.labReleaseDate)
        Me.Panel1.Controls.Add(Me.labVersion)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Location = New System.Drawing.Point(265, 82)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(229, 259)
        Me.Panel1.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(13, 183)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(147, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Installed Premium Packs"
        '
        'labPremiumPack4
        '
        Me.labPremiumPack4.BackColor = System.Drawing.Color.Transparent
        Me.labPremiumPack4.Location = New System.Drawing.Point(26, 237)
        Me.labPremiumPack4.Name = "labPremiumPack4"
        Me.labPremiumPack4.Size = New System.Drawing.Size(195, 13)
        Me.labPremiumPack4.TabIndex = 19
        '
        'lnkPremiumPackInformation
        '
        Me.lnkPremiumPackInformation.AutoSize = True
        Me.lnkPremiumPackInformation.BackColor = System.Drawing.Color.Transparent
        Me.lnkPremiumPackInformation.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.lnkPremiumPackInformation.Location = New System.Drawing.Point(159, 183)
        Me.lnkPremiumPackInformation.Name = "lnkPremiumPackInformation"
        Me.lnkPremiumPackInformation.Size = New System.Drawing.Size(24, 13)
        Me.lnkPremiumPackInformation.TabIndex = 18
        Me.lnkPremiumPackInformation.TabStop = True
        Me.lnkPremiumPackInformation.Text = "?    "
        '
        'labPremiumPack3
        '
        Me.labPremiumPack3.BackColor = System.Drawing.Color.Transparent
        Me.labPremiumPack3.Location = New System.Drawing.Point(26, 224)
        Me.labPremiumPack3.Name = "labPremiumPack3"
        Me.labPremiumPack3.Size = New System.Drawing.Size(195, 13)
        Me.labPremiumPack3.TabIndex = 17
        '
        'labPremiumPack2
        '
        Me.labPremiumPack2.BackColor = System.Drawing.Color.Transparent
        Me.labPremiumPack2.Location = New System.Drawing.Point(26, 211)
        Me.labPremiumPack2.Name = "labPremiumPack2"
        Me.labPremiumPack2.Size = New System.Drawing.Size(195, 13)
        Me.labPremiumPack2.TabIndex = 16
        '
        'labPremiumPack1
        '
        Me.labPremiumPack1.BackColor = System.Drawing.Color.Transparent
        Me.labPremiumPack1.Location = New System.Drawing.Point(26, 198)
        Me.labPremiumPack1.Name = "labPremiumPack1"
        Me.labPremiumPack1.Size = New System.Drawing.Size(195, 13)
        Me.labPremiumPack1.TabIndex = 15
        Me.labPremiumPack1.Text = "None."
        '
        'lnkLinks_AuthorTwitter
        '
        Me.lnkLinks_AuthorTwitter.AutoSize = True
        Me.lnkLinks_AuthorTwitter.BackColor = System.Drawing.Color.Transparent
        Me.lnkLinks_AuthorTwitter.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkLinks_AuthorTwitter.Location = New System.Drawing.Point(26, 160)
        Me.lnkLinks_AuthorTwitter.Name = "lnkLinks_AuthorTwitter"
        Me.lnkLinks_AuthorTwitter.Size = New System.Drawing.Size(111, 13)
        Me.lnkLinks_AuthorTwitter.TabIndex = 5
        Me.lnkLinks_AuthorTwitter.TabStop = True
        Me.lnkLinks_AuthorTwitter.Text = "Author's Twitter Feed"
        '
        'lnkLinks_AuthorWebsite
        '
        Me.lnkLinks_AuthorWebsite.AutoSize = True
        Me.lnkLinks_AuthorWebsite.BackColor = System.Drawing.Color.Transparent
        Me.lnkLinks_AuthorWebsite.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkLinks_AuthorWebsite.Location = New System.Drawing.Point(26, 145)
        Me.lnkLinks_AuthorWebsite.Name = "lnkLinks_AuthorWebsite"
        Me.lnkLinks_AuthorWebsite.Size = New System.Drawing.Size(89, 13)
        Me.lnkLinks_AuthorWebsite.TabIndex = 4
        Me.lnkLinks_AuthorWebsite.TabStop = True
        Me.lnkLinks_AuthorWebsite.Text = "Author's Website"
        '
        'lnkLinks_MoreSoftware
        '
        Me.lnkLinks_MoreSoftware.AutoSize = True
        Me.lnkLinks_MoreSoftware.BackColor = System.Drawing.Color.Transparent
        Me.lnkLinks_MoreSoftware.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkLinks_MoreSoftware.Location = New System.Drawing.Point(26, 130)
        Me.lnkLinks_MoreSoftware.Name = "lnkLinks_MoreSoftware"
        Me.lnkLinks_MoreSoftware.Size = New System.Drawing.Size(125, 13)
        Me.lnkLinks_MoreSoftware.TabIndex = 3
        Me.lnkLinks_MoreSoftware.TabStop = True
        Me.lnkLinks_MoreSoftware.Text = "Author's Other Software"
        '
        'lnkLinks_TicForum
        '
        Me.lnkLinks_TicForum.AutoSize = True
        Me.lnkLinks_TicForum.BackColor = System.Drawing.Color.Transparent
        Me.lnkLinks_TicForum.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkLinks_TicForum.Location = New System.Drawing.Point(26, 115)
        Me.lnkLinks_TicForum.Name = "lnkLinks_TicForum"
        Me.lnkLinks_TicForum.Size = New System.Drawing.Size(136, 13)
        Me.lnkLinks_TicForum.TabIndex = 2
        Me.lnkLinks_TicForum.TabStop = True
        Me.lnkLinks_TicForum.Text = "The Image Collector Forum"
        '
        'lnkLinks_TicWebsite
        '
        Me.lnkLinks_TicWebsite.AutoSize = True
        Me.lnkLinks_TicWebsite.BackColor = System.Drawing.Color.Transparent
        Me.lnkLinks_TicWebsite.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkLinks_TicWebsite.Location = New System.Drawing.Point(26, 100)
        Me.lnkLinks_TicWebsite.Name = "lnkLinks_TicWebsite"
        Me.lnkLinks_TicWebsite.Size = New System.Drawing.Size(145, 13)
        Me.lnkLinks_TicWebsite.TabIndex = 1
        Me.lnkLinks_TicWebsite.TabStop = True
        Me.lnkLinks_TicWebsite.Text = "The Image Collector Website"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(13, 85)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(36, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Links"
        '
        'lnkCheckForUpdates
        '
        Me.lnkCheckForUpdates.BackColor = System.Drawing.Color.Transparent
        Me.lnkCheckForUpdates.Image = Global.TIC.Main.My.Resources.Resources.refresh
        Me.lnkCheckForUpdates.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lnkCheckForUpdates.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkCheckForUpdates.Location = New System.Drawing.Point(100, 18)
        Me.lnkCheckForUpdates.Name = "lnkCheckForUpdates"
        Me.lnkCheckForUpdates.Size = New System.Drawing.Size(116, 18)
        Me.lnkCheckForUpdates.TabIndex = 0
        Me.lnkCheckForUpdates.TabStop = True
        Me.lnkCheckForUpdates.Text = "Check for Updates"
        Me.lnkCheckForUpdates.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'graTop
        '
        Me.graTop.Body = "Application information and links."
        Me.graTop.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graTop.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.graTop.EndColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.graTop.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.graTop.Image = Global.TIC.Main.My.Resources.Resources.spy
        Me.graTop.Location = New System.Drawing.Point(0, 0)
        Me.graTop.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.graTop.Name = "graTop"
        Me.graTop.Size = New System.Drawing.Size(498, 79)
        Me.graTop.TabIndex = 0
        Me.graTop.Title = "The Image Collector"
        Me.graTop.TitleBodyOffset = New System.Drawing.Point(74, 26)
        Me.graTop.TitleColor = System.Drawing.SystemColors.ControlText
        Me.graTop.TitleFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        '
        'ScrollLabel1
        '
        Me.ScrollLabel1.EndFadeOutColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.ScrollLabel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScrollLabel1.Location = New System.Drawing.Point(23, 82)
        Me.ScrollLabel1.Name = "ScrollLabel1"
        Me.ScrollLabel1.Size = New System.Drawing.Size(237, 259)
        Me.ScrollLabel1.StartFadeOutColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.ScrollLabel1.TabIndex = 0
        Me.ScrollLabel1.Text = resources.GetString("ScrollLabel1.Text")
        '
        'About
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(498, 394)
        Me.Controls.Add(Me.ScrollLabel1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GradientPanel2)
        Me.Controls.Add(Me.graTop)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "About"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents graTop As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents GradientPanel2 As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents labVersion As System.Windows.Forms.Label
    Friend WithEvents labReleaseDate As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lnkCheckForUpdates As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkLinks_AuthorTwitter As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkLinks_AuthorWebsite As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkLinks_MoreSoftware As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkLinks_TicForum As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkLinks_TicWebsite As System.Windows.Forms.LinkLabel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ScrollLabel1 As VellaZa.Suite.Controls.ScrollLabel
    Friend WithEvents lnkPremiumPackInformation As System.Windows.Forms.LinkLabel
    Friend WithEvents labPremiumPack3 As System.Windows.Forms.Label
    Friend WithEvents labPremiumPack2 As System.Windows.Forms.Label
    Friend WithEvents labPremiumPack1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents labPremiumPack4 As System.Windows.Forms.Label
End Class
End Namespace
