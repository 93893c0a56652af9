Namespace IO

    ''' <summary>
    ''' File operations that report failure as False instead of throwing, and the file formats
    ''' (7-Zip archives, JSON, XML) the suite reads and writes.
    ''' </summary>
    Public NotInheritable Class File

        Private Sub New()
        End Sub

        ' Characters Windows does not allow in a file name; they are removed on every platform
        ' so that names stay portable.
        Private Const IllegalNameCharacters As String = "<>:""/\|?*"

        Public Shared Function Exists(fileName As String) As Boolean
            Return System.IO.File.Exists(fileName)
        End Function

        ''' <summary>
        ''' Deletes the file. True when it is gone afterwards (also when it never existed).
        ''' </summary>
        Public Shared Function Delete(fileName As String) As Boolean
            Try
                System.IO.File.Delete(fileName)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Copies the file through a buffer of the given size, overwriting the destination.
        ''' </summary>
        Public Shared Function Copy(source As String, destination As String, Optional bufferSize As Integer = 81920) As Boolean
            Try
                Using input As New System.IO.FileStream(source, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read, bufferSize)
                    Using output As New System.IO.FileStream(destination, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.None, bufferSize)
                        input.CopyTo(output, bufferSize)
                    End Using
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Moves the file, replacing a file already at the destination.
        ''' </summary>
        Public Shared Function Move(source As String, destination As String) As Boolean
            Try
                If Not System.IO.File.Exists(source) Then Return False
                If System.IO.File.Exists(destination) Then System.IO.File.Delete(destination)
                System.IO.File.Move(source, destination)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Gives the file a new name in its own folder; overwrite replaces a file of that name.
        ''' </summary>
        Public Shared Function Rename(fileName As String, newName As String, overwrite As Boolean) As Boolean
            Dim destination As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(fileName), newName)
            If Not overwrite AndAlso System.IO.File.Exists(destination) Then Return False
            Return Move(fileName, destination)
        End Function

        ''' <summary>
        ''' A size in bytes as a short text, e.g. "512 bytes", "1.5 KB", "2 MB".
        ''' </summary>
        Public Shared Function FormattedFilesize(size As Long) As String
            Dim units As String() = {"bytes", "KB", "MB", "GB", "TB"}
            Dim value As Double = size
            Dim unit As Integer = 0
            While Math.Abs(value) >= 1024 AndAlso unit < units.Length - 1
                value /= 1024
                unit += 1
            End While
            If unit = 0 Then Return size.ToString("N0") & " " & units(0)
            Return value.ToString("0.##") & " " & units(unit)
        End Function

        ''' <summary>
        ''' Removes the characters a file name may not hold. With allowPathSeparators, \ and / are
        ''' kept so that a relative path can be made legal as a whole.
        ''' </summary>
        Public Shared Function MakeFilesystemLegal(name As String, allowPathSeparators As Boolean) As String
            If name Is Nothing Then Return Nothing
            Dim result As New System.Text.StringBuilder(name.Length)
            For Each c As Char In name
                If AscW(c) < 32 Then Continue For
                If IllegalNameCharacters.IndexOf(c) >= 0 AndAlso Not (allowPathSeparators AndAlso (c = "\"c OrElse c = "/"c)) Then Continue For
                result.Append(c)
            Next
            Return result.ToString()
        End Function

#Region "Archive"

        ''' <summary>
        ''' Creates and extracts archives by running the 7-Zip command line program it is given.
        ''' </summary>
        Public Class Archive

            Public Enum ArchiveTypes
                SevenZip
                Zip
            End Enum

            Public Enum ExtractionType
                ''' <summary>Extracts with the folders stored in the archive.</summary>
                FullPath
                ''' <summary>Extracts every file straight into the destination, without folders.</summary>
                SingleItem
            End Enum

            Private ReadOnly _archiverExe As String
            Private ReadOnly _items As New List(Of String)
            Private _outputStandard As String = ""

            Public Sub New(archiverExe As String)
                _archiverExe = archiverExe
            End Sub

            Public Property Archiver As ArchiveTypes = ArchiveTypes.SevenZip
            Public Property Filename As String
            Public Property DecompressionDestination As String
            Public Property ExtractionMethod As ExtractionType = ExtractionType.FullPath
            Public Property MultiThreaded As Boolean
            Public Property SolidArchive As Boolean = True
            ''' <summary>0 (store) to 9 (ultra); 5 is 7-Zip's normal level.</summary>
            Public Property CompressionLevel As Integer = 5

            ''' <summary>Files and folders that Compress puts into the archive.</summary>
            Public ReadOnly Property Items As List(Of String)
                Get
                    Return _items
                End Get
            End Property

            ''' <summary>What the archiver printed on its last run (its error output follows).</summary>
            Public ReadOnly Property OutputStandard As String
                Get
                    Return _outputStandard
                End Get
            End Property

            Public ReadOnly Property OutputStandardAsLine As String
                Get
                    Return _outputStandard.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ").Trim()
                End Get
            End Property

            ''' <summary>
            ''' Writes Items into a new archive at Filename (an existing file there is replaced).
            ''' Throws InvalidOperationException when there is nothing to compress.
            ''' </summary>
            Public Function Compress() As ArchiveResult
                If _items.Count = 0 Then Throw New InvalidOperationException("There are no items to compress.")
                If System.IO.File.Exists(Filename) Then System.IO.File.Delete(Filename)

                Dim arguments As New System.Text.StringBuilder("a -y")
                arguments.Append(If(Archiver = ArchiveTypes.Zip, " -tzip", " -t7z"))
                arguments.Append(" -mx=" & CompressionLevel.ToString())
                arguments.Append(If(MultiThreaded, " -mmt=on", " -mmt=off"))
                ' Solid blocks exist in 7z archives only; 7-Zip rejects the switch for zip.
                If Archiver = ArchiveTypes.SevenZip Then arguments.Append(If(SolidArchive, " -ms=on", " -ms=off"))
                arguments.Append(" " & Quote(Filename))
                For Each item In _items
                    arguments.Append(" " & Quote(item))
                Next

                Dim exitCode As Integer = Run(arguments.ToString())
                Return New ArchiveResult(exitCode = 0, ExitCodeMessage(exitCode))
            End Function

            ''' <summary>
            ''' Extracts Filename into DecompressionDestination; the archive's type is detected.
            ''' </summary>
            Public Function Decompress() As Boolean
                Dim command As String = If(ExtractionMethod = ExtractionType.SingleItem, "e", "x")
                Return Run(command & " -y -o" & Quote(DecompressionDestination) & " " & Quote(Filename)) = 0
            End Function

            Private Shared Function Quote(value As String) As String
                Return ControlChars.Quote & value & ControlChars.Quote
            End Function

            Private Function Run(arguments As String) As Integer
                Try
                    Dim info As New ProcessStartInfo(_archiverExe, arguments) With {
                        .UseShellExecute = False, .CreateNoWindow = True,
                        .RedirectStandardOutput = True, .RedirectStandardError = True}
                    Using p As Process = Process.Start(info)
                        Dim errorOutput = p.StandardError.ReadToEndAsync()
                        Dim output As String = p.StandardOutput.ReadToEnd()
                        p.WaitForExit()
                        _outputStandard = output & errorOutput.Result
                        Return p.ExitCode
                    End Using
                Catch ex As Exception
                    _outputStandard = ex.Message
                    Return -1
                End Try
            End Function

            ' 7-Zip's documented exit codes.
            Private Function ExitCodeMessage(exitCode As Integer) As String
                Select Case exitCode
                    Case 0 : Return ""
                    Case 1 : Return "Warning: some files could not be archived."
                    Case 2 : Return "Fatal error."
                    Case 7 : Return "Command line error."
                    Case 8 : Return "Not enough memory for the operation."
                    Case 255 : Return "The operation was stopped."
                    Case -1 : Return "The archiver could not be started: " & _outputStandard
                    Case Else : Return "The archiver ended with code " & exitCode.ToString() & "."
                End Select
            End Function

            ''' <summary>
            ''' The outcome of Compress; it can be tested directly in an If.
            ''' </summary>
            Public Class ArchiveResult

                Private ReadOnly _successful As Boolean
                Private ReadOnly _message As String

                Friend Sub New(successful As Boolean, message As String)
                    _successful = successful
                    _message = message
                End Sub

                Public ReadOnly Property Successful As Boolean
                    Get
                        Return _successful
                    End Get
                End Property

                Public ReadOnly Property Message As String
                    Get
                        Return _message
                    End Get
                End Property

                Public Shared Operator IsTrue(result As ArchiveResult) As Boolean
                    Return result IsNot Nothing AndAlso result._successful
                End Operator

                Public Shared Operator IsFalse(result As ArchiveResult) As Boolean
                    Return result Is Nothing OrElse Not result._successful
                End Operator

            End Class

        End Class

#End Region

#Region "Serializer"

        ''' <summary>
        ''' JSON files through Newtonsoft.Json, so the classes' Json attributes apply.
        ''' </summary>
        Public NotInheritable Class Serializer

            Private Sub New()
            End Sub

            Public Enum SerializerOptions
                None
                ''' <summary>Writes indented JSON.</summary>
                JsonFormatEnabled
                ''' <summary>Asked for by callers of a generated serializer; Json.NET reads and writes as with None.</summary>
                Source_Generator
            End Enum

            ''' <summary>
            ''' Reads a T from the file; Nothing when the file does not exist.
            ''' </summary>
            Public Shared Function LoadJson(Of T)(fileName As String, Optional options As SerializerOptions = SerializerOptions.None) As T
                If Not System.IO.File.Exists(fileName) Then Return Nothing
                Return CType(LoadJson(fileName, GetType(T), options), T)
            End Function

            ''' <summary>
            ''' Reads an object of the given type from the file; throws FileNotFoundException when it is missing.
            ''' </summary>
            Public Shared Function LoadJson(fileName As String, type As Type, options As SerializerOptions) As Object
                Return JsonConvert.DeserializeObject(System.IO.File.ReadAllText(fileName), type)
            End Function

            Public Shared Sub SaveJson(value As Object, fileName As String, Optional options As SerializerOptions = SerializerOptions.None)
                Dim formatting As Formatting = If(options = SerializerOptions.JsonFormatEnabled, Formatting.Indented, Formatting.None)
                System.IO.File.WriteAllText(fileName, JsonConvert.SerializeObject(value, formatting))
            End Sub

        End Class

#End Region

#Region "Xml"

        ''' <summary>
        ''' XML files through XmlSerializer (the older settings format).
        ''' </summary>
        Public NotInheritable Class Xml

            Private Sub New()
            End Sub

            ''' <summary>
            ''' Reads a T from the file; Nothing when the file does not exist.
            ''' </summary>
            Public Shared Function Load(Of T)(fileName As String) As T
                If Not System.IO.File.Exists(fileName) Then Return Nothing
                Using stream As New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                    Return CType(New System.Xml.Serialization.XmlSerializer(GetType(T)).Deserialize(stream), T)
                End Using
            End Function

            Public Shared Sub Save(value As Object, fileName As String)
                Using stream As New System.IO.FileStream(fileName, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                    Dim serializer As New System.Xml.Serialization.XmlSerializer(value.GetType())
                    serializer.Serialize(stream, value)
                End Using
            End Sub

        End Class

#End Region

    End Class

End Namespace
