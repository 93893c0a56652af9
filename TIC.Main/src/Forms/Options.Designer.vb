Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Options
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
        Me.lstSections = New System.Windows.Forms.ListBox()
        Me.pgdSettings = New System.Windows.Forms.PropertyGrid()
        Me.SuspendLayout()
        '
        'graHeader
        '
        Me.graHeader.Body = "Choose a section on the left and edit its settings. They are saved and applied on OK."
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
        Me.graHeader.Size = New System.Drawing.Size(544, 42)
        Me.graHeader.StartColor = System.Drawing.SystemColors.Control
        Me.graHeader.TabIndex = 3
        Me.graHeader.TextColor = System.Drawing.Color.DimGray
        Me.graHeader.Title = "Options"
        Me.graHeader.TitleBodyOffset = New System.Drawing.Point(40, -6)
        Me.graHeader.TitleColor = System.Drawing.SystemColors.ControlText
        Me.graHeader.TitleFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        '
        'graFooter
        '
        Me.graFooter.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graFooter.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graFooter.Borders = CType(1, VellaZa.Suite.Controls.GradientPanel.BordersFlag)
        Me.graFooter.Button1Text = "Cancel"
        Me.graFooter.Button2Text = "OK"
        Me.graFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.graFooter.EndColor = System.Drawing.SystemColors.Control
        Me.graFooter.Location = New System.Drawing.Point(0, 405)
        Me.graFooter.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.graFooter.Name = "graFooter"
        Me.graFooter.Size = New System.Drawing.Size(544, 37)
        Me.graFooter.TabIndex = 2
        '
        'lstSections
        '
        Me.lstSections.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstSections.Dock = System.Windows.Forms.DockStyle.Left
        Me.lstSections.IntegralHeight = False
        Me.lstSections.ItemHeight = 13
        Me.lstSections.Location = New System.Drawing.Point(0, 42)
        Me.lstSections.Name = "lstSections"
        Me.lstSections.Size = New System.Drawing.Size(130, 363)
        Me.lstSections.TabIndex = 0
        '
        'pgdSettings
        '
        Me.pgdSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pgdSettings.Location = New System.Drawing.Point(130, 42)
        Me.pgdSettings.Name = "pgdSettings"
        Me.pgdSettings.PropertySort = System.Windows.Forms.PropertySort.Alphabetical
        Me.pgdSettings.Size = New System.Drawing.Size(414, 363)
        Me.pgdSettings.TabIndex = 1
        Me.pgdSettings.ToolbarVisible = False
        '
        'Options
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(544, 442)
        Me.Controls.Add(Me.pgdSettings)
        Me.Controls.Add(Me.lstSections)
        Me.Controls.Add(Me.graFooter)
        Me.Controls.Add(Me.graHeader)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 300)
        Me.Name = "Options"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Options"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents graHeader As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents graFooter As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents lstSections As ListBox
    Friend WithEvents pgdSettings As PropertyGrid
End Class
End Namespace
