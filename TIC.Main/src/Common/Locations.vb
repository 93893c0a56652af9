Imports VellaZa.Suite.FileSystem.IO
Imports VellaZa.Suite.Core.ExtensionMethods

Namespace Common

  ''' <summary>
  ''' Provides information about locations, both on disk and on the web, used by the application.
  ''' </summary>
  Friend Class Locations

    Friend Const PluginConfigurationExtension As String = "cfg"
    Friend Const PluginUpdateExtension As String = "t7z"

#Region "Folders"

    ''' <summary>
    ''' Contains folder locations, both on disk and on the web.
    ''' </summary>
    Friend Class Path
      ''' <summary>
      ''' Absolute path to where application files are stored. Generally C:\Program Files\TheImageCollector\
      ''' </summary>
      ''' <value>A string representing the path to where application files are stored.</value>
      ''' <returns>A string representing the path to where application files are stored.</returns>
      Friend Shared Property Application As String = Windows.Forms.Application.StartupPath

      ''' <summary>
      ''' Absolute path to the directory where application data is stored on disk. For example, settings files and plugin configuration files are located here. Also depends on what release of Windows the application is being run on.
      ''' </summary>
      ''' <value>A string representing the absolute path to the directory where application data is stored on disk. For example, settings files and plugin configuration files are located here. Also depends on what release of Windows the application is being run on. </value>
      ''' <returns>A string representing the absolute path to the directory where application data is stored on disk. For example, settings files and plugin configuration files are located here. Also depends on what release of Windows the application is being run on. </returns>
      Friend Shared Property ApplicationData As String
      ''' <summary>
      ''' Absolute path to the directory where application icons are stored on disk so they can be loaded by the application.
      ''' </summary>
      ''' <value>A string representing the absolute path to the directory where application icons are stored on disk so they can be loaded by the application.</value>
      ''' <returns>A string representing the absolute path to the directory where application icons are stored on disk so they can be loaded by the application.</returns>
      Friend Shared Property ApplicationDataIcons As String
      ''' <summary>
      ''' Absolute path to the directory where plugins are stored on disk so they can be loaded by the application.
      ''' </summary>
      ''' <value>A string representing the absolute path to the directory where plugins are stored on disk so they can be loaded by the application.</value>
      ''' <returns>A string representing the absolute path to the directory where plugins are stored on disk so they can be loaded by the application.</returns>
      Friend Shared Property ApplicationDataPlugins As String
      ''' <summary>
      ''' Absolute path to the directory where documentation is stored on disk so it can be read by the user.
      ''' </summary>
      ''' <value>A string representing the absolute path to the directory where documentation is stored on disk so it can be read by the user.</value>
      ''' <returns>A string representing the absolute path to the directory where documentation is stored on disk so it can be read by the user.</returns>
      Friend Shared Property ApplicationDataDocumentation As String

      ''' <summary>
      ''' Absolute path to the directory where the application's icons are stored on disk when seeding a clean disk install.
      ''' </summary>
      ''' <value>A string representing the absolute path to the directory where the application's icons are stored on disk when seeding a clean disk install.</value>
      ''' <returns>A string representing the absolute path to the directory where the application's icons are stored on disk when seeding a clean disk install.</returns>
      Friend Shared Property ApplicationIcons As String = IO.Path.Combine(Application, "Icons")
      ''' <summary>
      ''' Absolute path to the directory where the application's plugins are stored on disk when seeding a clean disk install.
      ''' </summary>
      ''' <value>A string representing the absolute path to the directory where the application's plugins are stored on disk when seeding a clean disk install.</value>
      ''' <returns>A string representing the absolute path to the directory where the application's plugins are stored on disk when seeding a clean disk install.</returns>
      Friend Shared Property ApplicationPlugins As String = IO.Path.Combine(Application, "Plugins")
      ''' <summary>
      ''' Absolute path to the directory where the application's documentation is stored on disk.
      ''' </summary>
      ''' <value>A string representing the absolute path to the directory where the application documentation is stored on disk.</value>
      ''' <returns>A string representing the absolute path to the directory where the application documentation is stored on disk.</returns>
      Friend Shared Property ApplicationDocumentation As String = IO.Path.Combine(Application, "Documentation")

      ''' <summary>
      ''' Absolute path to where auto-updater files are stored. Equivalent to the Updates folder within the ApplicationData path: %AppData%\Updates\
      ''' </summary>
      ''' <value>A string representing the path to where auto-updater files are stored.</value>
      ''' <returns>A string representing the path to where auto-updater files are stored.</returns>
      Friend Shared Property ApplicationUpdates As String

      ''' <summary>
      ''' Absolute path to where software utilised by TIC is located on disk.
      ''' </summary>
      ''' <value>A string representing the absolute path to where software utilised by TIC is located on disk</value>
      ''' <returns>A string representing the absolute path to where software utilised by TIC is located on disk.</returns>
      Friend Shared Property Tools As String = IO.Path.Combine(Application, "Tools")
      ''' <summary>
      ''' Absolute path to the directory which is used to store temporary files that require disk to function. For example, files that are extracted in order to copy them so they can be enumerated.
      ''' </summary>
      ''' <value>A string representing the absolute path to the directory which is used to store temporary files that require disk to function. </value>
      ''' <returns>A string representing the absolute path to the directory which is used to store temporary files that require disk to function.</returns>
      Friend Shared Property TemporaryDownloads As String

      Friend Shared Property PGO As String

      ''' <summary>
      ''' Absolute path to the directory which is used to store data when TIC is in portable mode. PortableFile contains its exact path.
      ''' </summary>
      ''' <value>A string representing the absolute path to the directory which is used to store data when TIC is in portable mode. PortableFile contains its exact path.</value>
      ''' <returns>A string representing the absolute path to the directory which is used to store data when TIC is in portable mode. PortableFile contains its exact path.</returns>
      Friend Shared Property PortableDirectory As String = IO.Path.Combine(Application, "Settings")
    End Class

