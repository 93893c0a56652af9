Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Log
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
        Me.components = New System.ComponentModel.Container()
        Me.lvwLog = New VellaZa.Suite.Controls.ListView()
        Me.lvwLog_Time = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvwLog_Type = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvwLog_Text = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.imlLog = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'lvwLog
        '
        Me.lvwLog.AlternateLineColor = System.Drawing.Color.Empty
        Me.lvwLog.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvwLog.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvwLog_Time, Me.lvwLog_Type, Me.lvwLog_Text})
        Me.lvwLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwLog.FullRowSelect = True
        Me.lvwLog.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwLog.Location = New System.Drawing.Point(0, 0)
        Me.lvwLog.MultiSelect = False
        Me.lvwLog.Name = "lvwLog"
        Me.lvwLog.Size = New System.Drawing.Size(534, 211)
        Me.lvwLog.SmallImageList = Me.imlLog
        Me.lvwLog.TabIndex = 0
        Me.lvwLog.UseCompatibleStateImageBehavior = False
        Me.lvwLog.View = System.Windows.Forms.View.Details
        '
        'lvwLog_Time
        '
        Me.lvwLog_Time.Text = "Time"
        Me.lvwLog_Time.Width = 80
        '
        'lvwLog_Type
        '
        Me.lvwLog_Type.Text = "Type"
        Me.lvwLog_Type.Width = 80
        '
        'lvwLog_Text
        '
        Me.lvwLog_Text.Text = "Text"
        Me.lvwLog_Text.Width = 350
        '
        'imlLog
        '
        Me.imlLog.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imlLog.ImageSize = New System.Drawing.Size(16, 16)
        '
        'Log
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(534, 211)
        Me.Controls.Add(Me.lvwLog)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = False
        Me.Name = "Log"
        Me.ShowInTaskbar = False
        Me.Text = "Log"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lvwLog As VellaZa.Suite.Controls.ListView
    Friend WithEvents lvwLog_Time As ColumnHeader
    Friend WithEvents lvwLog_Type As ColumnHeader
    Friend WithEvents lvwLog_Text As ColumnHeader
    Friend WithEvents imlLog As ImageList
End Class
End Namespace
