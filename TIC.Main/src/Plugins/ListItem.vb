Namespace Plugins.TicSystemBackend

    ''' <summary>
    ''' An item of the main list together with the row that shows it (Items.GetItemsFromList).
    ''' </summary>
    Public Class ListItem
        Public Sub New(item As Item, listViewItem As ListViewItem)
            Me.Item = item
            Me.ListViewItem = listViewItem
        End Sub

        Public Property Item As Item
        Public Property ListViewItem As ListViewItem
    End Class

    ''' <summary>
    ''' Helpers the host offers the services (TicSystem.Utility).
    ''' </summary>
    Public Class Utility

        ''' <summary>
        ''' True when the address is empty or contains any entry of the ignore list (case is not
        ''' compared).
        ''' </summary>
        Public Function IsIgnoredItem(url As String, ignoreList As String()) As Boolean
            If String.IsNullOrEmpty(url) Then Return True
            If ignoreList Is Nothing Then Return False
            Dim lowerUrl = url.ToLower
            For Each entry In ignoreList
                If Not String.IsNullOrEmpty(entry) AndAlso lowerUrl.Contains(entry.ToLower) Then Return True
            Next
            Return False
        End Function

    End Class

End Namespace
