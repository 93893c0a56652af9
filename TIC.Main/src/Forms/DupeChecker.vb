Imports System.Security.Cryptography

Namespace Forms
''' <summary>
''' Finds files with the same content (MD5) in the folders of the enabled categories and lists
''' each set of duplicates as a group.
''' </summary>
Friend Class DupeChecker

    Private Sub DupeChecker_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        graFooter.SetupDefaultButtons()
    End Sub

    Private Sub DupeChecker_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Common.Forms.DupeChecker = Nothing
    End Sub

    Private Sub graFooter_Button1Clicked(sender As Object, e As EventArgs) Handles graFooter.Button1Clicked
        Close()
    End Sub

    Private Sub graFooter_Button2Clicked(sender As Object, e As EventArgs) Handles graFooter.Button2Clicked
        ' The search runs on the UI thread and blocks painting until it returns, so Refresh is
        ' needed to show "Searching..." before the work starts.
        Cursor = Cursors.WaitCursor
        labResult.Text = "Searching..."
        labResult.Refresh()
        Dim duplicates As List(Of List(Of String)) = FindDuplicates(CategoryFolders())
        DisplayDuplicates(duplicates)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The existing folders of the enabled categories, each once.
    ''' </summary>
    Friend Shared Function CategoryFolders() As List(Of String)
        Dim folders As New List(Of String)
        For Each category As Plugins.Category In Core.Categories.List
            If category.IsEnabled AndAlso category.DirectoryExists Then
                ' Full paths without a trailing separator, compared ignoring case, make "C:\Pics\"
                ' and "c:\pics" count as one folder. Otherwise that folder's files would be listed
                ' twice and each would match itself as a duplicate.
                Dim folder As String = System.IO.Path.GetFullPath(category.RealDirectory).TrimEnd(System.IO.Path.DirectorySeparatorChar)
                If Not folders.Contains(folder, StringComparer.OrdinalIgnoreCase) Then folders.Add(folder)
            End If
        Next
        Return folders
    End Function

    ''' <summary>
    ''' Sets of two or more files (full paths) in the folders, not their subfolders, whose content
    ''' is the same. Only files of equal size are hashed.
    ''' </summary>
    Friend Shared Function FindDuplicates(ByVal folders As IEnumerable(Of String)) As List(Of List(Of String))
        Dim duplicates As New List(Of List(Of String))
        Dim files As New List(Of String)
        For Each folder As String In folders
            files.AddRange(System.IO.Directory.GetFiles(folder))
        Next
        Using md5 As MD5 = MD5.Create()
            ' Files can only match if their sizes match, so only files that share a size with
            ' another file are opened and hashed. For example, sizes 10, 10 and 25 hash just the
            ' two 10-byte files.
            For Each sizeGroup In files.GroupBy(Function(f) New System.IO.FileInfo(f).Length).Where(Function(g) g.Count > 1)
                ' One MD5 instance is reused for every file. Among three same-size files where two
                ' match, only the matching pair forms a set.
                For Each hashGroup In sizeGroup.GroupBy(Function(f) HashFile(md5, f)).Where(Function(g) g.Count > 1)
                    duplicates.Add(hashGroup.ToList())
                Next
            Next
        End Using
        Return duplicates
    End Function

    Private Shared Function HashFile(ByVal md5 As MD5, ByVal fileName As String) As String
        Using stream As System.IO.FileStream = System.IO.File.OpenRead(fileName)
            ' BitConverter.ToString gives dash-separated hex text, which GroupBy compares by value
            ' as the key.
            Return BitConverter.ToString(md5.ComputeHash(stream))
        End Using
    End Function

    Private Sub DisplayDuplicates(ByVal duplicates As List(Of List(Of String)))
        lvwDupes.BeginUpdate()
        lvwDupes.Items.Clear()
        lvwDupes.Groups.Clear()
        For i As Integer = 0 To duplicates.Count - 1
            ' Each set gets its own group keyed by its index, and headers count from 1. For
            ' example, the first set of three files is headed "Set 1: 3 files with the same
            ' content".
            Dim group As ListViewGroup = lvwDupes.GetOrCreateGroup($"Set {i + 1}: {duplicates(i).Count} files with the same content", i.ToString)
            For Each fileName As String In duplicates(i)
                Dim listViewItem As New ListViewItem(System.IO.Path.GetFileName(fileName), group)
                listViewItem.SubItems.Add(VellaZa.Suite.FileSystem.IO.File.FormattedFilesize(New System.IO.FileInfo(fileName).Length))
                listViewItem.SubItems.Add(System.IO.Path.GetDirectoryName(fileName))
                ' The row shows only the file name, so the full path is kept in Tag.
                listViewItem.Tag = fileName
                lvwDupes.Items.Add(listViewItem)
            Next
        Next
        lvwDupes.EndUpdate()
        ' An empty result still clears the list and groups, so results from an earlier search are
        ' not left on screen.
        labResult.Text = If(duplicates.Count = 0, "No duplicate files were found.", $"{duplicates.Count} set(s) of duplicate files were found.")
    End Sub

End Class
End Namespace
