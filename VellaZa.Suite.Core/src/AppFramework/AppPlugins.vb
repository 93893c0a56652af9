#Region "Imports"
Imports VellaZa.Suite.Core.AppFramework.Plugins
Imports VellaZa.Suite.Core.AppFramework.Updates
Imports VellaZa.Suite.Core.ExtensionMethodsStringEmpty
Imports VellaZa.Suite.Core.Cryptography
Imports VellaZa.Suite.FileSystem.IO.File
Imports VellaZa.Suite.FileSystem.IO
Imports VellaZa.Suite.Core.AppFramework.Settings
Imports VellaZa.Suite.Core.ExtensionMethods

Imports System.ComponentModel
Imports Newtonsoft.Json
Imports System.Reflection
Imports System.Runtime.Serialization

#End Region

Namespace AppFramework

    ''' <summary>
    ''' Manages <see cref="Plugin"/> objects.
    ''' </summary>
    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
    <JsonObjectAttribute(MemberSerialization:=MemberSerialization.OptIn)>
    Public NotInheritable Class AppPlugins


        ''' <summary>
        ''' Host application this manager works for. It is set only by the constructor that takes an
        ''' App, and Load does not set it on the object it deserializes. Save, ScanPlugins, the
        ''' update methods and the settings methods all dereference it.
        ''' </summary>
        Protected Friend _parent As App

        Private _signature As String = ""

        ''' <summary>
        ''' Backing store for every discovered plugin. ScanPlugins clears and refills it, and List
        ''' exposes it read-only.
        ''' </summary>
        Protected Friend _list As New List(Of Plugin)

