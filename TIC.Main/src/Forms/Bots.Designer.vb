Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Bots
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
        Me.lvwBots = New VellaZa.Suite.Controls.ListView()
        Me.lvwBots_Number = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvwBots_Status = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.tbrMain = New System.Windows.Forms.ToolStrip()
        Me.tbrMain_Stop = New System.Windows.Forms.ToolStripButton()
        Me.tbrMain_Kill = New System.Windows.Forms.ToolStripButton()
        Me.tbrMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvwBots
        '
        Me.lvwBots.AlternateLineColor = System.Drawing.Color.Empty
        Me.lvwBots.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvwBots.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvwBots_Number, Me.lvwBots_Status})
        Me.lvwBots.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwBots.FullRowSelect = True
        Me.lvwBots.GridLines = True
        Me.lvwBots.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwBots.Location = New System.Drawing.Point(0, 0)
        Me.lvwBots.MultiSelect = False
        Me.lvwBots.Name = "lvwBots"
        Me.lvwBots.Size = New System.Drawing.Size(287, 112)
        Me.lvwBots.TabIndex = 1
        Me.lvwBots.UseCompatibleStateImageBehavior = False
        Me.lvwBots.View = System.Windows.Forms.View.Details
        '
        'lvwBots_Number
        '
        Me.lvwBots_Number.Text = "#"
        Me.lvwBots_Number.Width = 30
        '
        'lvwBots_Status
        '
        Me.lvwBots_Status.Text = "Status"
        Me.lvwBots_Status.Width = 197
        '
        'tbrMain
        '
        Me.tbrMain.Dock = System.Windows.Forms.DockStyle.Right
        Me.tbrMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tbrMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbrMain_Stop, Me.tbrMain_Kill})
        Me.tbrMain.Location = New System.Drawing.Point(255, 0)
        Me.tbrMain.Name = "tbrMain"
        Me.tbrMain.Size = New System.Drawing.Size(32, 114)
        Me.tbrMain.TabIndex = 2
        Me.tbrMain.Text = "ToolStrip1"
        Me.tbrMain.Visible = False
        '
        'tbrMain_Stop
        '
        Me.tbrMain_Stop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbrMain_Stop.Image = My.Resources.sign_stop
        Me.tbrMain_Stop.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbrMain_Stop.Margin = New System.Windows.Forms.Padding(3, 2, -1, 1)
        Me.tbrMain_Stop.Name = "tbrMain_Stop"
        Me.tbrMain_Stop.Size = New System.Drawing.Size(21, 20)
        Me.tbrMain_Stop.Text = "ToolStripButton1"
        '
        'tbrMain_Kill
        '
        Me.tbrMain_Kill.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbrMain_Kill.Image = My.Resources.delete
        Me.tbrMain_Kill.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbrMain_Kill.Margin = New System.Windows.Forms.Padding(3, 0, -1, 1)
        Me.tbrMain_Kill.Name = "tbrMain_Kill"
        Me.tbrMain_Kill.Size = New System.Drawing.Size(21, 20)
        Me.tbrMain_Kill.Text = "ToolStripButton2"
        '
        'Bots
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(287, 112)
        Me.Controls.Add(Me.lvwBots)
        Me.Controls.Add(Me.tbrMain)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = False
        Me.Name = "Bots"
        Me.ShowInTaskbar = False
        Me.Text = "Bots"
        Me.tbrMain.ResumeLayout(False)
        Me.tbrMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lvwBots As VellaZa.Suite.Controls.ListView
    Friend WithEvents lvwBots_Number As ColumnHeader
    Friend WithEvents lvwBots_Status As ColumnHeader
    Friend WithEvents tbrMain As ToolStrip
    Friend WithEvents tbrMain_Stop As ToolStripButton
    Friend WithEvents tbrMain_Kill As ToolStripButton
End Class
End Namespace
