Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BackupRestore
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
        Me.grpBackup = New System.Windows.Forms.GroupBox()
        Me.chkBackup_Icons = New System.Windows.Forms.CheckBox()
        Me.chkBackup_Settings = New System.Windows.Forms.CheckBox()
        Me.chkBackup_Plugins = New System.Windows.Forms.CheckBox()
        Me.chkBackup_Categories = New System.Windows.Forms.CheckBox()
        Me.grpFile = New System.Windows.Forms.GroupBox()
        Me.cmdFile_File = New System.Windows.Forms.Button()
        Me.txtFile_File = New System.Windows.Forms.TextBox()
        Me.grpRestore = New System.Windows.Forms.GroupBox()
        Me.labRestore_Notice = New System.Windows.Forms.Label()
        Me.graFooter = New VellaZa.Suite.Controls.GradientPanel()
        Me.graHeader = New VellaZa.Suite.Controls.GradientPanel()
        Me.radRestore = New System.Windows.Forms.RadioButton()
        Me.radBackup = New System.Windows.Forms.RadioButton()
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog()
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.grpBackup.SuspendLayout()
        Me.grpFile.SuspendLayout()
        Me.grpRestore.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpBackup
        '
        Me.grpBackup.Controls.Add(Me.chkBackup_Icons)
        Me.grpBackup.Controls.Add(Me.chkBackup_Settings)
        Me.grpBackup.Controls.Add(Me.chkBackup_Plugins)
        Me.grpBackup.Controls.Add(Me.chkBackup_Categories)
        Me.grpBackup.Location = New System.Drawing.Point(12, 60)
        Me.grpBackup.Name = "grpBackup"
        Me.grpBackup.Size = New System.Drawing.Size(200, 143)
        Me.grpBackup.TabIndex = 2
        Me.grpBackup.TabStop = False
        Me.grpBackup.Text = "       "
        '
        'chkBackup_Icons
        '
        Me.chkBackup_Icons.AutoSize = True
        Me.chkBackup_Icons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkBackup_Icons.Location = New System.Drawing.Point(60, 100)
        Me.chkBackup_Icons.Name = "chkBackup_Icons"
        Me.chkBackup_Icons.Size = New System.Drawing.Size(58, 18)
        Me.chkBackup_Icons.TabIndex = 3
        Me.chkBackup_Icons.Text = "Icons"
        Me.chkBackup_Icons.UseVisualStyleBackColor = True
        '
        'chkBackup_Settings
        '
        Me.chkBackup_Settings.AutoSize = True
        Me.chkBackup_Settings.Checked = True
        Me.chkBackup_Settings.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBackup_Settings.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkBackup_Settings.Location = New System.Drawing.Point(60, 31)
        Me.chkBackup_Settings.Name = "chkBackup_Settings"
        Me.chkBackup_Settings.Size = New System.Drawing.Size(71, 18)
        Me.chkBackup_Settings.TabIndex = 0
        Me.chkBackup_Settings.Text = "Settings"
        Me.chkBackup_Settings.UseVisualStyleBackColor = True
        '
        'chkBackup_Plugins
        '
        Me.chkBackup_Plugins.AutoSize = True
        Me.chkBackup_Plugins.Enabled = False
        Me.chkBackup_Plugins.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkBackup_Plugins.Location = New System.Drawing.Point(60, 77)
        Me.chkBackup_Plugins.Name = "chkBackup_Plugins"
        Me.chkBackup_Plugins.Size = New System.Drawing.Size(65, 18)
        Me.chkBackup_Plugins.TabIndex = 2
        Me.chkBackup_Plugins.Text = "Plugins"
        Me.chkBackup_Plugins.UseVisualStyleBackColor = True
        '
        'chkBackup_Categories
        '
        Me.chkBackup_Categories.AutoSize = True
        Me.chkBackup_Categories.Checked = True
        Me.chkBackup_Categories.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBackup_Categories.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkBackup_Categories.Location = New System.Drawing.Point(60, 54)
        Me.chkBackup_Categories.Name = "chkBackup_Categories"
        Me.chkBackup_Categories.Size = New System.Drawing.Size(84, 18)
        Me.chkBackup_Categories.TabIndex = 1
        Me.chkBackup_Categories.Text = "Categories"
        Me.chkBackup_Categories.UseVisualStyleBackColor = True
        '
        'grpFile
        '
        Me.grpFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpFile.Controls.Add(Me.cmdFile_File)
        Me.grpFile.Controls.Add(Me.txtFile_File)
        Me.grpFile.Location = New System.Drawing.Point(12, 209)
        Me.grpFile.Name = "grpFile"
        Me.grpFile.Size = New System.Drawing.Size(414, 46)
        Me.grpFile.TabIndex = 3
        Me.grpFile.TabStop = False
        Me.grpFile.Text = "Backup File"
        '
        'cmdFile_File
        '
        Me.cmdFile_File.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFile_File.Image = My.Resources.Resources.folder
        Me.cmdFile_File.Location = New System.Drawing.Point(370, 15)
        Me.cmdFile_File.Name = "cmdFile_File"
        Me.cmdFile_File.Size = New System.Drawing.Size(36, 23)
        Me.cmdFile_File.TabIndex = 1
        Me.ToolTip.SetToolTip(Me.cmdFile_File, "Browse for backup file...")
        Me.cmdFile_File.UseVisualStyleBackColor = True
        '
        'txtFile_File
        '
        Me.txtFile_File.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFile_File.Location = New System.Drawing.Point(9, 16)
        Me.txtFile_File.Name = "txtFile_File"
        Me.txtFile_File.Size = New System.Drawing.Size(358, 21)
        Me.txtFile_File.TabIndex = 0
        '
        'grpRestore
        '
        Me.grpRestore.Controls.Add(Me.labRestore_Notice)
        Me.grpRestore.Enabled = False
        Me.grpRestore.Location = New System.Drawing.Point(225, 60)
        Me.grpRestore.Name = "grpRestore"
        Me.grpRestore.Size = New System.Drawing.Size(200, 143)
        Me.grpRestore.TabIndex = 4
        Me.grpRestore.TabStop = False
        Me.grpRestore.Text = "                    "
        '
        'labRestore_Notice
        '
        Me.labRestore_Notice.Location = New System.Drawing.Point(26, 53)
        Me.labRestore_Notice.Name = "labRestore_Notice"
        Me.labRestore_Notice.Size = New System.Drawing.Size(149, 36)
        Me.labRestore_Notice.TabIndex = 0
        Me.labRestore_Notice.Text = "Restore all items contained within the backup"
        Me.labRestore_Notice.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'graFooter
        '
        Me.graFooter.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graFooter.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graFooter.Borders = CType(1, VellaZa.Suite.Controls.GradientPanel.BordersFlag)
        Me.graFooter.Button1Text = "Cancel"
        Me.graFooter.Button2Text = "Start"
        Me.graFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.graFooter.EndColor = System.Drawing.Color.White
        Me.graFooter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.graFooter.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.graFooter.GradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.graFooter.Location = New System.Drawing.Point(0, 266)
        Me.graFooter.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.graFooter.Name = "graFooter"
        Me.graFooter.Size = New System.Drawing.Size(438, 37)
        Me.graFooter.StartColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.graFooter.TabIndex = 2
        Me.graFooter.TitleColor = System.Drawing.SystemColors.ControlText
        Me.graFooter.TitleFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        '
        'graHeader
        '
        Me.graHeader.Body = "Backup && restore selected items. Downloaded items are not included."
        Me.graHeader.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graHeader.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graHeader.Borders = CType(4, VellaZa.Suite.Controls.GradientPanel.BordersFlag)
        Me.graHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.graHeader.EndColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.graHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.graHeader.GradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.graHeader.HighlightBottom = 9
        Me.graHeader.Image = My.Resources.Resources.data_floppy_disk
        Me.graHeader.ImageOffset = New System.Drawing.Point(14, 10)
        Me.graHeader.Location = New System.Drawing.Point(0, 0)
        Me.graHeader.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.graHeader.Name = "graHeader"
        Me.graHeader.Size = New System.Drawing.Size(438, 54)
        Me.graHeader.TabIndex = 0
        Me.graHeader.Title = "Backup && Restore"
        Me.graHeader.TitleBodyOffset = New System.Drawing.Point(50, 10)
        Me.graHeader.TitleColor = System.Drawing.SystemColors.ControlText
        Me.graHeader.TitleFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        '
        'radRestore
        '
        Me.radRestore.AutoSize = True
        Me.radRestore.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radRestore.Location = New System.Drawing.Point(235, 59)
        Me.radRestore.Name = "radRestore"
        Me.radRestore.Size = New System.Drawing.Size(69, 18)
        Me.radRestore.TabIndex = 1
        Me.radRestore.Text = "Restore"
        Me.radRestore.UseVisualStyleBackColor = True
        '
        'radBackup
        '
        Me.radBackup.AutoSize = True
        Me.radBackup.Checked = True
        Me.radBackup.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radBackup.Location = New System.Drawing.Point(22, 59)
        Me.radBackup.Name = "radBackup"
        Me.radBackup.Size = New System.Drawing.Size(65, 18)
        Me.radBackup.TabIndex = 0
        Me.radBackup.TabStop = True
        Me.radBackup.Text = "Backup"
        Me.radBackup.UseVisualStyleBackColor = True
        '
        'dlgOpen
        '
        Me.dlgOpen.Filter = "TIC Backups (*.tbf)|*.tbf|All Files (*.*)|*.*"
        Me.dlgOpen.Title = "Select the backup file to restore..."
        '
        'dlgSave
        '
        Me.dlgSave.Filter = "TIC Backups (*.tbf)|*.tbf"
        Me.dlgSave.Title = "Enter the path and filename of the file to backup into..."
        '
        'BackupRestore
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(438, 303)
        Me.Controls.Add(Me.radBackup)
        Me.Controls.Add(Me.radRestore)
        Me.Controls.Add(Me.grpRestore)
        Me.Controls.Add(Me.grpFile)
        Me.Controls.Add(Me.grpBackup)
        Me.Controls.Add(Me.graFooter)
        Me.Controls.Add(Me.graHeader)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BackupRestore"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Backup & Restore"
        Me.grpBackup.ResumeLayout(False)
        Me.grpBackup.PerformLayout()
        Me.grpFile.ResumeLayout(False)
        Me.grpFile.PerformLayout()
        Me.grpRestore.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents graHeader As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents graFooter As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents grpBackup As System.Windows.Forms.GroupBox
    Friend WithEvents grpFile As System.Windows.Forms.GroupBox
    Friend WithEvents cmdFile_File As System.Windows.Forms.Button
    Friend WithEvents txtFile_File As System.Windows.Forms.TextBox
    Friend WithEvents grpRestore As System.Windows.Forms.GroupBox
    Friend WithEvents chkBackup_Icons As System.Windows.Forms.CheckBox
    Friend WithEvents chkBackup_Settings As System.Windows.Forms.CheckBox
    Friend WithEvents chkBackup_Plugins As System.Windows.Forms.CheckBox
    Friend WithEvents chkBackup_Categories As System.Windows.Forms.CheckBox
    Friend WithEvents labRestore_Notice As System.Windows.Forms.Label
    Friend WithEvents radRestore As System.Windows.Forms.RadioButton
    Friend WithEvents radBackup As System.Windows.Forms.RadioButton
    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents dlgSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
End Class
End Namespace
