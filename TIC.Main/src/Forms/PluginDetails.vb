' Shows a details dialog for the currently active service. The constructor stores a plugin
' container. On load, the header and labels are filled from Core.Services.Active, and only the
' file name and version come from the stored container. The three link labels share one click
' handler, which opens the shown text in the browser, or as a mailto link for the author email.
Imports System.Windows.Forms
Imports VellaZa.Suite.Controls
Imports VellaZa.Suite.Controls.ExtensionMethodsStringEmpty
Imports VellaZa.Suite.FileSystem

Namespace Forms
Friend Class PluginDetails
    ''' <summary>
    ''' May be Nothing; then the file name and version labels keep their designer text.
    ''' </summary>
    Private PluginContainer As Plugins.Container

    Public Sub New(plugin As Plugins.Container)
        Me.InitializeComponent()
        Me.PluginContainer = plugin
    End Sub

    Private Sub PluginDetails_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Escape closes the dialog through the footer's first button.
        Me.CancelButton = Me.graFooter.Button1
        Me.ShowPluginDetails()
    End Sub

    Private Sub PluginDetails_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

    End Sub

    Private Sub lnkWebsite_Click(sender As Object, e As EventArgs) Handles lnkWebsite.Click, lnkAuthorEmail.Click, lnkAuthorWebsite.Click
        Dim text As String = CType(sender, LinkLabel).Text

        ' Empty text and the "-" placeholder used for a missing website are ignored, so unfilled
        ' links do nothing when clicked.
        If Not text.IsEmpty AndAlso text <> "-" Then
            If (sender IsNot Me.lnkAuthorEmail) Then
                ' Text containing "file:" or ".exe" in any letter case is not launched; for
                ' example "C:\Tool.EXE" is skipped.
                If Not (text.ToLower.Contains("file:") OrElse text.ToLower.Contains(".exe")) Then
                    Shell.LaunchBrowser(text)
                End If
            Else
                If Not (text.ToLower.Contains("file:") OrElse text.ToLower.Contains(".exe")) Then
                    Shell.LaunchBrowser("mailto://" & text)
                End If
            End If

        End If
    End Sub


    Private Sub ShowPluginDetails()
        Dim editableSuffix As String = ""

        If Core.Services.Active IsNot Nothing Then
            Me.graHeader.Image = Core.Services.Active.Information.Logo16
        Else
            Me.graHeader.Image = My.Resources.component_blue
        End If

        With Core.Services.Active

            If .SupportedFeatures.SupportsEditableSettings Then
                editableSuffix = ", Editable"
            End If

            Me.graHeader.Title = .Information.Name
            Me.labName.Text = .Information.Name
            Me.labGuid.Text = .Information.Guid
            Me.labType.Text = .Information.Type.ToString
            Me.labRating.Text = .Information.Rating.ToString
            ' The suffix is added regardless of whether settings exist: settings present with
            ' editable support give "Yes, Editable", and no settings give "None, Editable".
            Me.labSettings.Text = If(.Settings Is Nothing, "None", "Yes") & editableSuffix
            Me.labOptions.Text = CStr(IIf(.Options Is Nothing, "None", "Yes"))
            ' The pack's file and version, when the caller passes its container.
            If Me.PluginContainer IsNot Nothing Then
                Me.labFilename.Text = Me.PluginContainer.FileName
                Me.labVersion.Text = Me.PluginContainer.Version.ToString
            End If
            Me.lnkWebsite.Text = If(.Information.ServiceWebsite.IsNotEmpty, .Information.ServiceWebsite, "-")
            ' The link is disabled whenever no website is known, matching the "-" text.
            Me.lnkWebsite.Enabled = .Information.ServiceWebsite.IsNotEmpty

            ' Each author field overwrites its label only when non-empty, so blank fields keep the
            ' designer text.
            If .Information.Author IsNot Nothing Then
                If (Not .Information.Author.Name.IsEmpty) Then
                    Me.labAuthor.Text = .Information.Author.Name
                End If

                If (Not .Information.Author.Email.IsEmpty) Then
                    Me.lnkAuthorEmail.Text = .Information.Author.Email
                End If

                If (Not .Information.Author.Website.IsEmpty) Then
                    Me.lnkAuthorWebsite.Text = .Information.Author.Website
                End If

            End If

        End With

    End Sub

End Class
End Namespace
