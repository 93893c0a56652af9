Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Viewer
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
        Me.picViewer = New VellaZa.Suite.Controls.PictureBoxEx()
        Me.tbrAnimation = New System.Windows.Forms.ToolStrip()
        Me.tbrAnimation_Pause = New System.Windows.Forms.ToolStripButton()
        Me.tbrAnimation.SuspendLayout()
        Me.SuspendLayout()
        '
        'picViewer
        '
        Me.picViewer.BackColor = System.Drawing.Color.White
        Me.picViewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picViewer.Location = New System.Drawing.Point(0, 0)
        Me.picViewer.Name = "picViewer"
        Me.picViewer.Size = New System.Drawing.Size(484, 436)
        Me.picViewer.TabIndex = 0
        Me.picViewer.TabStop = False
        '
        'tbrAnimation
        '
        Me.tbrAnimation.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tbrAnimation.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tbrAnimation.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbrAnimation_Pause})
        Me.tbrAnimation.Location = New System.Drawing.Point(0, 436)
        Me.tbrAnimation.Name = "tbrAnimation"
        Me.tbrAnimation.Size = New System.Drawing.Size(484, 25)
        Me.tbrAnimation.TabIndex = 1
        Me.tbrAnimation.Visible = False
        '
        'tbrAnimation_Pause
        '
        Me.tbrAnimation_Pause.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbrAnimation_Pause.Name = "tbrAnimation_Pause"
        Me.tbrAnimation_Pause.Text = "Pause"
        '
        'Viewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(484, 461)
        Me.Controls.Add(Me.picViewer)
        Me.Controls.Add(Me.tbrAnimation)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "Viewer"
        Me.Text = "Viewer"
        Me.tbrAnimation.ResumeLayout(False)
        Me.tbrAnimation.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents picViewer As VellaZa.Suite.Controls.PictureBoxEx
    Friend WithEvents tbrAnimation As ToolStrip
    Friend WithEvents tbrAnimation_Pause As ToolStripButton
End Class
End Namespace
