Imports VellaZa.Suite.Metro.Forms.Controls
Imports VellaZa.Suite.Metro.Forms.Controls.Internal

Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BackupRestoreMetroForm
    Inherits MetroForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lvwItems = New VellaZa.Suite.Metro.Forms.Controls.Internal.ListView()
        Me.lvwItems_Item = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvwItems_Description = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.imlImages = New System.Windows.Forms.ImageList(Me.components)
        Me.graBottom = New System.Windows.Forms.Panel()
        Me.busyIndicator = New VellaZa.Suite.Metro.Forms.Controls.MetroBusy()
        Me.cmdOkay = New VellaZa.Suite.Metro.Forms.Controls.MetroButton()
        Me.cmdCancel = New VellaZa.Suite.Metro.Forms.Controls.MetroButton()
        Me.txtFile = New System.Windows.Forms.TextBox()
        Me.labFile = New System.Windows.Forms.Label()
        Me.cmdFile = New VellaZa.Suite.Metro.Forms.Controls.MetroButton()
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog()
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog()
        Me.graRestore = New System.Windows.Forms.Panel()
        Me.MetroHeader1 = New VellaZa.Suite.Metro.Forms.Controls.MetroHeader()
        Me.MetroLabel1 = New VellaZa.Suite.Metro.Forms.Controls.MetroLabel()
        Me.radBackup = New VellaZa.Suite.Metro.Forms.Controls.MetroRadioButton()
        Me.radRestore = New VellaZa.Suite.Metro.Forms.Controls.MetroRadioButton()
        Me.graBottom.SuspendLayout()
        Me.graRestore.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvwItems
        '
        Me.lvwItems.AlternateLineColor = System.Drawing.Color.Empty
        Me.lvwItems.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwItems.CheckBoxes = True
        Me.lvwItems.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvwItems_Item, Me.lvwItems_Description})
        Me.lvwItems.FullRowSelect = True
        Me.lvwItems.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwItems.Location = New System.Drawing.Point(6, 91)
        Me.lvwItems.Name = "lvwItems"
        Me.lvwItems.Size = New System.Drawing.Size(569, 297)
        Me.lvwItems.SmallImageList = Me.imlImages
        Me.lvwItems.TabIndex = 11
        Me.lvwItems.UseCompatibleStateImageBehavior = False
        Me.lvwItems.View = System.Windows.Forms.View.Details
        '
        'lvwItems_Item
        '
        Me.lvwItems_Item.Text = "Item"
        Me.lvwItems_Item.Width = 206
        '
        'lvwItems_Description
        '
        Me.lvwItems_Description.Text = "Description"
        Me.lvwItems_Description.Width = 338
        '
        'imlImages
        '
        Me.imlImages.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imlImages.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlImages.TransparentColor = System.Drawing.Color.Transparent
        '
        'graBottom
        '
        Me.graBottom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.graBottom.Controls.Add(Me.busyIndicator)
        Me.graBottom.Controls.Add(Me.cmdOkay)
        Me.graBottom.Controls.Add(Me.cmdCancel)
        Me.graBottom.Location = New System.Drawing.Point(1, 395)
        Me.graBottom.Name = "graBottom"
        Me.graBottom.Size = New System.Drawing.Size(579, 38)
        Me.graBottom.TabIndex = 12
        '
        'busyIndicator
        '
        Me.busyIndicator.BackColor = System.Drawing.Color.White
        Me.busyIndicator.Direction = VellaZa.Suite.Metro.Forms.Controls.MetroBusy.Directions.ForwardBounce
        Me.busyIndicator.ForeColor = System.Drawing.Color.White
        Me.busyIndicator.InactiveSegmentColor = System.Drawing.SystemColors.Control
        Me.busyIndicator.Location = New System.Drawing.Point(12, 13)
        Me.busyIndicator.Name = "busyIndicator"
        Me.busyIndicator.Size = New System.Drawing.Size(65, 13)
        Me.busyIndicator.Style = VellaZa.Suite.Metro.Forms.Controls.MetroBusy.Styles.Horizontal
        Me.busyIndicator.TabIndex = 18
        Me.busyIndicator.Visible = False
        '
        'cmdOkay
        '
        Me.cmdOkay.BackColor = System.Drawing.Color.Transparent
        Me.cmdOkay.Enabled = False
        Me.cmdOkay.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.cmdOkay.Location = New System.Drawing.Point(395, 8)
        Me.cmdOkay.Name = "cmdOkay"
        Me.cmdOkay.Size = New System.Drawing.Size(86, 23)
        Me.cmdOkay.TabIndex = 1
        Me.cmdOkay.Text = "&OK"
        Me.cmdOkay.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.Color.Transparent
        Me.cmdCancel.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.cmdCancel.Location = New System.Drawing.Point(485, 8)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(86, 23)
        Me.cmdCancel.TabIndex = 0
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'txtFile
        '
        Me.txtFile.Location = New System.Drawing.Point(46, 65)
        Me.txtFile.Name = "txtFile"
        Me.txtFile.Size = New System.Drawing.Size(488, 23)
        Me.txtFile.TabIndex = 13
        '
        'labFile
        '
        Me.labFile.AutoSize = True
        Me.labFile.BackColor = System.Drawing.Color.Transparent
        Me.labFile.Location = New System.Drawing.Point(15, 68)
        Me.labFile.Name = "labFile"
        Me.labFile.Size = New System.Drawing.Size(25, 15)
        Me.labFile.TabIndex = 14
        Me.labFile.Text = "File"
        '
        'cmdFile
        '
        Me.cmdFile.BackColor = System.Drawing.Color.Transparent
        Me.cmdFile.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.cmdFile.Image = Global.VellaZa.Suite.Metro.My.Resources.Resources.folder
        Me.cmdFile.Location = New System.Drawing.Point(537, 65)
        Me.cmdFile.Name = "cmdFile"
        Me.cmdFile.Size = New System.Drawing.Size(38, 23)
        Me.cmdFile.TabIndex = 15
        Me.cmdFile.UseVisualStyleBackColor = False
        '
        'dlgOpen
        '
        '
        'dlgSave
        '
        '
        'graRestore
        '
        Me.graRestore.Controls.Add(Me.MetroHeader1)
        Me.graRestore.Controls.Add(Me.MetroLabel1)
        Me.graRestore.Location = New System.Drawing.Point(7, 92)
        Me.graRestore.Name = "graRestore"
        Me.graRestore.Size = New System.Drawing.Size(567, 295)
        Me.graRestore.TabIndex = 18
        Me.graRestore.Visible = False
        '
        'MetroHeader1
        '
        Me.MetroHeader1.AutoSize = True
        Me.MetroHeader1.Font = New System.Drawing.Font("Segoe UI", 14.0!)
        Me.MetroHeader1.Location = New System.Drawing.Point(138, 110)
        Me.MetroHeader1.Name = "MetroHeader1"
        Me.MetroHeader1.Size = New System.Drawing.Size(75, 25)
        Me.MetroHeader1.TabIndex = 1
        Me.MetroHeader1.Text = "Restore"
        Me.MetroHeader1.ThemeColor = VellaZa.Suite.Metro.Themes.AccentedColors.Accent
        '
        'MetroLabel1
        '
        Me.MetroLabel1.Location = New System.Drawing.Point(140, 135)
        Me.MetroLabel1.Name = "MetroLabel1"
        Me.MetroLabel1.Size = New System.Drawing.Size(296, 94)
        Me.MetroLabel1.TabIndex = 0
        Me.MetroLabel1.Text = "All items within the selected backup will be restored."
        '
        'radBackup
        '
        Me.radBackup.AutoSize = True
        Me.radBackup.BackColor = System.Drawing.Color.Transparent
        Me.radBackup.Checked = True
        Me.radBackup.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.radBackup.Location = New System.Drawing.Point(398, 40)
        Me.radBackup.Name = "radBackup"
        Me.radBackup.Size = New System.Drawing.Size(63, 17)
        Me.radBackup.TabIndex = 19
        Me.radBackup.TabStop = True
        Me.radBackup.Text = "Backup"
        Me.radBackup.UseVisualStyleBackColor = False
        '
        'radRestore
        '
        Me.radRestore.AutoSize = True
        Me.radRestore.BackColor = System.Drawing.Color.Transparent
        Me.radRestore.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.radRestore.Location = New System.Drawing.Point(475, 40)
        Me.radRestore.Name = "radRestore"
        Me.radRestore.Size = New System.Drawing.Size(64, 17)
        Me.radRestore.TabIndex = 20
        Me.radRestore.Text = "Restore"
        Me.radRestore.UseVisualStyleBackColor = False
        '
        'BackupRestoreMetroForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(581, 434)
        Me.Controls.Add(Me.radRestore)
        Me.Controls.Add(Me.radBackup)
        Me.Controls.Add(Me.graRestore)
        Me.Controls.Add(Me.cmdFile)
        Me.Controls.Add(Me.labFile)
        Me.Controls.Add(Me.txtFile)
        Me.Controls.Add(Me.graBottom)
        Me.Controls.Add(Me.lvwItems)
        Me.FormStyle = VellaZa.Suite.Metro.Forms.MetroForm.FormStyles.Dialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(225, 67)
        Me.Name = "BackupRestoreMetroForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Sizable = False
        Me.Text = "Backup && Restore"
        Me.TextLeftEdge = 16
        Me.TextTopEdge = 5
        Me.WindowButtonsVisible = True
        Me.Controls.SetChildIndex(Me.lvwItems, 0)
        Me.Controls.SetChildIndex(Me.graBottom, 0)
        Me.Controls.SetChildIndex(Me.txtFile, 0)
        Me.Controls.SetChildIndex(Me.labFile, 0)
        Me.Controls.SetChildIndex(Me.cmdFile, 0)
        Me.Controls.SetChildIndex(Me.graRestore, 0)
        Me.Controls.SetChildIndex(Me.radBackup, 0)
        Me.Controls.SetChildIndex(Me.radRestore, 0)
        Me.graBottom.ResumeLayout(False)
        Me.graRestore.ResumeLayout(False)
        Me.graRestore.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lvwItems As VellaZa.Suite.Metro.Forms.Controls.Internal.ListView
    Friend WithEvents lvwItems_Item As ColumnHeader
    Friend WithEvents lvwItems_Description As ColumnHeader
    Friend WithEvents imlImages As ImageList
    Friend WithEvents graBottom As Panel
    Friend WithEvents cmdOkay As VellaZa.Suite.Metro.Forms.Controls.MetroButton
    Friend WithEvents cmdCancel As VellaZa.Suite.Metro.Forms.Controls.MetroButton
    Friend WithEvents txtFile As TextBox
    Friend WithEvents labFile As Label
    Friend WithEvents cmdFile As VellaZa.Suite.Metro.Forms.Controls.MetroButton
    Friend WithEvents busyIndicator As VellaZa.Suite.Metro.Forms.Controls.MetroBusy
    Friend WithEvents dlgOpen As OpenFileDialog
    Friend WithEvents dlgSave As SaveFileDialog
    Friend WithEvents graRestore As Panel
    Friend WithEvents MetroHeader1 As VellaZa.Suite.Metro.Forms.Controls.MetroHeader
    Friend WithEvents MetroLabel1 As VellaZa.Suite.Metro.Forms.Controls.MetroLabel
    Friend WithEvents radBackup As VellaZa.Suite.Metro.Forms.Controls.MetroRadioButton
    Friend WithEvents radRestore As VellaZa.Suite.Metro.Forms.Controls.MetroRadioButton
End Class
End Namespace
