Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DupeChecker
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
        Me.labResult = New System.Windows.Forms.Label()
        Me.lvwDupes = New VellaZa.Suite.Controls.ListView()
        Me.lvwDupes_File = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvwDupes_Size = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvwDupes_Folder = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.graFooter.SuspendLayout()
        Me.SuspendLayout()
        '
        'graHeader
        '
        Me.graHeader.Body = "Finds files with the same content in the folders of the enabled categories."
        Me.graHeader.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graHeader.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graHeader.Borders = CType(4, VellaZa.Suite.Controls.GradientPanel.BordersFlag)
        Me.graHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.graHeader.EndColor = System.Drawing.Color.White
        Me.graHeader.HighlightBottom = 9
        Me.graHeader.Image = My.Resources.folder
        Me.graHeader.ImageOffset = New System.Drawing.Point(10, 5)
        Me.graHeader.Location = New System.Drawing.Point(0, 0)
        Me.graHeader.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.graHeader.Name = "graHeader"
        Me.graHeader.Size = New System.Drawing.Size(584, 42)
        Me.graHeader.StartColor = System.Drawing.SystemColors.Control
        Me.graHeader.TabIndex = 2
        Me.graHeader.TextColor = System.Drawing.Color.DimGray
        Me.graHeader.Title = "Dupe Checker"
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
        Me.graFooter.Button2Text = "Search"
        Me.graFooter.Controls.Add(Me.labResult)
        Me.graFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.graFooter.EndColor = System.Drawing.SystemColors.Control
        Me.graFooter.Location = New System.Drawing.Point(0, 345)
        Me.graFooter.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.graFooter.Name = "graFooter"
        Me.graFooter.Size = New System.Drawing.Size(584, 37)
        Me.graFooter.TabIndex = 1
        '
        'labResult
        '
        Me.labResult.AutoSize = True
        Me.labResult.BackColor = System.Drawing.Color.Transparent
        Me.labResult.Location = New System.Drawing.Point(12, 12)
        Me.labResult.Name = "labResult"
        Me.labResult.Text = "Press Search to look for duplicate files."
        '
        'lvwDupes
        '
        Me.lvwDupes.AlternateLineColor = System.Drawing.Color.Empty
        Me.lvwDupes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvwDupes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvwDupes_File, Me.lvwDupes_Size, Me.lvwDupes_Folder})
        Me.lvwDupes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwDupes.FullRowSelect = True
        Me.lvwDupes.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwDupes.Location = New System.Drawing.Point(0, 42)
        Me.lvwDupes.Name = "lvwDupes"
        Me.lvwDupes.Size = New System.Drawing.Size(584, 303)
        Me.lvwDupes.TabIndex = 0
        Me.lvwDupes.UseCompatibleStateImageBehavior = False
        Me.lvwDupes.View = System.Windows.Forms.View.Details
        '
        'lvwDupes_File
        '
        Me.lvwDupes_File.Text = "File"
        Me.lvwDupes_File.Width = 200
        '
        'lvwDupes_Size
        '
        Me.lvwDupes_Size.Text = "Size"
        Me.lvwDupes_Size.Width = 80
        '
        'lvwDupes_Folder
        '
        Me.lvwDupes_Folder.Text = "Folder"
        Me.lvwDupes_Folder.Width = 280
        '
        'DupeChecker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 382)
        Me.Controls.Add(Me.lvwDupes)
        Me.Controls.Add(Me.graFooter)
        Me.Controls.Add(Me.graHeader)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 250)
        Me.Name = "DupeChecker"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Dupe Checker"
        Me.graFooter.ResumeLayout(False)
        Me.graFooter.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents graHeader As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents graFooter As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents labResult As Label
    Friend WithEvents lvwDupes As VellaZa.Suite.Controls.ListView
    Friend WithEvents lvwDupes_File As ColumnHeader
    Friend WithEvents lvwDupes_Size As ColumnHeader
    Friend WithEvents lvwDupes_Folder As ColumnHeader
End Class
End Namespace
