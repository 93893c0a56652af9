Imports System.IO
Imports System.Xml.Serialization
Imports Newtonsoft.Json
Imports VellaZa.Suite.FileSystem
Imports FS = VellaZa.Suite.FileSystem.IO

''' <summary>
''' VellaZa.Suite.FileSystem: JSON and XML files, 7-Zip archives (through Debian's 7z),
''' folder copy and move, file searches and file names. Each test works in its own temporary folder.
''' </summary>
Public Class FileSystemTests
    Implements IDisposable

    ''' <summary>
    ''' Shaped like the program's settings classes: defaults, a list, a nested object, ignored members.
    ''' </summary>
    Public Class SampleSettings
        ''' <summary>
        ''' The default differs from the saved "Saved", so a load that dropped Name would show up.
        ''' </summary>
        Public Property Name As String = "Default"
        Public Property Count As Integer
        ''' <summary>
        ''' Folders and Window start created, so Sample can fill them in place. Together they
        ''' exercise a list and a nested object in both serializers.
        ''' </summary>
        Public Property Folders As New List(Of String)
        Public Property Window As New SampleMetric
        ''' <summary>
        ''' Marked to be skipped by both JSON and XML. Sample gives it a value, and AssertSample
        ''' expects Nothing after the load, so it was neither written nor read.
        ''' </summary>
        <JsonIgnore(), XmlIgnore()>
        Public Property Transient As String
    End Class

    Public Class SampleMetric
        Public Property Left As Integer
        Public Property Top As Integer
    End Class

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own uniquely named folder.
    ''' The constructor creates it and Dispose removes it.
    ''' </summary>
    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "fs-tests-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_root)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A recursive delete clears everything the test left, including archives and restored
        ' folders.
        If Directory.Exists(_root) Then Directory.Delete(_root, True)
    End Sub

    ''' <summary>
    ''' Takes a path relative to the test folder, creates any missing parent folders, writes the
    ''' content and returns the full path.
    ''' </summary>
    Private Function MakeFile(relativePath As String, Optional content As String = "data") As String
        Dim fileName As String = Path.Combine(_root, relativePath)
        Directory.CreateDirectory(Path.GetDirectoryName(fileName))
        File.WriteAllText(fileName, content)
        Return fileName
    End Function

    Private Shared Function Sample() As SampleSettings
        Dim settings As New SampleSettings With {.Name = "Saved", .Count = 3, .Transient = "not kept"}
        settings.Folders.Add("C:\Pictures")
        ' One Windows-style and one Unix-style path; both must come back unchanged and in order.
        settings.Folders.Add("/home/user/Pictures")
        settings.Window.Left = 10
        settings.Window.Top = 20
        Return settings
    End Function

    Private Shared Sub AssertSample(loaded As SampleSettings)
        Assert.Equal("Saved", loaded.Name)
        Assert.Equal(3, loaded.Count)
        Assert.Equal({"C:\Pictures", "/home/user/Pictures"}, loaded.Folders)
        Assert.Equal(10, loaded.Window.Left)
        Assert.Equal(20, loaded.Window.Top)
        Assert.Null(loaded.Transient)
    End Sub

    <Fact>
    Public Sub Json_RoundTripsSettingsAndLeavesIgnoredMembersOut()
        Dim fileName As String = Path.Combine(_root, "Settings.json")
        ' The default save is checked to be compact (no line feed) and to leave the ignored member
        ' out.
        Sample().SaveAsJson(fileName)

        Dim text As String = File.ReadAllText(fileName)
        Assert.DoesNotContain("not kept", text)
        Assert.DoesNotContain(vbLf, text)
        AssertSample(FS.File.Serializer.LoadJson(Of SampleSettings)(fileName))
    End Sub

    <Fact>
    Public Sub Json_FormatEnabledIndentsAndTypedLoadReadsIt()
        Dim fileName As String = Path.Combine(_root, "Plugins.jso")
        ' JsonFormatEnabled indents the output, so the file contains line feeds.
        FS.File.Serializer.SaveJson(Sample(), fileName, FS.File.Serializer.SerializerOptions.JsonFormatEnabled)

        Assert.Contains(vbLf, File.ReadAllText(fileName))
        ' The overload that takes a Type returns Object, hence the DirectCast.
        AssertSample(DirectCast(FS.File.Serializer.LoadJson(fileName, GetType(SampleSettings), FS.File.Serializer.SerializerOptions.None), SampleSettings))
    End Sub

    <Fact>
    Public Sub Json_MissingFileGivesNothingGenericButThrowsForTypedLoad()
        Dim fileName As String = Path.Combine(_root, "missing.json")
        ' The generic load returns Nothing for a missing file, while the Type overload below
        ' throws FileNotFoundException for the same file.
        Assert.Null(FS.File.Serializer.LoadJson(Of SampleSettings)(fileName, FS.File.Serializer.SerializerOptions.Source_Generator))
        Assert.Throws(Of FileNotFoundException)(Function() FS.File.Serializer.LoadJson(fileName, GetType(SampleSettings), FS.File.Serializer.SerializerOptions.None))
    End Sub

    <Fact>
    Public Sub Xml_RoundTripsSettingsAndMissingFileGivesNothing()
        Dim fileName As String = Path.Combine(_root, "Settings.xml")
        FS.File.Xml.Save(Sample(), fileName)

        Assert.DoesNotContain("not kept", File.ReadAllText(fileName))
        AssertSample(FS.File.Xml.Load(Of SampleSettings)(fileName))
        ' As with the generic JSON load, a missing XML file gives Nothing rather than an
        ' exception.
        Assert.Null(FS.File.Xml.Load(Of SampleSettings)(Path.Combine(_root, "missing.xml")))
    End Sub

    ' As the backup dialog tests Compress's result: directly in an If.
    Private Shared Function TestsTrue(result As FS.File.Archive.ArchiveResult) As Boolean
        ' "If result" compiles only because ArchiveResult converts to Boolean, so this checks that
        ' the conversion agrees with Successful.
        If result Then Return True
        Return False
    End Function

    <Theory>
    <InlineData(FS.File.Archive.ArchiveTypes.SevenZip)>
    <InlineData(FS.File.Archive.ArchiveTypes.Zip)>
    Public Sub Archive_CompressesAFolderAndAFileThenExtractsThem(type As FS.File.Archive.ArchiveTypes)
        ' Two files under a folder, one of them in a subfolder, plus a separate file. The folder
        ' and the file go into the archive as two items.
        MakeFile("data/Plugins/Pack.Baseline.dll", "pack")
        MakeFile("data/Plugins/Sub/Readme.txt", "readme")
        Dim settingsFile As String = MakeFile("data/Settings.json", "{}")
        Dim archiveFile As String = Path.Combine(_root, "Backup.afb")

        ' The constructor takes the archiver program to run. Both archive types use the same .afb
        ' name and the same options.
        Dim backup As New FS.File.Archive("7z") With {.Filename = archiveFile, .Archiver = type, .CompressionLevel = 0, .MultiThreaded = True, .SolidArchive = True}
        backup.Items.Add(Path.Combine(_root, "data", "Plugins"))
        backup.Items.Add(settingsFile)
        Dim result = backup.Compress()
        ' On failure the assertion message shows the result's message and the archiver's own
        ' output.
        Assert.True(result.Successful, result.Message & " " & backup.OutputStandardAsLine)
        Assert.True(TestsTrue(result))

        Dim restoreFolder As String = Path.Combine(_root, "restored")
        ' The restore side knows only the archive and where to put it; nothing is said about the
        ' format.
        Dim restore As New FS.File.Archive("7z") With {.Filename = archiveFile, .DecompressionDestination = restoreFolder}
        Assert.True(restore.Decompress(), restore.OutputStandard)
        ' The folder item comes back under its own name with its subfolders, and the file item
        ' lands at the top. Each item is stored relative to its parent folder, not by its full
        ' path.
        Assert.Equal("pack", File.ReadAllText(Path.Combine(restoreFolder, "Plugins", "Pack.Baseline.dll")))
        Assert.Equal("readme", File.ReadAllText(Path.Combine(restoreFolder, "Plugins", "Sub", "Readme.txt")))
        Assert.Equal("{}", File.ReadAllText(Path.Combine(restoreFolder, "Settings.json")))
    End Sub

    <Fact>
    Public Sub Archive_SingleItemExtractionLeavesTheFoldersOut()
        MakeFile("update/Icons/Set/a.png", "a")
        Dim archiveFile As String = Path.Combine(_root, "icons.t7z")
        Dim pack As New FS.File.Archive("7z") With {.Filename = archiveFile}
        pack.Items.Add(Path.Combine(_root, "update", "Icons"))
        Assert.True(pack.Compress().Successful, pack.OutputStandard)

        Dim destination As String = Path.Combine(_root, "flat")
        Dim unpack As New FS.File.Archive("7z") With {.Filename = archiveFile, .DecompressionDestination = destination,
            .ExtractionMethod = FS.File.Archive.ExtractionType.SingleItem}
        Assert.True(unpack.Decompress(), unpack.OutputStandard)
        Assert.True(File.Exists(Path.Combine(destination, "a.png")))
    End Sub

    <Fact>
    Public Sub Archive_FailuresAreReported()
        ' No items: thrown, as the backup dialog expects.
        Assert.Throws(Of InvalidOperationException)(Function() New FS.File.Archive("7z") With {.Filename = Path.Combine(_root, "empty.7z")}.Compress())

        ' An archive path below a file, where no folder can be made.
        Dim item As String = MakeFile("x.txt")
        ' The archive would sit inside x.txt, which is a file, so its folder cannot be made.
        ' Compress reports this through an unsuccessful result with a message rather than by
        ' throwing.
        Dim backup As New FS.File.Archive("7z") With {.Filename = Path.Combine(item, "b.7z")}
        backup.Items.Add(item)
        Dim result = backup.Compress()
        Assert.False(result.Successful)
        Assert.False(TestsTrue(result))
        Assert.NotEmpty(result.Message)

        ' A missing archive, and an archiver that is not there.
        Dim restore As New FS.File.Archive("7z") With {.Filename = Path.Combine(_root, "missing.afb"), .DecompressionDestination = Path.Combine(_root, "out")}
        ' A missing archive makes Decompress return False and leaves the archiver's output to
        ' explain why.
        Assert.False(restore.Decompress())
        Assert.NotEmpty(restore.OutputStandardAsLine)
        ' An archiver path that does not exist also gives False and no exception.
        Dim noArchiver As New FS.File.Archive(Path.Combine(_root, "Tools", "7z.exe")) With {.Filename = Path.Combine(_root, "x.7z"), .DecompressionDestination = _root}
        Assert.False(noArchiver.Decompress())
    End Sub

    <Fact>
    Public Sub Directory_CopyCopiesSubfoldersAndReportsFailedItems()
        MakeFile("src/a.txt", "a")
        Dim blocked As String = MakeFile("src/sub/b.txt", "b")
        Dim destination As String = Path.Combine(_root, "dst")
        ' A folder where the file would go makes that one file fail.
        Directory.CreateDirectory(Path.Combine(destination, "sub", "b.txt"))

        Dim failed As String = ""
        ' Copy returns False when any file fails. It appends each failed source path plus
        ' vbNewLine to the ByRef string and still copies the other files.
        Assert.False(FS.Directory.Copy(Path.Combine(_root, "src"), destination, failed))
        Assert.Equal(blocked & vbNewLine, failed)
        Assert.Equal("a", File.ReadAllText(Path.Combine(destination, "a.txt")))

        Directory.Delete(Path.Combine(destination, "sub", "b.txt"))
        failed = ""
        ' a.txt is already in the destination from the first run, yet the second copy succeeds and
        ' leaves the failure text empty.
        Assert.True(FS.Directory.Copy(Path.Combine(_root, "src"), destination, failed))
        Assert.Equal("", failed)
        Assert.Equal("b", File.ReadAllText(Path.Combine(destination, "sub", "b.txt")))
        ' A missing source gives False, and Nothing is accepted for the failure text.
        Assert.False(FS.Directory.Copy(Path.Combine(_root, "missing"), destination, Nothing))
    End Sub

    <Fact>
    Public Sub Directory_MoveRemovesTheSourceOnlyWhenEverythingMoved()
        MakeFile("src/a.txt", "a")
        Dim blocked As String = MakeFile("src/sub/b.txt", "b")
        ' The old a.txt in the destination is replaced by the moved "a".
        MakeFile("dst/a.txt", "old")
        Dim destination As String = Path.Combine(_root, "dst")
        Directory.CreateDirectory(Path.Combine(destination, "sub", "b.txt"))

        ' The failure text may start as Nothing; Move appends to it as Copy does.
        Dim failed As String = Nothing
        Assert.False(FS.Directory.Move(Path.Combine(_root, "src"), destination, failed))
        Assert.Equal(blocked & vbNewLine, failed)
        Assert.Equal("a", File.ReadAllText(Path.Combine(destination, "a.txt")))
        ' Because one file failed, the source file that could not move is left in place.
        Assert.True(File.Exists(blocked))

        Directory.Delete(Path.Combine(destination, "sub", "b.txt"))
        ' Once every file moves, the source folder itself is removed.
        Assert.True(FS.Directory.Move(Path.Combine(_root, "src"), destination, Nothing))
        Assert.False(Directory.Exists(Path.Combine(_root, "src")))
        Assert.Equal("b", File.ReadAllText(Path.Combine(destination, "sub", "b.txt")))
    End Sub

    <Fact>
    Public Sub Directory_GetFilesMatchesFileNamesAcrossSubfolders()
        ' Only the file name is matched: c.png.txt does not end in .png, and a folder named png
        ' does not make readme.txt match.
        Dim top As String = MakeFile("icons/a.png")
        Dim nested As String = MakeFile("icons/set/B.PNG")
        MakeFile("icons/set/c.png.txt")
        MakeFile("icons/png/readme.txt")
        Dim folder As String = Path.Combine(_root, "icons")

        ' B.PNG is found, so the pattern is matched without regard to case.
        Dim all = FS.Directory.GetFiles(folder, New FS.Directory.SearchOptions("\.png$", SearchOption.AllDirectories))
        Assert.Equal(FS.Directory.FileItems.Errors.OK, all.LastError)
        Assert.Equal({top, nested}, all.Items.Select(Function(i) i.PathAndFilename).OrderBy(Function(p) p))
        ' Ordinal order puts "B.PNG" before "a.png" because upper-case letters have lower codes.
        Assert.Equal({"B.PNG", "a.png"}, all.Items.Select(Function(i) i.FileName).OrderBy(Function(p) p, StringComparer.Ordinal))

        ' With TopDirectoryOnly the nested B.PNG is left out.
        Dim topOnly = FS.Directory.GetFiles(folder, New FS.Directory.SearchOptions("\.png$", SearchOption.TopDirectoryOnly))
        Assert.Equal({top}, topOnly.Items.Select(Function(i) i.PathAndFilename))

        ' A missing folder gives DirectoryNotFound and an empty list rather than an exception.
        Dim missing = FS.Directory.GetFiles(Path.Combine(_root, "none"), New FS.Directory.SearchOptions(".", SearchOption.AllDirectories))
        Assert.Equal(FS.Directory.FileItems.Errors.DirectoryNotFound, missing.LastError)
        Assert.Empty(missing.Items)
    End Sub

    <Fact>
    Public Sub Directory_GetFilesFastSearchesDownToTheGivenDepth()
        MakeFile("updates/a.afu")
        MakeFile("updates/one/b.afu")
        MakeFile("updates/one/two/c.afu")
        MakeFile("updates/d.txt")
        Dim folder As String = Path.Combine(_root, "updates")

        ' Depth 0 searches only the folder itself; depth 1 adds one level (a.afu and b.afu) but
        ' not c.afu two levels down. d.txt never matches "*.afu".
        Assert.Equal({"a.afu"}, FS.Directory.GetFilesFast(folder, "*.afu", 0).Items.Select(Function(i) i.FileName))
        Assert.Equal(2, FS.Directory.GetFilesFast(folder, "*.afu", 1).Items.Count)
        Assert.Equal(FS.Directory.FileItems.Errors.DirectoryNotFound, FS.Directory.GetFilesFast(Path.Combine(_root, "none"), "*.afu", 0).LastError)
    End Sub

    <Fact>
    Public Sub File_MakeFilesystemLegalRemovesCharactersWindowsForbids()
        ' With False, the characters < > : " | ? * / \ and the tab are removed, while spaces, dots
        ' and braces stay. So "<a>b:c"|? *d/e\.f" becomes "abc de.f".
        Assert.Equal("{6F1A}abc de.f", FS.File.MakeFilesystemLegal("{6F1A}<a>b:c""|? *d/e\.f" & vbTab, False))
        ' With True, both path separators survive and only the forbidden "*" goes.
        Assert.Equal("dir\sub/name", FS.File.MakeFilesystemLegal("dir\sub/na*me", True))
    End Sub

    <Fact>
    Public Sub File_FormattedFilesizeUsesTheLargestFittingUnit()
        ' Below 1024 the size stays in bytes. 1024 gives "1 KB", 1572864 (1.5 × 1048576) gives 1.5
        ' MB written with the current culture's decimal separator, and 3 × 1024³ gives "3 GB".
        Assert.Equal("512 bytes", FS.File.FormattedFilesize(512))
        Assert.Equal("1 KB", FS.File.FormattedFilesize(1024))
        Assert.Equal((1.5).ToString("0.##") & " MB", FS.File.FormattedFilesize(1572864))
        Assert.Equal("3 GB", FS.File.FormattedFilesize(3L * 1024 * 1024 * 1024))
    End Sub

    <Fact>
    Public Sub File_RenameOverwritesOnlyWhenAsked()
        ' Rename takes a bare new name, which lands in the same folder as the file.
        Dim legacy As String = MakeFile("Settings.xml", "new")
        Dim backup As String = MakeFile("Settings.xml.backup", "old")

        ' The target exists and overwrite is False, so Rename returns False and the target keeps
        ' "old".
        Assert.False(FS.File.Rename(legacy, "Settings.xml.backup", False))
        Assert.Equal("old", File.ReadAllText(backup))
        ' With overwrite True the target is replaced and the source file no longer exists.
        Assert.True(FS.File.Rename(legacy, "Settings.xml.backup", True))
        Assert.Equal("new", File.ReadAllText(backup))
        Assert.False(File.Exists(legacy))
    End Sub

End Class
