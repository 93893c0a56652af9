Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PremiumPack
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.graHeader = New VellaZa.Suite.Controls.GradientPanel()
        Me.graFooter = New VellaZa.Suite.Controls.GradientPanel()
        Me.labInstalled = New System.Windows.Forms.Label()
        Me.lstPacks = New System.Windows.Forms.ListBox()
        Me.labInformation = New System.Windows.Forms.Label()
        Me.lnkPurchase = New System.Windows.Forms.LinkLabel()
        Me.SuspendLayout()
        '
        'graHeader
        '
        Me.graHeader.Body = "Premium packs add more services to The Image Collector."
        Me.graHeader.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graHeader.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graHeader.Borders = CType(4, VellaZa.Suite.Controls.GradientPanel.BordersFlag)
        Me.graHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.graHeader.EndColor = System.Drawing.Color.White
        Me.graHeader.HighlightBottom = 9
        Me.graHeader.Image = My.Resources.box_white_surprise2
        Me.graHeader.ImageOffset = New System.Drawing.Point(10, 5)
        Me.graHeader.Location = New System.Drawing.Point(0, 0)
        Me.graHeader.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.graHeader.Name = "graHeader"
        Me.graHeader.Size = New System.Drawing.Size(384, 42)
        Me.graHeader.StartColor = System.Drawing.SystemColors.Control
        Me.graHeader.TabIndex = 4
        Me.graHeader.TextColor = System.Drawing.Color.DimGray
        Me.graHeader.Title = "Premium Pack"
        Me.graHeader.TitleBodyOffset = New System.Drawing.Point(40, -6)
        Me.graHeader.TitleColor = System.Drawing.SystemColors.ControlText
        Me.graHeader.TitleFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        '
        'graFooter
        '
        Me.graFooter.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graFooter.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graFooter.Borders = CType(1, VellaZa.Suite.Controls.GradientPanel.BordersFlag)
        Me.graFooter.Button1Text = "Close"
        Me.graFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.graFooter.EndColor = System.Drawing.SystemColors.Control
        Me.graFooter.Location = New System.Drawing.Point(0, 225)
        Me.graFooter.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.graFooter.Name = "graFooter"
        Me.graFooter.Size = New System.Drawing.Size(384, 37)
        Me.graFooter.TabIndex = 3
        '
        'labInstalled
        '
        Me.labInstalled.AutoSize = True
        Me.labInstalled.Location = New System.Drawing.Point(12, 54)
        Me.labInstalled.Name = "labInstalled"
        Me.labInstalled.Text = "Installed premium packs:"
        '
        'lstPacks
        '
        Me.lstPacks.IntegralHeight = False
        Me.lstPacks.Location = New System.Drawing.Point(15, 72)
        Me.lstPacks.Name = "lstPacks"
        Me.lstPacks.Size = New System.Drawing.Size(357, 80)
        Me.lstPacks.TabIndex = 0
        '
        'labInformation
        '
        Me.labInformation.Location = New System.Drawing.Point(12, 162)
        Me.labInformation.Name = "labInformation"
        Me.labInformation.Size = New System.Drawing.Size(360, 30)
        Me.labInformation.Text = "A premium pack is bought on the website; once installed, its services appear in the services list."
        '
        'lnkPurchase
        '
        Me.lnkPurchase.AutoSize = True
        Me.lnkPurchase.Location = New System.Drawing.Point(12, 198)
        Me.lnkPurchase.Name = "lnkPurchase"
        Me.lnkPurchase.TabIndex = 1
        Me.lnkPurchase.TabStop = True
        Me.lnkPurchase.Text = "Get a premium pack"
        '
        'PremiumPack
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(384, 262)
        Me.Controls.Add(Me.lnkPurchase)
        Me.Controls.Add(Me.labInformation)
        Me.Controls.Add(Me.lstPacks)
        Me.Controls.Add(Me.labInstalled)
        Me.Controls.Add(Me.graFooter)
        Me.Controls.Add(Me.graHeader)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PremiumPack"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Premium Pack"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents graHeader As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents graFooter As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents labInstalled As Label
    Friend WithEvents lstPacks As ListBox
    Friend WithEvents labInformation As Label
    Friend WithEvents lnkPurchase As LinkLabel
End Class
End Namespace
