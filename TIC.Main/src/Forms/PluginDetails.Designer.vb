Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PluginDetails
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
        Me.graHeader = New VellaZa.Suite.Controls.GradientPanel()
        Me.graFooter = New VellaZa.Suite.Controls.GradientPanel()
        Me.GradientPanel1 = New VellaZa.Suite.Controls.GradientPanel()
        Me.lnkAuthorEmail = New System.Windows.Forms.LinkLabel()
        Me.lnkAuthorWebsite = New System.Windows.Forms.LinkLabel()
        Me.lnkWebsite = New System.Windows.Forms.LinkLabel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.labAuthor = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.labOptions = New System.Windows.Forms.Label()
        Me.labSettings = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.labVersion = New System.Windows.Forms.Label()
        Me.labFilename = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.labName = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.labGuid = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.labRating = New System.Windows.Forms.Label()
        Me.labType = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.GradientPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'graHeader
        '
        Me.graHeader.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graHeader.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graHeader.Borders = VellaZa.Suite.Controls.GradientPanel.BordersFlag.Bottom
        Me.graHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.graHeader.EndColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.graHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.graHeader.GradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.graHeader.HighlightBottom = 9
        Me.graHeader.Image = My.Resources.Resources.component_blue
        Me.graHeader.ImageOffset = New System.Drawing.Point(11, 11)
        Me.graHeader.Location = New System.Drawing.Point(0, 0)
        Me.graHeader.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.graHeader.Name = "graHeader"
        Me.graHeader.Size = New System.Drawing.Size(355, 38)
        Me.graHeader.TabIndex = 0
        Me.graHeader.Title = "{pluginname}"
        Me.graHeader.TitleBodyOffset = New System.Drawing.Point(30, 10)
        Me.graHeader.TitleColor = System.Drawing.SystemColors.ControlText
        Me.graHeader.TitleFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        '
        'graFooter
        '
        Me.graFooter.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graFooter.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graFooter.Borders = VellaZa.Suite.Controls.GradientPanel.BordersFlag.Top
        Me.graFooter.Button1Text = "Close"
        Me.graFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.graFooter.EndColor = System.Drawing.Color.White
        Me.graFooter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.graFooter.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.graFooter.GradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.graFooter.Location = New System.Drawing.Point(0, 292)
        Me.graFooter.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.graFooter.Name = "graFooter"
        Me.graFooter.Size = New System.Drawing.Size(355, 37)
        Me.graFooter.StartColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.graFooter.TabIndex = 0
        Me.graFooter.TitleColor = System.Drawing.SystemColors.ControlText
        Me.graFooter.TitleFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        '
        'GradientPanel1
        '
        Me.GradientPanel1.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.GradientPanel1.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.GradientPanel1.Controls.Add(Me.lnkAuthorEmail)
        Me.GradientPanel1.Controls.Add(Me.lnkAuthorWebsite)
        Me.GradientPanel1.Controls.Add(Me.lnkWebsite)
        Me.GradientPanel1.Controls.Add(Me.Label11)
        Me.GradientPanel1.Controls.Add(Me.Label12)
        Me.GradientPanel1.Controls.Add(Me.Label10)
        Me.GradientPanel1.Controls.Add(Me.labAuthor)
        Me.GradientPanel1.Controls.Add(Me.Label8)
        Me.GradientPanel1.Controls.Add(Me.labOptions)
        Me.GradientPanel1.Controls.Add(Me.labSettings)
        Me.GradientPanel1.Controls.Add(Me.Label9)
        Me.GradientPanel1.Controls.Add(Me.Label2)
        Me.GradientPanel1.Controls.Add(Me.labVersion)
        Me.GradientPanel1.Controls.Add(Me.labFilename)
        Me.GradientPanel1.Controls.Add(Me.Label6)
        Me.GradientPanel1.Controls.Add(Me.labName)
        Me.GradientPanel1.Controls.Add(Me.Label1)
        Me.GradientPanel1.Controls.Add(Me.Label3)
        Me.GradientPanel1.Controls.Add(Me.labGuid)
        Me.GradientPanel1.Controls.Add(Me.Label5)
        Me.GradientPanel1.Controls.Add(Me.labRating)
        Me.GradientPanel1.Controls.Add(Me.labType)
        Me.GradientPanel1.Controls.Add(Me.Label4)
        Me.GradientPanel1.Controls.Add(Me.Label7)
        Me.GradientPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GradientPanel1.EndColor = System.Drawing.Color.White
        Me.GradientPanel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GradientPanel1.GradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.GradientPanel1.Location = New System.Drawing.Point(0, 38)
        Me.GradientPanel1.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.GradientPanel1.Name = "GradientPanel1"
        Me.GradientPanel1.Size = New System.Drawing.Size(355, 254)
        Me.GradientPanel1.StartColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.GradientPanel1.TabIndex = 2
        Me.GradientPanel1.TitleColor = System.Drawing.SystemColors.ControlText
        Me.GradientPanel1.TitleFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        '
        'lnkAuthorEmail
        '
        Me.lnkAuthorEmail.AutoSize = True
        Me.lnkAuthorEmail.BackColor = System.Drawing.Color.Transparent
        Me.lnkAuthorEmail.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkAuthorEmail.Location = New System.Drawing.Point(96, 197)
        Me.lnkAuthorEmail.Name = "lnkAuthorEmail"
        Me.lnkAuthorEmail.Size = New System.Drawing.Size(11, 13)
        Me.lnkAuthorEmail.TabIndex = 1
        Me.lnkAuthorEmail.TabStop = True
        Me.lnkAuthorEmail.Text = "-"
        Me.ToolTip.SetToolTip(Me.lnkAuthorEmail, "Click to email the author using the system's default email client...")
        '
        'lnkAuthorWebsite
        '
        Me.lnkAuthorWebsite.AutoSize = True
        Me.lnkAuthorWebsite.BackColor = System.Drawing.Color.Transparent
        Me.lnkAuthorWebsite.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkAuthorWebsite.Location = New System.Drawing.Point(96, 213)
        Me.lnkAuthorWebsite.Name = "lnkAuthorWebsite"
        Me.lnkAuthorWebsite.Size = New System.Drawing.Size(11, 13)
        Me.lnkAuthorWebsite.TabIndex = 2
        Me.lnkAuthorWebsite.TabStop = True
        Me.lnkAuthorWebsite.Text = "-"
        Me.ToolTip.SetToolTip(Me.lnkAuthorWebsite, "Click to visit...")
        '
        'lnkWebsite
        '
        Me.lnkWebsite.AutoSize = True
        Me.lnkWebsite.BackColor = System.Drawing.Color.Transparent
        Me.lnkWebsite.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkWebsite.Location = New System.Drawing.Point(96, 153)
        Me.lnkWebsite.Name = "lnkWebsite"
        Me.lnkWebsite.Size = New System.Drawing.Size(11, 13)
        Me.lnkWebsite.TabIndex = 0
        Me.lnkWebsite.TabStop = True
        Me.lnkWebsite.Text = "-"
        Me.ToolTip.SetToolTip(Me.lnkWebsite, "Click to visit...")
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(9, 213)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(81, 13)
        Me.Label11.TabIndex = 26
        Me.Label11.Text = "Website"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(9, 197)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(81, 13)
        Me.Label12.TabIndex = 24
        Me.Label12.Text = "Email"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(9, 181)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(81, 13)
        Me.Label10.TabIndex = 22
        Me.Label10.Text = "Author"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labAuthor
        '
        Me.labAuthor.AutoSize = True
        Me.labAuthor.BackColor = System.Drawing.Color.Transparent
        Me.labAuthor.ForeColor = System.Drawing.Color.DimGray
        Me.labAuthor.Location = New System.Drawing.Point(96, 181)
        Me.labAuthor.Name = "labAuthor"
        Me.labAuthor.Size = New System.Drawing.Size(11, 13)
        Me.labAuthor.TabIndex = 23
        Me.labAuthor.Text = "-"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(9, 137)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(81, 13)
        Me.Label8.TabIndex = 20
        Me.Label8.Text = "Options"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labOptions
        '
        Me.labOptions.AutoSize = True
        Me.labOptions.BackColor = System.Drawing.Color.Transparent
        Me.labOptions.ForeColor = System.Drawing.Color.DimGray
        Me.labOptions.Location = New System.Drawing.Point(96, 137)
        Me.labOptions.Name = "labOptions"
        Me.labOptions.Size = New System.Drawing.Size(11, 13)
        Me.labOptions.TabIndex = 21
        Me.labOptions.Text = "-"
        '
        'labSettings
        '
        Me.labSettings.AutoSize = True
        Me.labSettings.BackColor = System.Drawing.Color.Transparent
        Me.labSettings.ForeColor = System.Drawing.Color.DimGray
        Me.labSettings.Location = New System.Drawing.Point(96, 121)
        Me.labSettings.Name = "labSettings"
        Me.labSettings.Size = New System.Drawing.Size(11, 13)
        Me.labSettings.TabIndex = 19
        Me.labSettings.Text = "-"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(9, 121)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(81, 13)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "Settings"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(9, 73)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(81, 13)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Version"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labVersion
        '
        Me.labVersion.AutoSize = True
        Me.labVersion.BackColor = System.Drawing.Color.Transparent
        Me.labVersion.ForeColor = System.Drawing.Color.DimGray
        Me.labVersion.Location = New System.Drawing.Point(96, 73)
        Me.labVersion.Name = "labVersion"
        Me.labVersion.Size = New System.Drawing.Size(11, 13)
        Me.labVersion.TabIndex = 17
        Me.labVersion.Text = "-"
        '
        'labFilename
        '
        Me.labFilename.AutoSize = True
        Me.labFilename.BackColor = System.Drawing.Color.Transparent
        Me.labFilename.ForeColor = System.Drawing.Color.DimGray
        Me.labFilename.Location = New System.Drawing.Point(96, 41)
        Me.labFilename.Name = "labFilename"
        Me.labFilename.Size = New System.Drawing.Size(11, 13)
        Me.labFilename.TabIndex = 13
        Me.labFilename.Text = "-"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(9, 41)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(81, 13)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "Filename"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labName
        '
        Me.labName.AutoSize = True
        Me.labName.BackColor = System.Drawing.Color.Transparent
        Me.labName.ForeColor = System.Drawing.Color.DimGray
        Me.labName.Location = New System.Drawing.Point(96, 25)
        Me.labName.Name = "labName"
        Me.labName.Size = New System.Drawing.Size(11, 13)
        Me.labName.TabIndex = 5
        Me.labName.Text = "-"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(9, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Name"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(9, 57)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(81, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Guid"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labGuid
        '
        Me.labGuid.AutoSize = True
        Me.labGuid.BackColor = System.Drawing.Color.Transparent
        Me.labGuid.ForeColor = System.Drawing.Color.DimGray
        Me.labGuid.Location = New System.Drawing.Point(96, 57)
        Me.labGuid.Name = "labGuid"
        Me.labGuid.Size = New System.Drawing.Size(11, 13)
        Me.labGuid.TabIndex = 7
        Me.labGuid.Text = "-"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(9, 89)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(81, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Type"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labRating
        '
        Me.labRating.AutoSize = True
        Me.labRating.BackColor = System.Drawing.Color.Transparent
        Me.labRating.ForeColor = System.Drawing.Color.DimGray
        Me.labRating.Location = New System.Drawing.Point(96, 105)
        Me.labRating.Name = "labRating"
        Me.labRating.Size = New System.Drawing.Size(11, 13)
        Me.labRating.TabIndex = 9
        Me.labRating.Text = "-"
        '
        'labType
        '
        Me.labType.AutoSize = True
        Me.labType.BackColor = System.Drawing.Color.Transparent
        Me.labType.ForeColor = System.Drawing.Color.DimGray
        Me.labType.Location = New System.Drawing.Point(96, 89)
        Me.labType.Name = "labType"
        Me.labType.Size = New System.Drawing.Size(11, 13)
        Me.labType.TabIndex = 11
        Me.labType.Text = "-"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(9, 105)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(81, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Rating"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(9, 153)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(81, 13)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Website"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PluginDetails
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(355, 329)
        Me.Controls.Add(Me.GradientPanel1)
        Me.Controls.Add(Me.graFooter)
        Me.Controls.Add(Me.graHeader)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PluginDetails"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Plugin Details"
        Me.GradientPanel1.ResumeLayout(False)
        Me.GradientPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents graHeader As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents graFooter As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents GradientPanel1 As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents labName As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents labGuid As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents labType As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents labRating As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents labFilename As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents labVersion As System.Windows.Forms.Label
    Friend WithEvents labSettings As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents labOptions As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents labAuthor As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lnkWebsite As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkAuthorWebsite As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkAuthorEmail As System.Windows.Forms.LinkLabel
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
End Class
End Namespace
