Namespace AppFramework.Utility

    ''' <summary>
    ''' Folder calls of the AppFramework; the work is done by VellaZa.Suite.FileSystem.IO.Directory.
    ''' </summary>
    Public NotInheritable Class Directory

        Private Sub New()
        End Sub

        Public Shared Function Exists(path As String) As Boolean
            Return FileSystem.IO.Directory.Exists(path)
        End Function

        ''' <summary>
        ''' Creates the folder; wasAlreadyCreated tells whether it existed before. True when it
        ''' exists afterwards.
        ''' </summary>
        Public Shared Function Create(path As String, ByRef wasAlreadyCreated As Boolean) As Boolean
            wasAlreadyCreated = FileSystem.IO.Directory.Exists(path)
            Return FileSystem.IO.Directory.Create(path)
        End Function

    End Class

    ''' <summary>
    ''' File calls of the AppFramework; the work is done by VellaZa.Suite.FileSystem.IO.File.
    ''' </summary>
    Public NotInheritable Class File

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Deletes the file, or with toRecycleBin moves it to the recycle bin. True when it is gone.
        ''' </summary>
        Public Shared Function Delete(fileName As String, Optional toRecycleBin As Boolean = False) As Boolean
            If Not toRecycleBin Then Return FileSystem.IO.File.Delete(fileName)
            Try
                If System.IO.File.Exists(fileName) Then Microsoft.VisualBasic.FileIO.FileSystem.DeleteFile(fileName, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

End Namespace
