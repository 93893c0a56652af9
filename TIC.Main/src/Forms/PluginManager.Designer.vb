Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PluginManager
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
        Me.tbrMain = New System.Windows.Forms.ToolStrip()
        Me.tbrMain_Remove = New System.Windows.Forms.ToolStripButton()
        Me.lvwPacks = New VellaZa.Suite.Controls.ListView()
        Me.lvwPacks_Name = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvwPacks_Version = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvwPacks_Premium = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvwPacks_Status = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.tbrMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'graHeader
        '
        Me.graHeader.Body = "The installed plugin packs. A removed pack is deleted when the program next starts."
        Me.graHeader.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graHeader.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graHeader.Borders = CType(4, VellaZa.Suite.Controls.GradientPanel.BordersFlag)
        Me.graHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.graHeader.EndColor = System.Drawing.Color.White
        Me.graHeader.HighlightBottom = 9
        Me.graHeader.Image = My.Resources.component_blue
        Me.graHeader.ImageOffset = New System.Drawing.Point(10, 5)
        Me.graHeader.Location = New System.Drawing.Point(0, 0)
        Me.graHeader.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.graHeader.Name = "graHeader"
        Me.graHeader.Size = New System.Drawing.Size(504, 42)
        Me.graHeader.StartColor = System.Drawing.SystemColors.Control
        Me.graHeader.TabIndex = 3
        Me.graHeader.TextColor = System.Drawing.Color.DimGray
        Me.graHeader.Title = "Plugin Manager"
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
        Me.graFooter.Location = New System.Drawing.Point(0, 285)
        Me.graFooter.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.graFooter.Name = "graFooter"
        Me.graFooter.Size = New System.Drawing.Size(504, 37)
        Me.graFooter.TabIndex = 2
        '
        'tbrMain
        '
        Me.tbrMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tbrMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbrMain_Remove})
        Me.tbrMain.Location = New System.Drawing.Point(0, 42)
        Me.tbrMain.Name = "tbrMain"
        Me.tbrMain.Size = New System.Drawing.Size(504, 25)
        Me.tbrMain.TabIndex = 1
        '
        'tbrMain_Remove
        '
        Me.tbrMain_Remove.Enabled = False
        Me.tbrMain_Remove.Image = My.Resources.delete
        Me.tbrMain_Remove.Name = "tbrMain_Remove"
        Me.tbrMain_Remove.Text = "Remove"
        '
        'lvwPacks
        '
        Me.lvwPacks.AlternateLineColor = System.Drawing.Color.Empty
        Me.lvwPacks.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvwPacks.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvwPacks_Name, Me.lvwPacks_Version, Me.lvwPacks_Premium, Me.lvwPacks_Status})
        Me.lvwPacks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwPacks.FullRowSelect = True
        Me.lvwPacks.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwPacks.HideSelection = False
        Me.lvwPacks.Location = New System.Drawing.Point(0, 67)
        Me.lvwPacks.MultiSelect = False
        Me.lvwPacks.Name = "lvwPacks"
        Me.lvwPacks.Size = New System.Drawing.Size(504, 218)
        Me.lvwPacks.TabIndex = 0
        Me.lvwPacks.UseCompatibleStateImageBehavior = False
        Me.lvwPacks.View = System.Windows.Forms.View.Details
        '
        'lvwPacks_Name
        '
        Me.lvwPacks_Name.Text = "Name"
        Me.lvwPacks_Name.Width = 200
        '
        'lvwPacks_Version
        '
        Me.lvwPacks_Version.Text = "Version"
        Me.lvwPacks_Version.Width = 80
        '
        'lvwPacks_Premium
        '
        Me.lvwPacks_Premium.Text = "Premium"
        Me.lvwPacks_Premium.Width = 60
        '
        'lvwPacks_Status
        '
        Me.lvwPacks_Status.Text = "Status"
        Me.lvwPacks_Status.Width = 140
        '
        'PluginManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(504, 322)
        Me.Controls.Add(Me.lvwPacks)
        Me.Controls.Add(Me.tbrMain)
        Me.Controls.Add(Me.graFooter)
        Me.Controls.Add(Me.graHeader)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(360, 240)
        Me.Name = "PluginManager"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Plugin Manager"
        Me.tbrMain.ResumeLayout(False)
        Me.tbrMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents graHeader As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents graFooter As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents tbrMain As ToolStrip
    Friend WithEvents tbrMain_Remove As ToolStripButton
    Friend WithEvents lvwPacks As VellaZa.Suite.Controls.ListView
    Friend WithEvents lvwPacks_Name As ColumnHeader
    Friend WithEvents lvwPacks_Version As ColumnHeader
    Friend WithEvents lvwPacks_Premium As ColumnHeader
    Friend WithEvents lvwPacks_Status As ColumnHeader
End Class
End Namespace
