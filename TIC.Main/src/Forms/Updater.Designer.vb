Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Updater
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
        Me.graFooter = New VellaZa.Suite.Controls.GradientPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.labTotalToDownload = New System.Windows.Forms.Label()
        Me.lvwUpdates = New VellaZa.Suite.Controls.ListView()
        Me.lvwUpdates_Component = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvwUpdates_Version = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvwUpdates_NewVersion = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvwUpdates_Filesize = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvwUpdates_Status = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.imlUpdates = New System.Windows.Forms.ImageList(Me.components)
        Me.graNotice = New VellaZa.Suite.Controls.GradientPanel()
        Me.labNotice = New System.Windows.Forms.Label()
        Me.graHeader = New VellaZa.Suite.Controls.GradientPanel()
        Me.graFooter.SuspendLayout
        Me.graNotice.SuspendLayout
        Me.SuspendLayout
        '
        'graFooter
        '
        Me.graFooter.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graFooter.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graFooter.Borders = CType(VellaZa.Suite.Controls.GradientPanel.BordersFlag.Top,VellaZa.Suite.Controls.GradientPanel.BordersFlag)
        Me.graFooter.Button1Text = "Close"
        Me.graFooter.Button2Text = "Update"
        Me.graFooter.Controls.Add(Me.Label1)
        Me.graFooter.Controls.Add(Me.labTotalToDownload)
        Me.graFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.graFooter.EndColor = System.Drawing.Color.White
        Me.graFooter.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.graFooter.Location = New System.Drawing.Point(0, 370)
        Me.graFooter.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.graFooter.Name = "graFooter"
        Me.graFooter.Size = New System.Drawing.Size(614, 37)
        Me.graFooter.StartColor = System.Drawing.Color.FromArgb(CType(CType(230,Byte),Integer), CType(CType(230,Byte),Integer), CType(CType(230,Byte),Integer))
        Me.graFooter.TabIndex = 1
        Me.graFooter.TitleColor = System.Drawing.SystemColors.ControlText
        Me.graFooter.TitleFont = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Bold)
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(109, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Total to Download"
        '
        'labTotalToDownload
        '
        Me.labTotalToDownload.AutoSize = true
        Me.labTotalToDownload.BackColor = System.Drawing.Color.Transparent
        Me.labTotalToDownload.Location = New System.Drawing.Point(127, 12)
        Me.labTotalToDownload.Name = "labTotalToDownload"
        Me.labTotalToDownload.Size = New System.Drawing.Size(11, 13)
        Me.labTotalToDownload.TabIndex = 5
        Me.labTotalToDownload.Text = "-"
        '
        'lvwUpdates
        '
        Me.lvwUpdates.AlternateLineColor = System.Drawing.Color.Empty
        Me.lvwUpdates.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.lvwUpdates.CheckBoxes = true
        Me.lvwUpdates.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvwUpdates_Component, Me.lvwUpdates_Version, Me.lvwUpdates_NewVersion, Me.lvwUpdates_Filesize, Me.lvwUpdates_Status})
        Me.lvwUpdates.FullRowSelect = true
        Me.lvwUpdates.GridLines = true
        Me.lvwUpdates.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwUpdates.Location = New System.Drawing.Point(7, 61)
        Me.lvwUpdates.MultiSelect = false
        Me.lvwUpdates.Name = "lvwUpdates"
        Me.lvwUpdates.Size = New System.Drawing.Size(600, 302)
        Me.lvwUpdates.SmallImageList = Me.imlUpdates
        Me.lvwUpdates.TabIndex = 0
        Me.lvwUpdates.UseCompatibleStateImageBehavior = false
        Me.lvwUpdates.View = System.Windows.Forms.View.Details
        '
        'lvwUpdates_Component
        '
        Me.lvwUpdates_Component.Text = "Updated Component"
        Me.lvwUpdates_Component.Width = 200
        '
        'lvwUpdates_Version
        '
        Me.lvwUpdates_Version.Text = "Installed"
        Me.lvwUpdates_Version.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.lvwUpdates_Version.Width = 80
        '
        'lvwUpdates_NewVersion
        '
        Me.lvwUpdates_NewVersion.Text = "Update"
        Me.lvwUpdates_NewVersion.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.lvwUpdates_NewVersion.Width = 80
        '
        'lvwUpdates_Filesize
        '
        Me.lvwUpdates_Filesize.Text = "Filesize"
        Me.lvwUpdates_Filesize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.lvwUpdates_Filesize.Width = 93
        '
        'lvwUpdates_Status
        '
        Me.lvwUpdates_Status.Text = "Status"
        Me.lvwUpdates_Status.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.lvwUpdates_Status.Width = 124
        '
        'imlUpdates
        '
        Me.imlUpdates.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imlUpdates.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlUpdates.TransparentColor = System.Drawing.Color.Transparent
        '
        'graNotice
        '
        Me.graNotice.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.graNotice.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130,Byte),Integer), CType(CType(135,Byte),Integer), CType(CType(144,Byte),Integer))
        Me.graNotice.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graNotice.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graNotice.BorderStyle = CType(VellaZa.Suite.Controls.GradientPanel.BorderFlags.SingleThin,VellaZa.Suite.Controls.GradientPanel.BorderFlags)
        Me.graNotice.Controls.Add(Me.labNotice)
        Me.graNotice.EndColor = System.Drawing.Color.White
        Me.graNotice.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.graNotice.Image = Global.TIC.Main.My.Resources.Resources.about1
        Me.graNotice.Location = New System.Drawing.Point(7, 308)
        Me.graNotice.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.graNotice.Name = "graNotice"
        Me.graNotice.Size = New System.Drawing.Size(600, 55)
        Me.graNotice.StartColor = System.Drawing.Color.FromArgb(CType(CType(230,Byte),Integer), CType(CType(230,Byte),Integer), CType(CType(230,Byte),Integer))
        Me.graNotice.TabIndex = 2
        Me.graNotice.TitleColor = System.Drawing.SystemColors.ControlText
        Me.graNotice.TitleFont = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Bold)
        Me.graNotice.Visible = false
        '
        'labNotice
        '
        Me.labNotice.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.labNotice.BackColor = System.Drawing.Color.Transparent
        Me.labNotice.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.labNotice.Location = New System.Drawing.Point(55, 11)
        Me.labNotice.Name = "labNotice"
        Me.labNotice.Size = New System.Drawing.Size(534, 33)
        Me.labNotice.TabIndex = 4
        '
        'graHeader
        '
        Me.graHeader.Body = "New updates are available for The Image Collector below."
        Me.graHeader.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graHeader.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graHeader.Borders = CType(VellaZa.Suite.Controls.GradientPanel.BordersFlag.Bottom,VellaZa.Suite.Controls.GradientPanel.BordersFlag)
        Me.graHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.graHeader.EndColor = System.Drawing.Color.FromArgb(CType(CType(230,Byte),Integer), CType(CType(230,Byte),Integer), CType(CType(230,Byte),Integer))
        Me.graHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.graHeader.HighlightBottom = 9
        Me.graHeader.Image = Global.TIC.Main.My.Resources.Resources.refresh1
        Me.graHeader.ImageOffset = New System.Drawing.Point(13, 10)
        Me.graHeader.Location = New System.Drawing.Point(0, 0)
        Me.graHeader.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.graHeader.Name = "graHeader"
        Me.graHeader.Size = New System.Drawing.Size(614, 54)
        Me.graHeader.TabIndex = 0
        Me.graHeader.Title = "Updates"
        Me.graHeader.TitleBodyOffset = New System.Drawing.Point(50, 10)
        Me.graHeader.TitleColor = System.Drawing.SystemColors.ControlText
        Me.graHeader.TitleFont = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Bold)
        '
        'Updater
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(614, 407)
        Me.Controls.Add(Me.graNotice)
        Me.Controls.Add(Me.lvwUpdates)
        Me.Controls.Add(Me.graFooter)
        Me.Controls.Add(Me.graHeader)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "Updater"
        Me.ShowIcon = false
        Me.ShowInTaskbar = false
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Updater"
        Me.graFooter.ResumeLayout(false)
        Me.graFooter.PerformLayout
        Me.graNotice.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents graHeader As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents graFooter As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents lvwUpdates As VellaZa.Suite.Controls.ListView
    Friend WithEvents lvwUpdates_Component As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwUpdates_Filesize As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwUpdates_Status As System.Windows.Forms.ColumnHeader
    Friend WithEvents imlUpdates As System.Windows.Forms.ImageList
    Friend WithEvents lvwUpdates_Version As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwUpdates_NewVersion As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents labTotalToDownload As System.Windows.Forms.Label
    Friend WithEvents graNotice As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents labNotice As System.Windows.Forms.Label
End Class
End Namespace
