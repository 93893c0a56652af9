Imports System.Reflection

Namespace Forms
''' <summary>
''' Edits the sections of Common.Settings.Main in a property grid. OK saves and applies them;
''' any other close puts back the values the sections had when the dialog opened.
''' </summary>
Friend Class Options

    ''' <summary>
    ''' Keyed by the label shown in lstSections. The values are the live section objects of
    ''' Common.Settings.Main, so edits in the property grid change the settings directly, and the
    ''' list is filled by enumerating this dictionary.
    ''' </summary>
    Private ReadOnly sections As New Dictionary(Of String, Object)
    ''' <summary>
    ''' Each section object paired with its property values as read at load time, so FormClosing can
    ''' write them back when the dialog is not closed with OK.
    ''' </summary>
    Private ReadOnly snapshots As New List(Of KeyValuePair(Of Object, Dictionary(Of PropertyInfo, Object)))
    ''' <summary>
    ''' Holds the download thread count as it was when the dialog opened. SaveAndApply compares
    ''' against it to decide whether the download bots need rebuilding.
    ''' </summary>
    Private downloadThreads As Integer

    Private Sub Options_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        graFooter.SetupDefaultButtons()
        With Common.Settings.Main
            sections.Add("Startup", .Startup)
            sections.Add("Interface", .Gui)
            sections.Add("Categories", .Categories)
            sections.Add("Items", .Items)
            sections.Add("Network", .Network)
            sections.Add("Viewer", .Viewer)
            sections.Add("Reverse Image Search", .ReverseImageSearch)
            sections.Add("Notifications", .Notifications)
            downloadThreads = .Network.DownloadThreads
        End With
        For Each section In sections
            ' The snapshot is taken before any editing. Values are stored as GetValue returns
            ' them, so a reference-type property keeps the same object and only reassigning that
            ' property is undone.
            snapshots.Add(New KeyValuePair(Of Object, Dictionary(Of PropertyInfo, Object))(section.Value, TakeSnapshot(section.Value)))
            lstSections.Items.Add(section.Key)
        Next
        ' Moving from no selection to index 0 raises SelectedIndexChanged, which puts the first
        ' section into the grid.
        lstSections.SelectedIndex = 0
    End Sub

    Private Sub lstSections_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstSections.SelectedIndexChanged
        If lstSections.SelectedItem Is Nothing Then Exit Sub
        ' Looks up the live section object by its label and shows it in the grid.
        pgdSettings.SelectedObject = sections(CStr(lstSections.SelectedItem))
    End Sub

    Private Sub graFooter_Button2Clicked(sender As Object, e As EventArgs) Handles graFooter.Button2Clicked
        SaveAndApply()
        ' DialogResult is set before Close so that FormClosing sees OK and keeps the edits.
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub graFooter_Button1Clicked(sender As Object, e As EventArgs) Handles graFooter.Button1Clicked
        Close()
    End Sub

    Private Sub Options_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Cancel, the title-bar close and any other close without OK all restore every section.
        If DialogResult <> DialogResult.OK Then
            For Each snapshot In snapshots
                RestoreSnapshot(snapshot.Key, snapshot.Value)
            Next
        End If
        ' Clears the shared reference so that the next request builds a new dialog.
        Common.Forms.Options = Nothing
    End Sub

    ''' <summary>
    ''' Saves the settings and applies them to the windows. A changed number of download threads
    ''' rebuilds the download bots.
    ''' </summary>
    Friend Sub SaveAndApply()
        Common.Settings.Save()
        Common.Settings.Apply()
        ' Compares against the count saved at load: 4 changed to 6 rebuilds the bots, while an
        ' unchanged 4 skips the rebuild.
        If Common.Settings.Main.Network.DownloadThreads <> downloadThreads Then Core.Executive.Initialize()
    End Sub

    ''' <summary>
    ''' The values of the object's public read/write properties.
    ''' </summary>
    Friend Shared Function TakeSnapshot(ByVal target As Object) As Dictionary(Of PropertyInfo, Object)
        Dim snapshot As New Dictionary(Of PropertyInfo, Object)
        ' A Nothing target yields an empty snapshot, so restoring it later sets nothing.
        If target Is Nothing Then Return snapshot
        For Each prop In target.GetType().GetProperties(BindingFlags.Public Or BindingFlags.Instance)
            ' Only properties that can be both read and written back, and that take no index
            ' arguments, can round-trip through GetValue and SetValue with no index.
            If prop.CanRead AndAlso prop.CanWrite AndAlso prop.GetIndexParameters().Length = 0 Then
                snapshot.Add(prop, prop.GetValue(target, Nothing))
            End If
        Next
        Return snapshot
    End Function

    Friend Shared Sub RestoreSnapshot(ByVal target As Object, ByVal snapshot As Dictionary(Of PropertyInfo, Object))
        For Each entry In snapshot
            ' Each setter runs again with the saved value, including any side effects the setter
            ' has.
            entry.Key.SetValue(target, entry.Value, Nothing)
        Next
    End Sub

End Class
End Namespace