#Region "Constructors"

        ''' <summary>
        ''' Initializes a new instance of the <see cref="T:VellaZa.Suite.Core.AppFramework.AppPlugins" /> class.
        ''' </summary>
        ''' <param name="app">The One App host object references can be passed to the IPlugin interface.</param>
        Public Sub New(app As App)
            _parent = app
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="T:VellaZa.Suite.Core.AppFramework.AppPlugins" /> class.
        ''' </summary>
        Public Sub New()
        End Sub

#End Region

        ''' <summary>
        ''' Excluded from XML, JSON and data-contract serialization, so the host object is never
        ''' written into the plugins file.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore>
        <JsonIgnoreAttribute>
        <IgnoreDataMember>
        Friend ReadOnly Property Parent As App
            Get
                Return _parent
            End Get
        End Property

        ''' <summary>
        ''' Under the opt-in JSON contract only List carries JsonProperty, so this value is not part
        ''' of the JSON output. DefaultValue("") matches the field's starting value.
        ''' </summary>
        <Category("Behavior")>
        <Browsable(True)>
        <Description("")>
        <DefaultValue("")>
        Public Property Signature As String
            Get
                Return _signature
            End Get
            Set(value As String)
                _signature = value
            End Set
        End Property

        ''' <summary>
        ''' Gets a read-only collection of <see cref="Plugin"/> objects.
        ''' </summary>
        <Category("Behavior")>
        <Browsable(True)>
        <Description("")>
        <JsonPropertyAttribute>
        Public ReadOnly Property List() As ObjectModel.ReadOnlyCollection(Of Plugin)
            Get
                ' A new wrapper is built on each call. It wraps _list rather than copying it, so
                ' it reflects later scans, and callers cannot add or remove entries through it.
                Return New ObjectModel.ReadOnlyCollection(Of Plugin)(_list)
            End Get
        End Property

#Region "Methods"

        Friend Shared Function Load(appInstance As App, fileName As String) As AppPlugins
            ' With plugins disabled nothing is read, and the caller receives Nothing instead of an
            ' empty manager.
            Select Case appInstance._settings.Application.EnablePlugins
                Case Settings.ApplicationSettings.PluginModes.None
                    Return Nothing
            End Select
            ' The host's serializer choice picks the file format, so a file written by Save must
            ' be read back with the same setting.
            Select Case appInstance.Serializer
                Case App.Serializers.MicrosoftXml
                    Return Xml.Load(Of AppPlugins)(fileName)
                Case App.Serializers.Json
                    Return Serializer.LoadJson(Of AppPlugins)(fileName, Serializer.SerializerOptions.None)
                Case Else
                    Throw New ArgumentException("The serializer parameter is not of a supported type.", "serializer")
            End Select
        End Function

        Friend Sub Save()
            ' The NeverSaveAnything check comes first, so even an empty list deletes nothing in
            ' that mode.
            If _parent.NeverSaveAnything Then Exit Sub
            ' An empty list removes the plugins file instead of writing an empty one. This happens
            ' before the mode check, so it also applies when plugins are disabled.
            If List.Count = 0 Then
                Utility.File.Delete(_parent.Locations.File.Plugins)
                Exit Sub
            End If

            Select Case _parent._settings.Application.EnablePlugins
                Case Settings.ApplicationSettings.PluginModes.None
                    Exit Sub
            End Select
            ' JSON is written with formatting enabled while Load reads it with no options. Both
            ' use the same file location.
            Select Case _parent.Serializer
                Case App.Serializers.MicrosoftXml
                    Xml.Save(Me, _parent.Locations.File.Plugins)
                Case App.Serializers.Json
                    Serializer.SaveJson(Me, _parent.Locations.File.Plugins, Serializer.SerializerOptions.JsonFormatEnabled)
                Case Else
                    Throw New ArgumentException("The serializer parameter is not of a supported type.", "serializer")
            End Select
        End Sub

        Public Overloads Function Initialize(plugin As Plugin) As PluginInitializationResults
            ' The result is returned without being stored; callers such as the overloads below and
            ' ScanPlugins assign it to the plugin's _initializationResult. The last argument is
            ' always Nothing here.
            Return plugin.IPlugin.Initialize(_parent, _parent.PluginHost, plugin, plugin._settings, Nothing)
        End Function

        ''' <summary>
        ''' Initializes every listed plugin whose GUID is not in ignoreGuids and whose last result
        ''' is not OK. With no arguments, every such plugin is tried. Matching is an exact,
        ''' case-sensitive string comparison.
        ''' </summary>
        Public Overloads Sub Initialize(ParamArray ignoreGuids() As String)
            Dim found As Boolean
            For Each item As Plugin In _list
                found = False
                For Each ignoreGuid As String In ignoreGuids
                    If ignoreGuid = item.Guid Then
                        found = True : Exit For
                    End If
                Next
                If Not found Then
                    ' Plugins already at OK are skipped, so calling this twice does not initialize
                    ' a plugin twice, while a failed one is retried.
                    If item.InitializationResult <> PluginInitializationResults.OK Then
                        item._initializationResult = Initialize(item)
                        _parent.Logging.Add(item.Name & " initialised " & item._initializationResult.ToString & ".", Logging.Levels.Verbose, "Plugins")
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Initializes a plugin if it hasn't already been initialized.
        ''' </summary>
        Public Overloads Sub InitializeByGuid(ParamArray guids() As String)
            ' Counterpart of the previous overload. Only plugins whose GUID appears in guids are
            ' considered, again by exact string match, and only if their result is not already OK.
            For Each item As Plugin In _list
                Dim found As Boolean = False
                For Each guidValue As String In guids
                    If guidValue = item.Guid Then
                        found = True : Exit For
                    End If
                Next
                If found AndAlso item.InitializationResult <> PluginInitializationResults.OK Then
                    item._initializationResult = Initialize(item)
                    _parent.Logging.Add(item.Name & " initialised " & item._initializationResult.ToString & ".", Logging.Levels.Verbose, "Plugins")
                End If
            Next
        End Sub

        ''' <summary>
        ''' Matches by reference identity (Is), so it finds the entry only for the exact instance
        ''' ScanPlugins created. It returns Nothing when nothing matches.
        ''' </summary>
        Public Function GetPluginByIPlugin(iplugin As IPlugin) As Plugin
            For Each item As Plugin In _list
                If item.IPlugin Is iplugin Then Return item
            Next
            Return Nothing
        End Function

        Friend Sub ScanPlugins()
            ' Cleared first, so a rescan never keeps entries from an earlier scan, and every early
            ' exit below leaves the list empty.
            _list.Clear()

            If _parent._settings.Application.EnablePlugins = Settings.ApplicationSettings.PluginModes.None Then Exit Sub
            ' A missing Plugins directory is logged and marked as a startup error, and the list
            ' stays empty.
            If Not Utility.Directory.Exists(_parent.Locations.Path.Plugins) Then _parent.Logging.Add("Plugin support is set to " & _parent._settings.Application.EnablePlugins.ToString & " but the Plugins directory does not exist.", Logging.Levels.Verbose, "Plugins") : _parent.Logging._hasStartupErrors = True : Exit Sub

            Dim files As Directory.FileItems
            Try
                ' Files are searched recursively and must match the pattern. For example,
                ' "Plugin.Reader.dll" or "Pack.Tools.dll" qualifies, while "Reader.dll" does not.
                files = Directory.GetFiles(_parent.Locations.Path.Plugins, New Directory.SearchOptions("^(Pack|Plugin|Method|Modifier)\..+\.dll$", IO.SearchOption.AllDirectories))
            Catch ex As Exception
                _parent.Logging.Add("Error scanning Plugins directory: " & ex.Message, Logging.Levels.Warning, "Plugins") : _parent.Logging._hasStartupErrors = True : Exit Sub
            End Try

            ' An existing but empty folder is also flagged as a startup error.
            If files.Items.Count = 0 Then _parent.Logging.Add("Plugin support is set to " & _parent._settings.Application.EnablePlugins.ToString & ", Plugins directory exists but is empty.", Logging.Levels.Verbose, "Plugins") : _parent.Logging._hasStartupErrors = True : Exit Sub

            Dim assemblies As New List(Of Assembly)
            For Each fileItem As Directory.FileItems.FileItem In files.Items
                ' Names that match the pattern but contain "XmlSerializers.dll", such as
                ' "Plugin.Reader.XmlSerializers.dll", are never loaded. A file that fails to load
                ' is logged and the scan continues with the rest.
                If Not fileItem.FileName.Contains("XmlSerializers.dll") Then
                    Try
                        assemblies.Add(Assembly.LoadFile(fileItem.PathAndFilename))
                    Catch ex As Exception
                        _parent.Logging.Add("Error loading plugin (" & fileItem.FileName & "): " & ex.Message, Logging.Levels.Fatal, "Plugins") : _parent.Logging._hasStartupErrors = True
                    End Try
                End If
            Next
            ' When no assembly loaded, the list stays empty and no "Found plugins" entry is
            ' logged.
            If assemblies.Count = 0 Then Exit Sub

            Dim types As New List(Of Type)
            For Each pluginAssembly As Assembly In assemblies
                Try
                    ' When GetTypes throws, no type from that assembly is added. For a
                    ' ReflectionTypeLoadException, only the first loader exception message is
                    ' logged.
                    types.AddRange(pluginAssembly.GetTypes)
                Catch ex As ReflectionTypeLoadException
                    If ex.LoaderExceptions.Length > 0 Then
                        _parent.Logging.Add("Error getting types from assembly (" & IO.Path.GetFileName(pluginAssembly.Location) & "): " & ex.LoaderExceptions(0).Message, Logging.Levels.Fatal, "Plugins")
                    Else
                        _parent.Logging.Add("Error getting types from assembly (" & IO.Path.GetFileName(pluginAssembly.Location) & "). LoaderExceptions is empty, so no further information is available.", Logging.Levels.Fatal, "Plugins")
                    End If
                    _parent.Logging._hasStartupErrors = True
                Catch ex As Exception
                    ' Other exceptions are logged, but this branch does not set the startup-error
                    ' flag.
                    _parent.Logging.Add("Error getting types from assembly (" & IO.Path.GetFileName(pluginAssembly.Location) & "). General error: " & ex.Message, Logging.Levels.Fatal, "Plugins")
                End Try
            Next

            Dim countAvailable As Integer
            Dim logStr As String = "Found plugins: "
            For Each classtype As Type In types
                ' GetInterfaces includes inherited interfaces, so a class qualifies when it or a
                ' base type implements IPlugin.
                Dim ifaces As New List(Of Type)(classtype.GetInterfaces())
                If ifaces.Count = 0 Then Continue For
                If Not ifaces.Contains(GetType(IPlugin)) Then Continue For
                ' Passing True also finds a PluginAttribute declared on a base class. When several
                ' are returned, only the first is used.
                Dim attributes As Object() = classtype.GetCustomAttributes(GetType(PluginAttribute), True)
                If attributes Is Nothing OrElse attributes.Length = 0 Then
                    _parent.AddLogEntryIfEnabled("Compatible plugin found, but PluginAttribute was missing.", Logging.Levels.Warning, "Plugin")
                    _parent.Logging._hasStartupErrors = True : Continue For
                End If

                ' The module's file name is appended once per plugin type, before the duplicate
                ' and instantiation checks. It can therefore appear more than once for an assembly
                ' holding several plugins.
                logStr += IO.Path.GetFileName(classtype.Module.FullyQualifiedName) & ", "

                Dim foundAttribute As PluginAttribute = DirectCast(attributes(0), PluginAttribute)
                Dim newPlugin As New Plugin(foundAttribute, classtype.Module.FullyQualifiedName)
                ' GetPluginByGuid compares case-insensitively, so two plugins whose GUIDs differ
                ' only in letter case also collide.
                Dim existingPlugin As Plugin = GetPluginByGuid(newPlugin.Guid)
                If existingPlugin IsNot Nothing Then
                    _parent.Logging._hasStartupErrors = True
                    _parent.Logging.Add("The " & newPlugin.Name & " plugin uses a Guid that is already being used by the " & existingPlugin.Name & " plugin. Guid is: " & newPlugin.Guid, Logging.Levels.Warning, "Plugins")
                    ' The exception ends the whole scan. Plugins already added stay in _list, and
                    ' the remaining types are not examined.
                    Throw New ArgumentException("The " & newPlugin.Name & " plugin uses a Guid that is already being used by the " & existingPlugin.Name & " plugin. Guid is: " & newPlugin.Guid, "Guid")
                End If
                ' Counted before instantiation, so a plugin whose construction fails still counts
                ' toward the log line but is never added to the list.
                countAvailable += 1
                newPlugin._category = foundAttribute.Category
                newPlugin._settingsType = foundAttribute.SettingsType

                ' Only these three modes create an object. In any other non-None mode the plugin
                ' is listed with its attribute metadata alone, and its IPlugin is never assigned.
                If _parent._settings.Application.EnablePlugins = Settings.ApplicationSettings.PluginModes.ScanInstantiate OrElse _parent._settings.Application.EnablePlugins = Settings.ApplicationSettings.PluginModes.ScanInstantiateInitialize OrElse _parent._settings.Application.EnablePlugins = Settings.ApplicationSettings.PluginModes.ScanInstantiateInitializeNoSettings Then
                    Try
                        newPlugin._iplugin = DirectCast(Activator.CreateInstance(classtype), IPlugin)
                    Catch ex As Exception
                        _parent.Logging.Add("Error instantiating plugin " & newPlugin.Name & " (" & IO.Path.GetFileName(newPlugin.Path) & "): " & ex.Message, Logging.Levels.Fatal, "Plugins") : _parent.Logging._hasStartupErrors = True
                    End Try
                    ' A plugin that could not be constructed is left out of _list entirely.
                    If newPlugin._iplugin Is Nothing Then Continue For

                    If newPlugin._settingsType IsNot Nothing Then
                        ' In the NoSettings mode no file is read and _settingsFilename is not
                        ' assigned, so the plugin starts with a fresh settings object below.
                        If Not _parent._settings.Application.EnablePlugins = Settings.ApplicationSettings.PluginModes.ScanInstantiateInitializeNoSettings Then
                            ' The settings file is named after the plugin's GUID inside the
                            ' PluginSettings folder; a GUID g gives PluginSettings\g.xml.
                            newPlugin._settingsFilename = IO.Path.Combine(_parent.Locations.Path.PluginSettings, newPlugin.Guid) & ".xml"
                            Try
                                newPlugin._settings = Serializer.LoadJson(newPlugin._settingsFilename, newPlugin._settingsType, Serializer.SerializerOptions.None)
                            Catch ex As IO.FileNotFoundException
                                _parent.Logging._hasStartupErrors = True
                            Catch ex As Exception
                                _parent.Logging.Add("Error loading settings for plugin " & newPlugin.Name & ": " & ex.Message, Logging.Levels.Warning, "Plugins") : _parent.Logging._hasStartupErrors = True
                                ' The filename is cleared so the unreadable file is no longer
                                ' recorded as this plugin's settings file. The plugin then gets
                                ' default settings below.
                                newPlugin._settingsFilename = ""
                            End Try
                        End If

                        ' Covers a missing file, a failed load and the NoSettings mode.
                        ' Activator.CreateInstance needs the settings type to have a parameterless
                        ' constructor.
                        If newPlugin._settings Is Nothing Then
                            newPlugin._settings = Activator.CreateInstance(newPlugin._settingsType)
                        End If
                    End If
                    ' Only this mode initializes during the scan.
                    ' ScanInstantiateInitializeNoSettings instantiates but leaves initialization
                    ' to the Initialize overloads.
                    If _parent._settings.Application.EnablePlugins = Settings.ApplicationSettings.PluginModes.ScanInstantiateInitialize Then
                        newPlugin._initializationResult = Initialize(newPlugin)
                    End If
                End If
                _list.Add(newPlugin)
            Next
            ' After two plugins the text is "Found plugins: Plugin.A.dll, Pack.B.dll, ", and
            ' TrimEnd removes the trailing comma and space. With none found it ends in "-none-".
            If countAvailable = 0 Then logStr += "-none-"
            _parent.AddLogEntryIfEnabled(logStr.TrimEnd(","c, " "c), Logging.Levels.Debug, "Plugins")
        End Sub

        Friend Function GetPluginByGuid(pluginGuid As String) As Plugin
            ' The search value is lowered with the invariant culture and each stored GUID is
            ' lowered too, so "ABC" and "abc" match.
            pluginGuid = pluginGuid.ToLower(Globalization.CultureInfo.InvariantCulture)
            ' Searches the list held by the parent's Plugins object rather than reading this
            ' instance's field directly.
            For Each item As Plugin In _parent.Plugins._list
                If item.Guid.ToLower = pluginGuid Then Return item
            Next
            Return Nothing
        End Function

        Friend Sub UpdatePlugins()
            If _parent.NeverSaveAnything Then Exit Sub

            ' Every package is unpacked with the archiver, so with no archiver location set no
            ' update is attempted.
            If _parent.Locations.File._archiver.IsEmpty Then Exit Sub

            ' Only *.afu files directly listed in the updates folder are treated as update
            ' packages.
            Dim updateItems As Directory.FileItems = Directory.GetFilesFast(_parent.Locations.Path._updates, "*.afu", 0)
            If updateItems.LastError <> Directory.FileItems.Errors.OK Then
                _parent.AddLogEntryIfEnabled("Error checking for updates within the Updates path: " & updateItems.LastError.ToString, Logging.Levels.Warning, "Plugins") : Exit Sub
            End If
            If updateItems.Items.Count = 0 Then Exit Sub

            _parent.AddLogEntryIfEnabled()
            _parent.AddLogEntryIfEnabled("Found " & updateItems.Items.Count.ToString & " update(s).", Logging.Levels.Information, "Plugins")

            ' If the temporary folder cannot be created, no update is tried and all packages stay
            ' in place.
            If Not Directory.Create(_parent.Locations.Path.UpdatesTemp) Then Exit Sub
            For Each update As Directory.FileItems.FileItem In updateItems.Items
                ' A package is deleted only when it installed fully. A failed one stays in the
                ' updates folder and is found again on the next call.
                If UpdatePlugin(update) Then Delete(update.PathAndFilename)
            Next
            ' Removed once all packages are processed. UpdatePlugin already empties it after each
            ' package, so every package unpacks into an empty folder.
            Directory.Delete(_parent.Locations.Path.UpdatesTemp)
            _parent.AddLogEntryIfEnabled()

        End Sub

        Friend Function UpdatePlugin(item As Directory.FileItems.FileItem) As Boolean
            ' The package is unpacked into UpdatesTemp, where InstallPlugin expects the info file
            ' and the payload files.
            Dim unpacker As Archive = New Archive(_parent.Locations.File.Archiver) With {.Filename = item.PathAndFilename, .DecompressionDestination = _parent.Locations.Path.UpdatesTemp}

            _parent.AddLogEntryIfEnabled("Installing plugin " & IO.Path.Combine({item.FileName}) & " ...", Logging.Levels.Information, "Plugins")
            Dim result As Boolean = unpacker.Decompress()

            ' InstallPlugin runs only when decompression succeeded. Either failure returns False,
            ' so the caller keeps the package.
            If result AndAlso InstallPlugin() Then
                _parent.AddLogEntryIfEnabled("    Plugin installation was successful.", Logging.Levels.Information, "Plugins")
            Else
                _parent.AddLogEntryIfEnabled("    Error installing plugin.", Logging.Levels.Warning, "Plugins")
                result = False
            End If

            ' Runs whatever the outcome, so files from one package never mix with the next.
            Directory.DeleteFiles(_parent.Locations.Path.UpdatesTemp)

            Return result
        End Function

        Friend Sub NotifyOfShutdown()
            For Each item In _list
                ' Each listed plugin is told in list order, with the host passed as the sender.
                item.IPlugin.ShuttingDown(_parent, EventArgs.Empty)
            Next
        End Sub

        Friend Sub SavePluginsSettings()
            If _parent.NeverSaveAnything Then Exit Sub
            ' Each plugin goes through SavePluginSettings, which makes its own checks.
            For Each item In _list
                SavePluginSettings(item)
            Next
        End Sub

        Friend Sub SavePluginSettings(p As Plugin)
            ' Skips plugins with no settings object or with an empty settings filename, such as
            ' those scanned in NoSettings mode.
            If _parent.NeverSaveAnything OrElse p._settings Is Nothing OrElse p.SettingsFilename.IsEmpty Then Exit Sub
            Try
                ' A FileNotFoundException is swallowed; any other exception reaches the caller.
                Serializer.SaveJson(p._settings, p._settingsFilename, Serializer.SerializerOptions.None)
            Catch ex As IO.FileNotFoundException

            End Try
        End Sub

        Friend Function InstallPlugin() As Boolean
            If _parent.NeverSaveAnything Then Return False
            ' The package description is read from a fixed file name at the root of UpdatesTemp.
            ' Without it, the package is not installable.
            Dim infoPath As String = IO.Path.Combine(_parent.Locations.Path.UpdatesTemp, "!AFDB.JSO")
            If Not Exists(infoPath) Then Return False
            Dim db As Database = Updates.Database.Load(infoPath)

            ' A package may demand a minimum host version, compared with the entry assembly's
            ' version. For example, a minimum of 2.1 refuses a host at 2.0.5. With no minimum,
            ' this check passes.
            If db.AppMinimumVersion IsNot Nothing AndAlso Assembly.GetEntryAssembly().GetName().Version < db.AppMinimumVersion Then
                Parent.AddLogEntryIfEnabled("The """ & db.Name & """ update requires at least v" & db.AppMinimumVersion.ToString & " of " & Parent.Settings.Application.Name & ".", Logging.Levels.Warning, "Plugin")
                Return False
            End If

            ' Writeable paths are checked first, then checksums, and both finish before any file
            ' is copied. A refused package therefore changes nothing except the folders
            ' ArePathsWriteable creates.
            If Not ArePathsWriteable(db) Then
                Parent.AddLogEntryIfEnabled("Plugin installation has been aborted.", Logging.Levels.Fatal, "Plugin") : Return False
            End If
            If Not AreChecksumsOk(db) Then Return False

            Dim result As Boolean = True : Dim destination As String
            For Each updateFile As Updates.File In db.Files
                ' Entries that are disabled or lack a name or destination are ignored.
                If Not updateFile.Enabled OrElse updateFile.Name.IsEmpty OrElse updateFile.Destination.IsEmpty Then Continue For

                ' Destination may hold several targets separated by "|". For example,
                ' "%PATH_APP%\x.dll|%PATH_PLUGINS%\x.dll" installs x.dll in both places.
                For Each dest In updateFile.Destination.Split("|"c)
                    destination = InjectDestCodes(dest)

                    If Not updateFile.Extract Then
                        ' With RequiresPrevious, the entry only updates an existing file. It is
                        ' skipped for any destination where no file exists yet.
                        If updateFile.RequiresPrevious AndAlso Not Exists(destination) Then Continue For

                        ' Copied, as one file may go to several destinations; UpdatesTemp is emptied afterwards.
                        If Not Copy(IO.Path.Combine(_parent.Locations.Path.UpdatesTemp, updateFile.Name), destination) Then
                            _parent.AddLogEntryIfEnabled("Error copying """ & updateFile.Name & """ to " & destination & ".", Logging.Levels.Fatal, "Plugin") : result = False
                        End If
                    Else
                        ' Extract entries are archives unpacked into the folder containing the
                        ' destination. RequiresPrevious is not checked for them.
                        Dim unpacker As New Archive(Parent.Locations.File.Archiver) With {.Filename = IO.Path.Combine(_parent.Locations.Path.UpdatesTemp, updateFile.Name), .DecompressionDestination = IO.Path.GetDirectoryName(destination)}
                        ' A failure sets result to False but the loops continue, so the remaining
                        ' files are still installed.
                        If Not unpacker.Decompress Then
                            _parent.AddLogEntryIfEnabled("Error decompressing """ & updateFile.Name & """: " & unpacker.OutputStandard, Logging.Levels.Fatal, "Plugin") : result = False
                        End If

                    End If
                Next
            Next

            ' The info file is deleted only after every copy and extraction succeeded.
            If result Then Delete(infoPath)

            Return result
        End Function

        Private Function AreChecksumsOk(db As Database) As Boolean
            If _parent.NeverSaveAnything Then Return False
            Dim counter As Integer
            For Each item In db.Files
                ' Entries without a checksum are not verified.
                If Not item.Enabled OrElse item.FileCrc.IsEmpty Then Continue For
                ' The SHA-256 of the unpacked file is compared with FileCrc as an exact string.
                ' The stored value must therefore use the same text form, including letter case,
                ' that Hashing.Sha256Hash returns.
                Dim crc As String = Hashing.Sha256Hash(IO.Path.Combine(_parent.Locations.Path.UpdatesTemp, item.Name))

                If item.FileCrc <> crc Then
                    ' Mismatches are counted rather than returned at once, so every corrupt file
                    ' is logged before the abort.
                    _parent.AddLogEntryIfEnabled("Update item """ & item.Name & """ failed checksum. Expected: " & item.FileCrc & ", but instead got " & crc & ".", Logging.Levels.Warning, "Plugin") : counter += 1
                End If
            Next

            If counter > 0 Then _parent.AddLogEntryIfEnabled(counter.ToString & " update item(s) appear to be corrupt. Installation of the " & db.Name & " update has been aborted.", Logging.Levels.Fatal, "Plugin")
            Return counter = 0
        End Function

        Private Function ArePathsWriteable(db As Database) As Boolean
            If _parent.NeverSaveAnything Then Return False
            Dim directoryPath As String
            For Each updateFile In db.Files
                If Not updateFile.Enabled OrElse updateFile.Destination.IsEmpty Then Continue For
                For Each dest In updateFile.Destination.Split("|")
                    directoryPath = IO.Path.GetDirectoryName(InjectDestCodes(dest))
                    ' The folder is created before the test, so destinations that do not exist yet
                    ' can be checked. Created folders remain even if installation is later
                    ' refused.
                    Directory.Create(directoryPath)
                    'Is the path writable?
                    If Not Directory.IsWritable(directoryPath, _parent.Settings.Application.Name) Then
                        ' The first unwritable folder ends the check with False.
                        Parent.AddLogEntryIfEnabled("Error during plugin installation. The '""" & directoryPath & """' path wasn't writeable.", Logging.Levels.Fatal, "Plugin") : Return False
                    End If
                Next
            Next
            Return True
        End Function

        Private Function InjectDestCodes(dest As String) As String
            ' Each group of replacements runs only when its prefix occurs. Tokens match
            ' case-sensitively, and unknown ones such as "%PATH_OTHER%" stay literal. For example,
            ' "%PATH_PLUGINS%\Plugin.X.dll" becomes the Plugins folder followed by
            ' "\Plugin.X.dll".
            If dest.Contains("%PATH_") Then
                dest = dest.Replace("%PATH_APP%", _parent.Locations.Path.Application)
                dest = dest.Replace("%PATH_APPDATA%", _parent.Locations.Path.ApplicationData)
                dest = dest.Replace("%PATH_UPDATES%", _parent.Locations.Path.Updates)
                dest = dest.Replace("%PATH_PLUGINS%", _parent.Locations.Path.Plugins)
                dest = dest.Replace("%PATH_THEMES%", _parent.Locations.Path.Themes)
                dest = dest.Replace("%PATH_TOOLS%", _parent.Locations.Path.Tools)
                dest = dest.Replace("%PATH_PGO%", _parent.Locations.Path.PGO)
            End If
            If dest.Contains("%FILE_") Then
                dest = dest.Replace("%FILE_APP%", _parent.Locations.File.Application)
                dest = dest.Replace("%FILE_ARCHIVER%", _parent.Locations.File.Archiver)
                dest = dest.Replace("%FILE_LOG%", _parent.Locations.File.Log)
                dest = dest.Replace("%FILE_PLUGINS%", _parent.Locations.File.Plugins)
                dest = dest.Replace("%FILE_SETTINGS%", _parent.Locations.File.Settings)
                dest = dest.Replace("%FILE_SYSTEM%", _parent.Locations.File.System)
            End If
            If dest.Contains("%WIN_") Then
                ' These tokens map to system special folders through Environment.GetFolderPath,
                ' resolved for the current user when the package is installed.
                dest = dest.Replace("%WIN_SYSTEM%", Environment.GetFolderPath(Environment.SpecialFolder.System))
                dest = dest.Replace("%WIN_STARTUP%", Environment.GetFolderPath(Environment.SpecialFolder.Startup))
                dest = dest.Replace("%WIN_WINDOWS%", Environment.GetFolderPath(Environment.SpecialFolder.Windows))
                dest = dest.Replace("%WIN_APPDATA%", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData))
                dest = dest.Replace("%WIN_DESKTOP%", Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))
                dest = dest.Replace("%WIN_MYDOCS%", Environment.GetFolderPath(Environment.SpecialFolder.Personal))
                dest = dest.Replace("%WIN_MYVIDEOS%", Environment.GetFolderPath(Environment.SpecialFolder.MyVideos))
                dest = dest.Replace("%WIN_PROGRAMFILES%", Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles))
                dest = dest.Replace("%WIN_STARTMENU%", Environment.GetFolderPath(Environment.SpecialFolder.StartMenu))
                dest = dest.Replace("%WIN_USERPROFILE%", Environment.GetFolderPath(Environment.SpecialFolder.UserProfile))
            End If
            Return dest
        End Function

#End Region

    End Class

End Namespace