#End Region


#Region "Files"

    ''' <summary>
    ''' Contains file locations, both on disk and on the web.
    ''' </summary>
    Friend Class File
      ''' <summary>
      ''' Absolute path to the file that signifies whether TIC launches in portable mode.
      ''' </summary>
      ''' <value>A string representing the absolute path to the file that signifies whether TIC launches in portable mode.</value>
      ''' <returns>A string representing the absolute path to the file that signifies whether TIC launches in portable mode.</returns>
      ''' <remarks>Portable mode enabled if the file exists.</remarks>
      Friend Shared Property PortableFile As String = IO.Path.Combine(Path.Application, "portable_mode.txt")

      ''' <summary>
      ''' Absolute path to the file that stores application settings in XML format.
      ''' </summary>
      ''' <value>A string representing the absolute path to the file that stores application settings in XML format.</value>
      ''' <returns>A string representing the absolute path to the file that stores application settings in XML format.</returns>
      Friend Shared Property SettingsXml As String
      ''' <summary>
      ''' Absolute path to the file that stores application settings in JSON format.
      ''' </summary>
      ''' <value>A string representing the absolute path to the file that stores application settings in JSON format.</value>
      ''' <returns>A string representing the absolute path to the file that stores application settings in JSON format.</returns>
      Friend Shared Property SettingsJson As String
      ''' <summary>
      ''' Absolute path to the file that stores the list of categories in XML format.
      ''' </summary>
      ''' <value>A string representing the absolute path to the file that stores the list of categories in XML format.</value>
      ''' <returns>A string representing the absolute path to the file that stores the list of categories in XML format.</returns>
      Friend Shared Property CategoriesXml As String
      ''' <summary>
      ''' Absolute path to the file that stores the list of categories in JSON format.
      ''' </summary>
      ''' <value>A string representing the absolute path to the file that stores the list of categories in JSON format.</value>
      ''' <returns>A string representing the absolute path to the file that stores the list of categories in JSON format.</returns>
      Friend Shared Property CategoriesJson As String
      ''' <summary>
      ''' Absolute path to the file that stores a list of plugins in XML format.
      ''' </summary>
      ''' <value>A string representing the absolute path to the file that stores a list of plugins in XML format.</value>
      ''' <returns>A string representing the absolute path to the file that stores a list of plugins in XML format.</returns>
      Friend Shared Property PluginMetadataXml As String
      ''' <summary>
      ''' Absolute path to the file that stores a list of plugins in JSON format.
      ''' </summary>
      ''' <value>A string representing the absolute path to the file that stores a list of plugins in JSON format.</value>
      ''' <returns>A string representing the absolute path to the file that stores a list of plugins in JSON format.</returns>
      Friend Shared Property PluginMetadataJson As String

      ''' <summary>
      ''' Absolute path to the file that stores update information if an update is available.
      ''' </summary>
      ''' <value>A string representing the absolute path to the file that stores update information if an update is available.</value>
      ''' <returns>A string representing the absolute path to the file that stores update information if an update is available.</returns>
      Friend Shared Property UpdateInformation As String

      ''' <summary>
      ''' Absolute path to the log file.
      ''' </summary>
      ''' <value>A string representing the path to the log file.</value>
      ''' <returns>A string representing the path to the log file.</returns>
      Friend Shared Property Log As String

      Friend Shared Property Documentation As String
      Friend Shared Property DocumentationVersion As String
      Friend Shared Property ChangeLog As String


      Friend Const PGO_Default As String = "Default.pgo"
    End Class

#End Region


#Region "Tools"

    ''' <summary>
    ''' Contains tools, both on disk and on the web.
    ''' </summary>
    Friend Class Tools
      ''' <summary>
      ''' Absolute path to the location of 7-Zip's command line interface archiver, which TIC uses as its archival format.
      ''' </summary>
      ''' <value>A string that represents the absolute path to 7-Zip's command line interface archiver, which TIC uses as its archival format.</value>
      ''' <returns>A string that represents the absolute path to 7-Zip's command line interface archiver, which TIC uses as its archival format.</returns>
      Friend Shared Property Archiver As String = IO.Path.Combine(Path.Tools, "7z.exe")

    End Class


#End Region

#Region "Web Addresses"

    ''' <summary>
    ''' Contains web locations.
    ''' </summary>
    Friend Class Web
      ''' <summary>
      ''' The root location of the application's website.
      ''' </summary>
      Friend Const Application As String = "http://tic.ixvemex.example/"
      Friend Const ApplicationPurchase As String = "http://tic.ixvemex.example/premium.php"
      Friend Const ApplicationAccount As String = "http://tic.ixvemex.example/account/"

      Friend Const Forum As String = "http://software.ixvemex.example/?id=theimagecollector&view=forum"
      Friend Const Wiki As String = "http://software.ixvemex.example/?id=theimagecollector&view=wiki"

      Friend Const Author As String = "http://www.ixvemex.example/"
      Friend Const AuthorTwitter As String = "http://twitter.com/ixvemex"

      Friend Const Software As String = "http://software.ixvemex.example/"

      Friend Const UpdateInformation As String = Software + "downloads/updates/TheImageCollector/information.jso"
      Friend Const UpdatePath As String = Software + "downloads/updates/TheImageCollector/"

      Friend Const ExceptionSubmission As String = "http://pique.ixvemex.example/submit.php"

      Friend Const DotNetFramework As String = "http://www.microsoft.com/en-us/download/details.aspx?id=42643"
    End Class

#End Region

    Friend Shared Sub CheckPortableMode()
      PortableMode = VellaZa.Suite.FileSystem.IO.File.Exists(File.PortableFile)
      If Not PortableMode Then
        Path.ApplicationData = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "TheImageCollector")
        Path.TemporaryDownloads = IO.Path.Combine(IO.Path.GetTempPath, "TIC")
      Else
        Path.ApplicationData = IO.Path.Combine(Path.PortableDirectory)
        Path.TemporaryDownloads = IO.Path.Combine(Path.Application, "Temp")
      End If
      Path.ApplicationDataIcons = IO.Path.Combine(Path.ApplicationData, "Icons")
      Path.ApplicationDataPlugins = IO.Path.Combine(Path.ApplicationData, "Plugins")
      Path.ApplicationDataDocumentation = IO.Path.Combine(Path.ApplicationData, "Documentation")
      Path.ApplicationUpdates = IO.Path.Combine(Path.ApplicationData, "Updates")
      Path.PGO = IO.Path.Combine(Path.ApplicationData, "PGO")

      File.SettingsXml = IO.Path.Combine(Path.ApplicationData, "Settings.xml")
      File.SettingsJson = IO.Path.Combine(Path.ApplicationData, "Settings.json")
      File.CategoriesXml = IO.Path.Combine(Path.ApplicationData, "Categories.xml")
      File.CategoriesJson = IO.Path.Combine(Path.ApplicationData, "Categories.json")
      File.PluginMetadataXml = IO.Path.Combine(Path.ApplicationData, "Plugins.xml")
      File.PluginMetadataJson = IO.Path.Combine(Path.ApplicationData, "Plugins.json")
      File.UpdateInformation = IO.Path.Combine(Path.ApplicationData, "Update.xml")
      File.Log = IO.Path.Combine(Path.ApplicationData, "Log.txt")
      File.Documentation = IO.Path.Combine(Path.ApplicationDataDocumentation, "index.html")
      File.DocumentationVersion = IO.Path.Combine(Path.ApplicationDataDocumentation, "version.txt")
      File.ChangeLog = IO.Path.Combine(Path.Application, "Changelog.txt")
    End Sub

    ''' <summary>
    ''' Gets or sets a boolean indicating whether the application is in portable mode.
    ''' </summary>
    ''' <value>A boolean indicating whether the application is in portable mode.</value>
    ''' <returns>A boolean indicating whether the application is in portable mode.</returns>
    ''' <remarks>Portable mode enabled if the file exists.</remarks>
    Friend Shared Property PortableMode As Boolean
    Friend Shared Property TicDrive As String

    ''' <summary>
    ''' Enables portable mode.
    ''' </summary>
    Friend Shared Function EnablePortableMode() As Boolean
      If Not _
        ("The presence of this file instructs The Image Collector to enable|portable mode so that it saves all of its settings to the directory|that it resides in.||Deleting this file will disable portable mode and cause TIC to save|its settings to the active user's profile directory as normal.|"
        ).Replace("|", Environment.NewLine).ToFile(File.PortableFile) Then
        Messages.Portable_CouldNotCreateFile()
        Return False
      End If

      Return True
    End Function

    ''' <summary>
    ''' Disables portable mode.
    ''' </summary>
    Friend Shared Function DisablePortableMode() As Boolean
      If File.PortableFile.ExistsOnDisk Then
        Return File.PortableFile.DeleteFromDisk(False)
      Else
        Return True
      End If
    End Function

    Friend Shared Sub InitialiseApplicationData()
      If Directory.Create(Path.ApplicationData) Then
        Directory.Create(Path.PGO)
      End If
      If Not Directory.Exists(Path.ApplicationDataIcons) Then
        If Not Directory.Copy(Path.ApplicationIcons, Path.ApplicationDataIcons, Nothing) Then
          Directory.Create(Path.ApplicationDataIcons)
        End If
      End If

      If Not Directory.Exists(Path.ApplicationDataPlugins) Then
        Dim failedPluginCopies As String = ""
        If Directory.Exists(Path.ApplicationPlugins) Then
          If Not Directory.Copy(Path.ApplicationPlugins, Path.ApplicationDataPlugins, failedPluginCopies) Then
            Directory.Create(Path.ApplicationDataPlugins)
          End If
        End If
      Else
        Dim pluginFilename As String = IO.Path.Combine(Path.ApplicationDataPlugins, "Pack.Baseline.dll")
        If Not VellaZa.Suite.FileSystem.IO.File.Exists(pluginFilename) Then
          VellaZa.Suite.FileSystem.IO.File.Copy(IO.Path.Combine(Path.ApplicationPlugins, "Pack.Baseline.dll"), pluginFilename, 1048576)
        End If
      End If

      If Not Directory.Exists(Path.ApplicationDataDocumentation) Then
        Directory.Create(Path.ApplicationDataDocumentation)
        Directory.Copy(Path.ApplicationDocumentation, Path.ApplicationDataDocumentation, Nothing)
      End If

      Directory.Create(Path.ApplicationUpdates)
      Directory.Create(Path.TemporaryDownloads)
    End Sub

    ''' <summary>
    ''' Cleans up the filesystem by removing temporary and redundant files.
    ''' </summary>
    Friend Shared Sub Cleanup()
      Directory.Delete(Path.TemporaryDownloads)
      File.UpdateInformation.DeleteFromDisk(False)
    End Sub

    Friend Shared Sub InstallUpdates()
      Dim files As Directory.FileItems = Directory.GetFiles(
        Path.ApplicationUpdates, New Directory.SearchOptions("\.t7z$", IO.SearchOption.AllDirectories))
      If files.Items.Count = 0 Then Exit Sub
      Dim decompressor As New VellaZa.Suite.FileSystem.IO.File.Archive(Tools.Archiver) With {.DecompressionDestination = Path.ApplicationDataPlugins,
                              .ExtractionMethod = VellaZa.Suite.FileSystem.IO.File.Archive.ExtractionType.SingleItem}
      Dim result As String = "The following item(s) has been successfully installed or updated." & vbNewLine
      Dim resultFail As String = "The following item(s) was not successfully installed or updated." & vbNewLine
      Dim count As Integer = 0
      Dim countFail As Integer = 0

      Logging.Add("Found " & files.Items.Count.ToString & " update(s) ready to be installed.")

      For Each update As VellaZa.Suite.FileSystem.IO.Directory.FileItems.FileItem In files.Items
        decompressor.Filename = update.PathAndFilename
        If update.FileName.StartsWith("icons", StringComparison.InvariantCultureIgnoreCase) Then
          decompressor.DecompressionDestination = Path.ApplicationDataIcons
        ElseIf update.FileName.StartsWith("data", StringComparison.InvariantCultureIgnoreCase) Then
          decompressor.DecompressionDestination = Path.ApplicationData
        ElseIf update.FileName.StartsWith("documentation", StringComparison.InvariantCultureIgnoreCase) Then
          decompressor.DecompressionDestination = Path.ApplicationDataDocumentation
        Else
          decompressor.DecompressionDestination = Path.ApplicationDataPlugins
        End If
        If decompressor.Decompress() Then
          Logging.Add("    Installed: " & IO.Path.GetFileNameWithoutExtension(update.FileName))
          result &= vbNewLine & vbTab & IO.Path.GetFileNameWithoutExtension(update.PathAndFilename)
          count += 1
        Else
          Logging.Add("    Failed: " & IO.Path.GetFileNameWithoutExtension(update.FileName))
          resultFail &= vbNewLine & vbTab & IO.Path.GetFileNameWithoutExtension(update.PathAndFilename)
          countFail += 1
        End If
        VellaZa.Suite.FileSystem.IO.File.Delete(update.PathAndFilename)
      Next
      Dim summary As String = ""
      If count > 0 Then summary = result & vbNewLine
      If countFail > 0 Then summary &= resultFail
      MessageBox.Show(summary, "Plugins Installed/Updated", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

  End Class

End Namespace
