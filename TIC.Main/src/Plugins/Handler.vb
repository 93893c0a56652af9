Imports System.Reflection
Imports System.Text.RegularExpressions
Imports VellaZa.Suite.Core.ExtensionMethods

Namespace Plugins

    ''' <summary>
    ''' Finds the packs in the data folder's Plugins, initialises them and keeps their metadata
    ''' (the packs marked for removal) in Plugins.json.
    ''' </summary>
    Friend Class Handler

        Private Const PACK_FILE_PATTERN As String = "^(Pack|Service|Plugin)\..+\.dll$"

        Friend Shared ReadOnly Property List As New List(Of Container)

        ''' <summary>
        ''' Deletes the pack files that were marked for removal, before they are loaded.
        ''' </summary>
        Friend Shared Sub ClearUninstalled()
            For Each entry In ReadMetadata()
                If entry.IsMarkedForRemoval AndAlso Not String.IsNullOrEmpty(entry.FileName) Then
                    Dim fileName = Global.System.IO.Path.Combine(Common.Locations.Path.ApplicationDataPlugins, entry.FileName)
                    If Global.System.IO.File.Exists(fileName) Then
                        Global.System.IO.File.Delete(fileName)
                        Common.Logging.Add("Removed plugin pack " & entry.FileName & ".")
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Loads every pack DLL of the Plugins folder and makes a Container for each IPack class.
        ''' A second pack with a Guid already loaded is skipped.
        ''' </summary>
        Friend Shared Sub Scan()
            List.Clear()
            If Not Global.System.IO.Directory.Exists(Common.Locations.Path.ApplicationDataPlugins) Then Exit Sub

            For Each fileName In Global.System.IO.Directory.GetFiles(Common.Locations.Path.ApplicationDataPlugins, "*.dll")
                If Not Regex.IsMatch(Global.System.IO.Path.GetFileName(fileName), PACK_FILE_PATTERN, RegexOptions.IgnoreCase) Then Continue For
                Try
                    Dim packAssembly = Assembly.LoadFrom(fileName)
                    For Each type In packAssembly.GetTypes()
                        If type.IsClass AndAlso Not type.IsAbstract AndAlso GetType(IPack).IsAssignableFrom(type) Then
                            Dim pack = DirectCast(Activator.CreateInstance(type), IPack)
                            Dim guid = pack.Information.Guid
                            If List.Exists(Function(c) c.Guid = guid) Then Continue For
                            List.Add(New Container With {.IPack = pack, .Guid = guid, .Version = packAssembly.GetName().Version,
                                                         .FileName = Global.System.IO.Path.GetFileName(fileName)})
                            Common.Logging.Add("Found plugin pack " & pack.Information.Name & " v" & packAssembly.GetName().Version.ToString & ".")
                        End If
                    Next
                Catch ex As Exception
                    Common.Logging.Add("Could not load plugin " & Global.System.IO.Path.GetFileName(fileName) & ": " & ex.Message, Common.Logging.LogEntry.LogEntryType.Error)
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Applies the saved metadata to the loaded packs.
        ''' </summary>
        Friend Shared Sub LoadMetadata()
            For Each entry In ReadMetadata()
                Dim container = List.Find(Function(c) c.Guid = entry.Guid)
                If container IsNot Nothing Then container.IsMarkedForRemoval = entry.IsMarkedForRemoval
            Next
        End Sub

        Friend Shared Sub SaveMetadata()
            SaveAsJson(List, Common.Locations.File.PluginMetadataJson)
        End Sub

        ''' <summary>
        ''' Gives every pack the host object and the settings; the packs register their services.
        ''' </summary>
        Friend Shared Sub Initialise()
            For Each container In List
                Try
                    container.IPack.Initialize(Core.PluginSystem.TIC, Common.Settings.Main)
                Catch ex As Exception
                    Common.Logging.Add("Could not initialise plugin pack " & container.FileName & ": " & ex.Message, Common.Logging.LogEntry.LogEntryType.Error)
                End Try
            Next
        End Sub

        Friend Shared Sub Dispose()
            For Each container In List
                Try
                    container.IPack.Dispose()
                Catch ex As Exception
                End Try
            Next
            List.Clear()
        End Sub

        ''' <summary>
        ''' The registered service with this Guid, or Nothing.
        ''' </summary>
        Friend Shared Function GetServiceByGuid(guid As String) As IService
            Return Core.PluginSystem.TIC.Services.List.Find(Function(s) s.Information.Guid = guid)
        End Function

        ''' <summary>
        ''' Plugins.json, or the legacy Plugins.xml, which is renamed to a backup and saved as JSON.
        ''' </summary>
        Private Shared Function ReadMetadata() As List(Of Container)
            Dim metadata As List(Of Container)
            If Common.Locations.File.PluginMetadataXml.ExistsOnDisk Then
                metadata = VellaZa.Suite.FileSystem.IO.File.Xml.Load(Of List(Of Container))(Common.Locations.File.PluginMetadataXml)
                Common.Locations.File.PluginMetadataXml.RenameOnDisk("Plugins.xml.backup", True)
                If metadata IsNot Nothing Then SaveAsJson(metadata, Common.Locations.File.PluginMetadataJson)
            Else
                metadata = LoadAsJson(Of List(Of Container))(Common.Locations.File.PluginMetadataJson)
            End If
            Return If(metadata, New List(Of Container))
        End Function

    End Class

End Namespace
