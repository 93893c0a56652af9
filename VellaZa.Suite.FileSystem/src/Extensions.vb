''' <summary>
''' Instance form of <see cref="IO.File.Serializer.SaveJson"/>.
''' </summary>
Public Module SerializerExtensions

    <Extension()>
    Public Sub SaveAsJson(Of T)(value As T, fileName As String, Optional options As IO.File.Serializer.SerializerOptions = IO.File.Serializer.SerializerOptions.None)
        ' Forwards to SaveJson unchanged; with the default None the JSON is written unindented.
        IO.File.Serializer.SaveJson(value, fileName, options)
    End Sub

End Module
