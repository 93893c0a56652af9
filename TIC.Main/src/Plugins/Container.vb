Imports Newtonsoft.Json

Namespace Plugins

    ''' <summary>
    ''' One loaded pack: the pack object, its Guid and the version of the assembly it came from.
    ''' Guid, FileName and IsMarkedForRemoval are the metadata kept in Plugins.json.
    ''' </summary>
    Public Class Container
        <JsonIgnore(), Xml.Serialization.XmlIgnore()>
        Public Property IPack As IPack
        Public Property Guid As String
        <JsonIgnore(), Xml.Serialization.XmlIgnore()>
        Public Property Version As Version
        ''' <summary>
        ''' The pack's DLL in the Plugins folder.
        ''' </summary>
        Public Property FileName As String
        ''' <summary>
        ''' The pack's DLL is deleted at the next start.
        ''' </summary>
        Public Property IsMarkedForRemoval As Boolean
    End Class

End Namespace
