Imports System.Drawing.Imaging
Imports System.Runtime.CompilerServices
Imports VellaZa.Suite.FileSystem

Namespace ExtensionMethods

    ''' <summary>
    ''' Extensions on file and folder names.
    ''' </summary>
    Public Module FileExtensions

        ''' <summary>
        ''' The image in the file, read into memory so the file stays unlocked; Nothing when it
        ''' cannot be read. A pixel format other than Undefined converts the image to it.
        ''' </summary>
        <Extension>
        Public Function LoadAsImage(fileName As String, Optional pixelFormat As PixelFormat = PixelFormat.Undefined) As Image
            Try
                Using stream As New System.IO.MemoryStream(System.IO.File.ReadAllBytes(fileName)), image As Image = Image.FromStream(stream)
                    Dim copy As New Bitmap(image)
                    If pixelFormat = PixelFormat.Undefined OrElse pixelFormat = copy.PixelFormat Then Return copy
                    Using copy
                        Return copy.Clone(New Rectangle(Point.Empty, copy.Size), pixelFormat)
                    End Using
                End Using
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The file's text; Nothing when it cannot be read.
        ''' </summary>
        <Extension>
        Public Function LoadAsString(fileName As String) As String
            Try
                Return System.IO.File.ReadAllText(fileName)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes the text to the file, replacing it; False when it cannot be written.
        ''' </summary>
        <Extension>
        Public Function ToFile(text As String, fileName As String) As Boolean
            Try
                System.IO.File.WriteAllText(fileName, text)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        <Extension>
        Public Function ExistsOnDisk(fileName As String) As Boolean
            Return IO.File.Exists(fileName)
        End Function

        <Extension>
        Public Function DirectoryExistsOnDisk(path As String) As Boolean
            Return IO.Directory.Exists(path)
        End Function

        <Extension>
        Public Function CreateDirectory(path As String) As Boolean
            Return IO.Directory.Create(path)
        End Function

        ''' <summary>
        ''' Deletes the file, or moves it to the recycle bin.
        ''' </summary>
        <Extension>
        Public Function DeleteFromDisk(fileName As String, toRecycleBin As Boolean) As Boolean
            Return AppFramework.Utility.File.Delete(fileName, toRecycleBin)
        End Function

        ''' <summary>
        ''' Gives the file a new name (a name only) in its folder.
        ''' </summary>
        <Extension>
        Public Function RenameOnDisk(fileName As String, newName As String, overwrite As Boolean) As Boolean
            Return IO.File.Rename(fileName, newName, overwrite)
        End Function

        <Extension>
        Public Function IsDirectory(path As String) As Boolean
            Return IO.Directory.Exists(path)
        End Function

        <Extension>
        Public Function IsFile(path As String) As Boolean
            Return IO.File.Exists(path)
        End Function

    End Module

    ''' <summary>
    ''' Extensions on collections, bytes and sizes.
    ''' </summary>
    Public Module ValueExtensions

        <Extension>
        Public Function IsEmpty(Of T)(list As ICollection(Of T)) As Boolean
            Return list Is Nothing OrElse list.Count = 0
        End Function

        <Extension>
        Public Function IsEmpty(bytes As Byte()) As Boolean
            Return bytes Is Nothing OrElse bytes.Length = 0
        End Function

        ''' <summary>
        ''' The bytes as lower-case hex without separators, e.g. {&amp;HB7, &amp;H7A} gives "b77a".
        ''' </summary>
        <Extension>
        Public Function ToBasicString(bytes As Byte()) As String
            If bytes Is Nothing Then Return ""
            Return BitConverter.ToString(bytes).Replace("-", "").ToLowerInvariant()
        End Function

        ''' <summary>
        ''' A size in bytes as text with its unit, e.g. 1536 gives "1.5 KB".
        ''' </summary>
        <Extension>
        Public Function ToFormattedFilesize(size As ULong) As String
            Return IO.File.FormattedFilesize(CLng(size))
        End Function

    End Module

    ''' <summary>
    ''' Plain functions that files call unqualified: an extension would bind to the implicit Me
    ''' inside a class, so these are not extensions.
    ''' </summary>
    Public Module PlainFunctions

        ''' <summary>
        ''' The JSON file read as a T; Nothing when the file does not exist.
        ''' </summary>
        Public Function LoadAsJson(Of T)(fileName As String) As T
            Return IO.File.Serializer.LoadJson(Of T)(fileName)
        End Function

        Public Sub SaveAsJson(value As Object, fileName As String)
            IO.File.Serializer.SaveJson(value, fileName, IO.File.Serializer.SerializerOptions.JsonFormatEnabled)
        End Sub

        ''' <summary>
        ''' The name with every character that a file name may not hold removed.
        ''' </summary>
        Public Function MakeFilesystemLegal(name As String) As String
            Return IO.File.MakeFilesystemLegal(name, False)
        End Function

    End Module

End Namespace
