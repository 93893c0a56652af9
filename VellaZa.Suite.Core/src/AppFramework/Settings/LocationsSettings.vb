Imports System.Collections.ObjectModel

Namespace AppFramework.Settings

    ''' <summary>
    ''' The App's folders and files, filled by App.SetupPaths, and the clean-ups run at exit.
    ''' </summary>
    Public Class LocationsSettings

        Friend _parent As App

        Public Sub New(app As App)
            _parent = app
        End Sub

        Public ReadOnly Property Path As New PathLocations
        Public ReadOnly Property File As New FileLocations

        ''' <summary>
        ''' Folders and files deleted when the App exits.
        ''' </summary>
        Public ReadOnly Property CleanUps As New Collection(Of CleanUpEntry)

        ''' <summary>
        ''' Whether Initialize writes the folders to the registry (CreateLocationRegistryKeys).
        ''' </summary>
        Public Property SaveLocationsInRegistry As Boolean

        ''' <summary>
        ''' Writes the main folders and files under HKEY_CURRENT_USER\Software\(application name)\Locations.
        ''' </summary>
        Public Sub CreateLocationRegistryKeys()
            ' CreateSubKey opens the key if it exists, or creates it with any missing parents, and
            ' SetValue overwrites earlier values. For example, NameAppPath "Editor" gives
            ' HKEY_CURRENT_USER\Software\Editor\Locations. Using closes the key even if a write
            ' throws.
            Using key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\" & _parent.Settings.Application.NameAppPath & "\Locations")
                ' All five values are written as strings. RegistryKey.SetValue throws
                ' ArgumentNullException for a Nothing value, so the paths must already be filled
                ' before this runs. The other folders, such as Themes, Languages and Tools, are
                ' not written here.
                key.SetValue("Application", Path.Application)
                key.SetValue("ApplicationData", Path.ApplicationData)
                key.SetValue("Plugins", Path.Plugins)
                key.SetValue("Updates", Path.Updates)
                ' This is the same file that AppSettings.Save writes and AppSettings.Load reads.
                key.SetValue("Settings", File.Settings)
            End Using
        End Sub

        ''' <summary>
        ''' The fields are Friend and the properties only have getters. Code in this assembly fills
        ''' the folders, and callers outside it can only read them.
        ''' </summary>
        Public Class PathLocations
            ''' <summary>
            ''' Each field is Nothing until it is set, so every getter below returns Nothing until
            ''' then.
            ''' </summary>
            Friend _application, _applicationData, _pgo, _plugins, _pluginSettings, _updates, _updatesTemp, _themes, _languages, _tools As String

            Public ReadOnly Property Application As String
                Get
                    Return _application
                End Get
            End Property
            Public ReadOnly Property ApplicationData As String
                Get
                    Return _applicationData
                End Get
            End Property
            ''' <summary>
            ''' This is the folder for profile-guided optimisation data. FileLocations.PGO holds the
            ''' file name inside it.
            ''' </summary>
            Public ReadOnly Property PGO As String
                Get
                    Return _pgo
                End Get
            End Property
            Public ReadOnly Property Plugins As String
                Get
                    Return _plugins
                End Get
            End Property
            Public ReadOnly Property PluginSettings As String
                Get
                    Return _pluginSettings
                End Get
            End Property
            Public ReadOnly Property Updates As String
                Get
                    Return _updates
                End Get
            End Property
            Public ReadOnly Property UpdatesTemp As String
                Get
                    Return _updatesTemp
                End Get
            End Property
            Public ReadOnly Property Themes As String
                Get
                    Return _themes
                End Get
            End Property
            Public ReadOnly Property Languages As String
                Get
                    Return _languages
                End Get
            End Property
            Public ReadOnly Property Tools As String
                Get
                    Return _tools
                End Get
            End Property

            ''' <summary>
            ''' Folders searched for assemblies that the App's AssemblyResolve handler is asked for.
            ''' </summary>
            Public ReadOnly Property AssemblyResolves As New List(Of String)

            ''' <summary>
            ''' The caller's own folders (name, path), created by Run.
            ''' </summary>
            Public ReadOnly Property Custom As New Dictionary(Of String, String)
        End Class

        ''' <summary>
        ''' This uses the same read-only pattern as PathLocations. PGO is the only member a caller
        ''' can set directly.
        ''' </summary>
        Public Class FileLocations
            ''' <summary>
            ''' These fields also start as Nothing and are set only from within this assembly.
            ''' </summary>
            Friend _portable, _lock, _application, _settings, _system, _statistics, _license, _plugins, _log, _restarting, _archiver As String

            ''' <summary>
            ''' A file of this name beside the program turns portable mode on.
            ''' </summary>
            Public ReadOnly Property Portable As String
                Get
                    Return _portable
                End Get
            End Property
            Public ReadOnly Property Application As String
                Get
                    Return _application
                End Get
            End Property
            ''' <summary>
            ''' This is the custom settings file, the one used by the App's serializer (XML or
            ''' JSON).
            ''' </summary>
            Public ReadOnly Property Settings As String
                Get
                    Return _settings
                End Get
            End Property
            Public ReadOnly Property System As String
                Get
                    Return _system
                End Get
            End Property
            Public ReadOnly Property Statistics As String
                Get
                    Return _statistics
                End Get
            End Property
            Public ReadOnly Property Plugins As String
                Get
                    Return _plugins
                End Get
            End Property
            Public ReadOnly Property Log As String
                Get
                    Return _log
                End Get
            End Property
            ''' <summary>
            ''' Tools\7z.exe beside the program; Nothing when it is not there.
            ''' </summary>
            Public ReadOnly Property Archiver As String
                Get
                    Return _archiver
                End Get
            End Property

            ''' <summary>
            ''' The profile-guided optimisation profile's file name, inside Path.PGO.
            ''' </summary>
            Public Property PGO As String
        End Class

        ''' <summary>
        ''' An entry pairs a kind with a path. Both are fixed by the constructor and held in Friend
        ''' fields with no public getters. Outside callers only create entries and add them to
        ''' CleanUps.
        ''' </summary>
        Public Class CleanUpEntry
            Friend _type As CleanUpEntryTypes
            Friend _path As String

            ''' <summary>
            ''' No check is made here. The path is stored exactly as it is given, and Nothing is
            ''' stored too.
            ''' </summary>
            Public Sub New(type As CleanUpEntryTypes, path As String)
                _type = type
                _path = path
            End Sub

            ''' <summary>
            ''' This tells whether the path names a folder or a single file.
            ''' </summary>
            Public Enum CleanUpEntryTypes
                Directory
                File
            End Enum
        End Class

    End Class

End Namespace
