Namespace IO

    ''' <summary>
    ''' Folder operations that report failure instead of throwing, and file searches.
    ''' </summary>
    Public NotInheritable Class Directory

        Private Sub New()
        End Sub

        Public Shared Function Exists(path As String) As Boolean
            Return System.IO.Directory.Exists(path)
        End Function

        ''' <summary>
        ''' Creates the folder and its parents. True when it exists afterwards.
        ''' </summary>
        Public Shared Function Create(path As String) As Boolean
            Try
                System.IO.Directory.CreateDirectory(path)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Deletes the folder with everything in it. True when it is gone afterwards.
        ''' </summary>
        Public Shared Function Delete(path As String) As Boolean
            Try
                If System.IO.Directory.Exists(path) Then System.IO.Directory.Delete(path, True)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Deletes the files in the folder and its subfolders; the folders stay.
        ''' </summary>
        Public Shared Sub DeleteFiles(path As String)
            If Not System.IO.Directory.Exists(path) Then Exit Sub
            For Each fileName In System.IO.Directory.GetFiles(path, "*", System.IO.SearchOption.AllDirectories)
                File.Delete(fileName)
            Next
        End Sub

        ''' <summary>
        ''' Copies the folder's contents (with subfolders) into destination, overwriting files there.
        ''' Each file or folder that could not be copied is added to failedItems, one per line.
        ''' True when the source exists and everything was copied.
        ''' </summary>
        Public Shared Function Copy(source As String, destination As String, ByRef failedItems As String) As Boolean
            Return Transfer(source, destination, failedItems, False)
        End Function

        ''' <summary>
        ''' Moves the folder's contents (with subfolders) into destination, replacing files there,
        ''' and removes the source when it is empty afterwards. Failures as with Copy.
        ''' </summary>
        Public Shared Function Move(source As String, destination As String, ByRef failedItems As String) As Boolean
            Dim result As Boolean = Transfer(source, destination, failedItems, True)
            If result Then Delete(source)
            Return result
        End Function

        Private Shared Function Transfer(source As String, destination As String, ByRef failedItems As String, isMove As Boolean) As Boolean
            If Not System.IO.Directory.Exists(source) Then Return False
            If Not Create(destination) Then
                failedItems &= destination & vbNewLine
                Return False
            End If
            Dim result As Boolean = True
            For Each fileName In System.IO.Directory.GetFiles(source)
                Dim target As String = System.IO.Path.Combine(destination, System.IO.Path.GetFileName(fileName))
                If Not If(isMove, File.Move(fileName, target), File.Copy(fileName, target)) Then
                    failedItems &= fileName & vbNewLine
                    result = False
                End If
            Next
            For Each folder In System.IO.Directory.GetDirectories(source)
                If Not Transfer(folder, System.IO.Path.Combine(destination, System.IO.Path.GetFileName(folder)), failedItems, isMove) Then result = False
            Next
            Return result
        End Function

        ''' <summary>
        ''' Opens the folder in the system's file manager; selectItem selects it in its parent (Windows only).
        ''' </summary>
        Public Shared Sub Explore(path As String, selectItem As Boolean)
            If selectItem AndAlso Shell.IsWindows Then
                Shell.Open("/select," & ControlChars.Quote & path & ControlChars.Quote, "explorer.exe")
            Else
                Shell.Open(path)
            End If
        End Sub

        Public Shared Function GetDirectoryRoot(path As String) As String
            Return System.IO.Directory.GetDirectoryRoot(path)
        End Function

        ''' <summary>
        ''' The files whose name matches the options' regular expression (case ignored).
        ''' </summary>
        Public Shared Function GetFiles(path As String, options As SearchOptions) As FileItems
            Dim result As New FileItems()
            Dim pattern As New Regex(options.Pattern, RegexOptions.IgnoreCase)
            Try
                For Each fileName In System.IO.Directory.EnumerateFiles(path, "*", options.SearchOption)
                    If pattern.IsMatch(System.IO.Path.GetFileName(fileName)) Then result.Items.Add(New FileItems.FileItem(fileName))
                Next
            Catch ex As Exception
                result.SetError(ex)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' The files matching a wildcard pattern, in the folder and up to depth levels of subfolders below it.
        ''' </summary>
        Public Shared Function GetFilesFast(path As String, pattern As String, depth As Integer) As FileItems
            Dim result As New FileItems()
            Try
                AddFiles(result, path, pattern, depth)
            Catch ex As Exception
                result.SetError(ex)
            End Try
            Return result
        End Function

        Private Shared Sub AddFiles(result As FileItems, path As String, pattern As String, depth As Integer)
            For Each fileName In System.IO.Directory.GetFiles(path, pattern)
                result.Items.Add(New FileItems.FileItem(fileName))
            Next
            If depth <= 0 Then Exit Sub
            For Each folder In System.IO.Directory.GetDirectories(path)
                AddFiles(result, folder, pattern, depth - 1)
            Next
        End Sub

        ''' <summary>
        ''' Whether a file can be written in the folder, tried with a file named after testName.
        ''' </summary>
        Public Shared Function IsWritable(path As String, testName As String) As Boolean
            Dim probe As String = System.IO.Path.Combine(path, File.MakeFilesystemLegal(testName, False) & ".writetest")
            Try
                System.IO.File.WriteAllText(probe, "")
                System.IO.File.Delete(probe)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Class SearchOptions

            Private ReadOnly _pattern As String
            Private ReadOnly _searchOption As System.IO.SearchOption

            ''' <param name="pattern">Regular expression tried on each file name.</param>
            Public Sub New(pattern As String, searchOption As System.IO.SearchOption)
                _pattern = pattern
                _searchOption = searchOption
            End Sub

            Public ReadOnly Property Pattern As String
                Get
                    Return _pattern
                End Get
            End Property

            Public ReadOnly Property SearchOption As System.IO.SearchOption
                Get
                    Return _searchOption
                End Get
            End Property

        End Class

        ''' <summary>
        ''' A search's result: the files found and what stopped the search, if anything.
        ''' </summary>
        Public Class FileItems

            Public Enum Errors
                OK
                DirectoryNotFound
                AccessDenied
                Other
            End Enum

            Private ReadOnly _items As New List(Of FileItem)
            Private _lastError As Errors = Errors.OK

            Public ReadOnly Property Items As List(Of FileItem)
                Get
                    Return _items
                End Get
            End Property

            Public ReadOnly Property LastError As Errors
                Get
                    Return _lastError
                End Get
            End Property

            Friend Sub SetError(ex As Exception)
                If TypeOf ex Is System.IO.DirectoryNotFoundException Then
                    _lastError = Errors.DirectoryNotFound
                ElseIf TypeOf ex Is UnauthorizedAccessException Then
                    _lastError = Errors.AccessDenied
                Else
                    _lastError = Errors.Other
                End If
            End Sub

            Public Class FileItem

                Private ReadOnly _pathAndFilename As String

                Friend Sub New(pathAndFilename As String)
                    _pathAndFilename = pathAndFilename
                End Sub

                Public ReadOnly Property FileName As String
                    Get
                        Return System.IO.Path.GetFileName(_pathAndFilename)
                    End Get
                End Property

                Public ReadOnly Property PathAndFilename As String
                    Get
                        Return _pathAndFilename
                    End Get
                End Property

            End Class

        End Class

    End Class

End Namespace
