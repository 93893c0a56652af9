Imports System.Reflection

Namespace Forms
''' <summary>
''' Edits a service's settings object in a property grid and saves it to the service's settings
''' file on OK. Any other close puts back the values it had when the dialog opened.
''' </summary>
Friend Class PluginSettings

    Private ReadOnly service As Plugins.IService
    Private ReadOnly serviceSettings As Plugins.PluginSettings
    Private snapshot As Dictionary(Of PropertyInfo, Object)

    Public Sub New(ByVal service As Plugins.IService)
        InitializeComponent()
        Me.service = service
        Me.serviceSettings = service.Settings()
    End Sub

    Private Sub PluginSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        graFooter.SetupDefaultButtons()
        graHeader.Title = service.Information.Name & " Settings"
        If service.Information.Logo16 IsNot Nothing Then graHeader.Image = service.Information.Logo16
        Text = graHeader.Title
        snapshot = Options.TakeSnapshot(serviceSettings)
        pgdSettings.SelectedObject = serviceSettings
    End Sub

    Private Sub graFooter_Button2Clicked(sender As Object, e As EventArgs) Handles graFooter.Button2Clicked
        serviceSettings.Save()
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub graFooter_Button1Clicked(sender As Object, e As EventArgs) Handles graFooter.Button1Clicked
        Close()
    End Sub

    Private Sub PluginSettings_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If DialogResult <> DialogResult.OK Then Options.RestoreSnapshot(serviceSettings, snapshot)
    End Sub

End Class
End Namespace
