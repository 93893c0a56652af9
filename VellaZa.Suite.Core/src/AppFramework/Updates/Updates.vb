Imports Newtonsoft.Json

Namespace AppFramework.Updates

    ''' <summary>
    ''' A plugin update's manifest (!AFDB.JSO inside an .afu archive), in JSON.
    ''' </summary>
    Public Class Database

        Public Property Name As String = ""
        <JsonConverter(GetType(Converters.VersionConverter))>
        Public Property AppMinimumVersion As Version
        Public Property Files As New List(Of File)

        Public Shared Function Load(fileName As String) As Database
            Return JsonConvert.DeserializeObject(Of Database)(System.IO.File.ReadAllText(fileName))
        End Function

    End Class

    ''' <summary>
    ''' A file of an update: moved to Destination, or with Extract unpacked into its folder.
    ''' Destination may use %PATH_x%, %FILE_x% and %WIN_x% codes. FileCrc is its SHA-256 in hex.
    ''' </summary>
    Public Class File
        Public Property Name As String = ""
        Public Property Destination As String = ""
        Public Property Enabled As Boolean = True
        Public Property Extract As Boolean
        Public Property RequiresPrevious As Boolean
        Public Property FileCrc As String = ""
    End Class

End Namespace
