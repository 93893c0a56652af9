' Lets the user back up or restore application settings through an external archiver program whose
' path the host supplies in an AppProxyBackupRestore. On load, each location in the proxy becomes
' a checkable list view row, the archiver path is checked, and a default backup file on the
' desktop is proposed. A backup gathers the paths of the checked rows into a File.Archive and
' compresses them on a worker thread. A restore copies the chosen file into the updates folder as
' Restore.afb and offers a restart. Worker threads change the UI only through SetProcessingState
' and SetRestartText, and the caller reads BackupRestoreResult after the form closes.
Imports System.ComponentModel
Imports VellaZa.Suite.FileSystem.IO
Imports Newtonsoft.Json
Imports System.Collections.ObjectModel
Imports System.Threading
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Forms
Public Class BackupRestoreMetroForm

#Region "Proxies"

    ''' <summary>
    ''' Input from the host: the form reads these values and never writes back to them.
    ''' </summary>
    Public Class AppProxyBackupRestore
        ''' <summary>
        ''' Only the archiver path is set here; the other properties keep their empty defaults until
        ''' the host assigns them.
        ''' </summary>
        Public Sub New(archiver As String)
            _archiver = archiver
        End Sub

        Private _applicationName As String = ""
        Public Property ApplicationName() As String
            Get
                Return _applicationName
            End Get
            Set(ByVal value As String)
                _applicationName = value
            End Set
        End Property


        ''' <summary>
        ''' Each location becomes one row in PopulateItems; with none, no row can be checked, so the
        ''' OK button stays disabled. Excluded from XML, data-contract and JSON serialization.
        ''' </summary>
        Private _locations As New Collection(Of LocationBase)
        <Category(""),
        DescriptionAttribute(""),
        DefaultValue(GetType(System.Collections.ObjectModel.Collection(Of LocationBase)), Nothing),
        Browsable(True),
        XmlIgnore, IgnoreDataMember, JsonIgnore> _
        Public Property Locations() As Collection(Of LocationBase)
            Get
                Return _locations
            End Get
            Set(value As Collection(Of LocationBase))
                _locations = value
            End Set
        End Property

        ''' <summary>
        ''' DoPerformRestore joins this folder and "Restore.afb" with Path.Combine; an empty value
        ''' gives the bare relative name Restore.afb.
        ''' </summary>
        Private _locationsPathUpdates As String = ""
        <Category(""),
        DescriptionAttribute(""),
        DefaultValue(""),
        Browsable(True)>
        Public Property LocationsPathUpdates() As String
            Get
                Return _locationsPathUpdates
            End Get
            Set(value As String)
                _locationsPathUpdates = value
            End Set
        End Property

        Private _archiver As String = ""
        Public Property Archiver As String
            Get
                Return _archiver
            End Get
            Set(value As String)
                _archiver = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' One selectable backup entry: Items are the paths archived when its row is checked, IsChecked
    ''' is only the row's initial check state, Group names its list view group and Image becomes its
    ''' row icon.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public MustInherit Class LocationBase

        ''' <summary>
        ''' Copies every ParamArray entry into a new collection, so Items does not share storage
        ''' with the array passed in.
        ''' </summary>
        Public Sub New(group As String, image As Image, name As String, description As String, ParamArray items As String())
            _group = group
            _image = image
            _name = name
            _description = description
            _items = New Collection(Of String)
            For Each itm As String In items
                _items.Add(itm)
            Next
        End Sub

        ''' <summary>
        ''' Leaves Items as Nothing; PerformBackup enumerates Items for each checked row, so it must
        ''' be assigned before the form is shown.
        ''' </summary>
        Public Sub New()
        End Sub

        Private _image As Image
        <Category(""),
        DefaultValue(GetType(System.Drawing.Image), Nothing),
        DescriptionAttribute(""),
        Browsable(True)>
        Public Property Image() As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value
            End Set
        End Property

        Protected _name As String = ""
        <Category(""),
        DefaultValue(""),
        DescriptionAttribute(""),
        Browsable(True),
        XmlAttribute>
        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
            End Set
        End Property

        Protected _description As String = ""
        <Category(""),
        DefaultValue(""),
        DescriptionAttribute(""),
        Browsable(True),
        XmlAttribute>
        Public Property Description() As String
            Get
                Return _description
            End Get
            Set(value As String)
                _description = value
            End Set
        End Property

        Private _items As Collection(Of String)
        <Category(""),
        DefaultValue(GetType(System.Collections.ObjectModel.Collection(Of String)), Nothing),
        DescriptionAttribute(""),
        Browsable(True),
        XmlAttribute>
        Public Property Items() As Collection(Of String)
            Get
                Return _items
            End Get
            Set(value As Collection(Of String))
                _items = value
            End Set
        End Property

        Protected _group As String = ""
        <Category(""),
        DefaultValue(""),
        DescriptionAttribute(""),
        Browsable(True),
        XmlAttribute>
        Public Property Group() As String
            Get
                Return _group
            End Get
            Set(value As String)
                _group = value
            End Set
        End Property

        Protected _isChecked As Boolean = True
        <Category(""),
        DefaultValue(True),
        DescriptionAttribute(""),
        Browsable(True),
        XmlAttribute>
        Public Property IsChecked() As Boolean
            Get
                Return _isChecked
            End Get
            Set(value As Boolean)
                _isChecked = value
            End Set
        End Property
    End Class

    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Class LocationPath
        Inherits LocationBase

        'no xml serialization please - use copy constructors if required
        Public Sub New(group As String, image As Image, name As String, description As String, ParamArray items As String())
            MyBase.New(group, image, name, description, items)
        End Sub

        'parameterless constructor required for xml serialization
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Shows Name when it has text; otherwise falls back to the type name from Object.ToString.
        ''' </summary>
        Public Overrides Function ToString() As String
            If _name IsNot Nothing AndAlso _name.Length > 0 Then
                Return _name
            Else
                Return MyBase.ToString()
            End If
        End Function
    End Class

    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Class LocationFile
        Inherits LocationBase

        'no xml serialization please - use copy constructors if required
        Public Sub New(group As String, image As Image, name As String, description As String, ParamArray items As String())
            MyBase.New(group, image, name, description, items)
        End Sub

        'parameterless constructor required for xml serialization
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Same display rule as LocationPath: Name if non-empty, else the default type name.
        ''' </summary>
        Public Overrides Function ToString() As String
            If _name IsNot Nothing AndAlso _name.Length > 0 Then
                Return _name
            Else
                Return MyBase.ToString()
            End If
        End Function
    End Class

#End Region

    ''' <summary>
    ''' None unless the user chooses to restart after preparing a restore.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum BackupRestoreResults
        None
        RestartRequired
    End Enum

    ''' <summary>
    ''' Used with BeginInvoke to re-run the matching method on the UI thread when called from a
    ''' worker.
    ''' </summary>
    Private delegate Sub SetProcessingStateCallback(isProcessing As Boolean)
    Private delegate Sub SetRestartTextDelegate()

    Public Sub New(appProxy As AppProxyBackupRestore)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.appProxy = appProxy
    End Sub

    Private appProxy As AppProxyBackupRestore
    ''' <summary>
    ''' Hold the current job; PerformBackup and PerformRestore each replace both before starting a
    ''' new thread.
    ''' </summary>
    Private threadPerform As Thread
    Private archiver As File.Archive
    ''' <summary>
    ''' Read by the caller after the form closes to decide whether to restart the application.
    ''' </summary>
    Private _backupRestoreResult As BackupRestoreResults = BackupRestoreResults.None

    Public ReadOnly Property BackupRestoreResult() As BackupRestoreResults
        Get
            Return _backupRestoreResult
        End Get
    End Property

    ''' <summary>
    ''' The rows are filled before the text box is set, so the TextChanged handler can see the
    ''' checked rows when it enables OK. The archiver check comes after the rows, so the controls
    ''' are already populated when they are disabled.
    ''' </summary>
    Private Sub BackupRestoreMetroForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AcceptButton = cmdOkay
        CancelButton = cmdCancel
        cmdFile.Image = cmdFile.Image.SetupMetroImageContrast(0.65F, 0F)

        AddFormDragger(graBottom)

        ' Suggested name: the application name, today's date as day, abbreviated month and year in
        ' brackets, and the .afb extension. It also seeds the save dialog.
        dlgSave.FileName = appProxy.ApplicationName + " Backup [" + DateTime.Now.ToString("dd-MMM-yyyy") + "].afb"

        PopulateItems()
        DetectArchiverExecutable()

        'set default settings path
        txtFile.Text = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), dlgSave.FileName)
    End Sub

#Region "Accents"

    ''' <summary>
    ''' The bottom bar shows the accent color only while the form is active.
    ''' </summary>
    Private Sub BackupRestoreMetroForm_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        SetAccents(True)
    End Sub

    Private Sub BackupRestoreMetroForm_Deactivate(sender As Object, e As EventArgs) Handles MyBase.Deactivate
        SetAccents(False)
    End Sub

#End Region

    Private Sub BackupRestoreMetroForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Pairs with AddFormDragger in Load so the drag handler is detached before the form goes
        ' away.
        RemoveFormDragger(graBottom)
    End Sub

    Private Sub radBackup_CheckedChanged(sender As Object, e As EventArgs) Handles radBackup.CheckedChanged
        ' The button text also marks the mode: lvwItems_ItemChecked compares it to "&Restore".
        cmdOkay.Text = "&Backup"
        graRestore.Visible = False
    End Sub

    Private Sub radRestore_CheckedChanged(sender As Object, e As EventArgs) Handles radRestore.CheckedChanged
        cmdOkay.Text = "&Restore"
        graRestore.Visible = True
    End Sub

    Private Sub txtFile_TextChanged(sender As Object, e As EventArgs) Handles txtFile.TextChanged
        ' OK needs at least one checked row and a non-empty path in either mode, so each edit of
        ' the path re-evaluates it.
        cmdOkay.Enabled = (lvwItems.CheckedItems.Count > 0 AndAlso txtFile.TextLength > 0)
    End Sub

    Private Sub cmdFile_Click(sender As Object, e As EventArgs) Handles cmdFile.Click
        ' Backup saves only .afb files, while restore may open any file. Restore checks existence
        ' later in PerformRestore.
        If radBackup.Checked Then
            dlgSave.Title = "Enter filename for backup..."
            dlgSave.Filter = "Backup Files (*.afb)|*.afb"

            If dlgSave.ShowDialog(Me) = DialogResult.OK Then
                txtFile.Text = dlgSave.FileName
            End If
        Else
            dlgOpen.Title = "Select existing backup file..."
            dlgOpen.Filter = "Backup Files (*.afb)|*.afb|All Files (*.*)|*.*"

            If dlgOpen.ShowDialog(Me) = DialogResult.OK Then
                txtFile.Text = dlgOpen.FileName
            End If
        End If
    End Sub

    Private Sub lvwItems_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles lvwItems.ItemChecked
        ' Restore ignores the checked rows, so checking them must not change the OK state in
        ' restore mode.
        If cmdOkay.Text = "&Restore" Then Return
        cmdOkay.Enabled = (lvwItems.CheckedItems.Count > 0 AndAlso txtFile.TextLength > 0)
    End Sub

    Private Sub cmdOkay_Click(sender As Object, e As EventArgs) Handles cmdOkay.Click
        ' "Restart" is set only by SetRestartText after the user declined an immediate restart;
        ' pressing it records the result and closes.
        If cmdOkay.Text = "Restart" Then
            _backupRestoreResult = BackupRestoreResults.RestartRequired
            Me.Close()
        Else

            ' Both buttons are disabled before any work starts, and every path of both operations
            ' later calls SetProcessingState(False) to re-enable them.
            SetProcessingState(True)
            If radBackup.Checked Then
                PerformBackup()
            Else
                PerformRestore()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds every row from appProxy.Locations inside BeginUpdate/EndUpdate, so the list redraws
    ''' only once.
    ''' </summary>
    Private Sub PopulateItems()
        With lvwItems
            .BeginUpdate()
            .Items.Clear()

            Dim hasGroups As Boolean
            For Each location As LocationBase In appProxy.Locations
                Dim item As New System.Windows.Forms.ListViewItem(location.Name)

                item.Checked = location.IsChecked
                item.Tag = location

                If location.Image IsNot Nothing Then
                    ' The key is the Image object's hash code, so locations that share one Image
                    ' instance add it to the image list once and reuse the key.
                    If Not imlImages.Images.ContainsKey(location.Image.GetHashCode().ToString()) Then
                        imlImages.Images.Add(location.Image.GetHashCode().ToString(), location.Image)
                    End If
                    item.ImageKey = location.Image.GetHashCode().ToString()
                End If

                If location.Group.IsNotEmpty() Then
                    ' GetOrCreateGroup reuses a group by name. Groups are made collapsible only if
                    ' at least one location had a group.
                    item.Group = .GetOrCreateGroup(location.Group)
                    hasGroups = True
                End If

                item.SubItems.Add(location.Description)
                .Items.Add(item)
            Next

            .EndUpdate()

            If hasGroups Then .SetGroupState(VellaZa.Suite.Metro.Forms.Controls.Internal.ListView.ListViewGroupState.Collapsible)
        End With
    End Sub

    Private Sub DetectArchiverExecutable()
        ' An empty path or a missing file disables both mode buttons and the file controls. The OK
        ' button is left to the TextChanged rule.
        If appProxy.Archiver.IsEmpty OrElse Not File.Exists(appProxy.Archiver) Then
            radRestore.Enabled = False
            radBackup.Enabled = False
            txtFile.Enabled = False
            cmdFile.Enabled = False

            MessageBox.Show("The Tools\7z.exe program does not exist; back-up and restoring will not be available until the program is placed into that location.", "Not Available", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    Private Sub SetProcessingState(isProcessing As Boolean)
        ' BeginInvoke queues the call without blocking, so the worker thread finishes right away.
        ' The queued call runs later on the UI thread.
        If Me.InvokeRequired Then
            Dim d As New SetProcessingStateCallback(AddressOf SetProcessingState)
            Me.BeginInvoke(d, New Object() {isProcessing})
        Else
            If isProcessing Then
                busyIndicator.Start(True)
            Else
                busyIndicator.Stop(True)
            End If

            cmdOkay.Enabled = Not isProcessing
            cmdCancel.Enabled = Not isProcessing
        End If
    End Sub

    ''' <summary>
    ''' Reads the list view and text box here on the UI thread; only the compression itself runs on
    ''' the worker thread.
    ''' </summary>
    Private Sub PerformBackup()

        'start new backup
        archiver = New File.Archive(appProxy.Archiver)
        archiver.Archiver = File.Archive.ArchiveTypes.Zip
        archiver.CompressionLevel = 0
        archiver.MultiThreaded = True
        archiver.SolidArchive = True
        archiver.Filename = txtFile.Text

        For Each item As ListViewItem In lvwItems.Items
            If Not item.Checked Then
                Continue For
            End If

            Dim location As LocationBase = item.Tag
            ' Paths of all checked rows go into one list in row order. A path listed under two
            ' checked rows is added twice.
            For Each itm As String In location.Items
                archiver.Items.Add(itm)
            Next
        Next

        threadPerform = New Thread(AddressOf DoPerformBackup)
        threadPerform.Name = "Backup"
        threadPerform.Start()
    End Sub

    Private Sub DoPerformBackup()
        ' Runs on the worker thread; the result box is shown there, and SetProcessingState(False)
        ' then marshals the button reset back to the UI thread.
        If archiver.Compress() Then
            MessageBox.Show("The backup has successfully been created.", "Backup Successful", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("The backup has failed.", "Backup Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        SetProcessingState(False)
    End Sub

    Private Sub PerformRestore()
        ' No worker is started for a missing file, so this branch must undo the processing state
        ' itself.
        If Not File.Exists(txtFile.Text) Then
            SetProcessingState(False)
            MessageBox.Show("The selected backup file does not exist.", "Cannot Restore", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        'start new restore
        archiver = New File.Archive(appProxy.Archiver)
        archiver.Archiver = File.Archive.ArchiveTypes.Zip
        archiver.MultiThreaded = True
        archiver.Filename = txtFile.Text

        threadPerform = New Thread(AddressOf DoPerformRestore)
        threadPerform.Name = "Restore"
        threadPerform.Start()
    End Sub

    Private Sub DoPerformRestore()

        'next we copy the file in to the updates directory
        If File.Copy(archiver.Filename, IO.Path.Combine(appProxy.LocationsPathUpdates, "Restore.afb")) Then
            'we need to restart the application to apply these changes
            If MessageBox.Show("The backup file has been prepared for restoration." +
                                  "||To complete the restoration process, " + appProxy.ApplicationName + " needs to restart." +
                                  " Any settings changes that are made until the restart will be lost." +
                                  "||Restart " + appProxy.ApplicationName + " now?",
                                  "Restore Settings",
                                  MessageBoxButtons.YesNo,
                                  MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                ' Set before closing so the caller sees RestartRequired once the form is gone.
                _backupRestoreResult = BackupRestoreResults.RestartRequired

                Me.CloseAsync()
            Else
                ' If the user declines, OK becomes a Restart button so the restart can still be
                ' triggered from this form.
                SetRestartText()
            End If

        Else
            MessageBox.Show("There was a problem copying the restoration file to the Updates directory.", "Restore Backup", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If


        ' Runs on every outcome; when SetRestartText was queued first, both calls enable OK, so it
        ' stays enabled as Restart.
        SetProcessingState(False)
    End Sub

    ''' <summary>
    ''' Marshals to the UI thread like SetProcessingState. The "Restart" text is the value
    ''' cmdOkay_Click tests.
    ''' </summary>
    Private Sub SetRestartText()
        If Me.InvokeRequired Then
            Dim d As New SetRestartTextDelegate(AddressOf SetRestartText)
            Me.BeginInvoke(d)
        Else
            Me.cmdOkay.Text = "Restart"
            Me.cmdOkay.Enabled = True
        End If
    End Sub

    Private Sub SetAccents(active As Boolean)
        ' Only the bar depends on the active state; the busy indicator keeps the accent colors
        ' either way.
        graBottom.BackColor = If(active, MetroBackend.ActiveTheme.Colors.Accent, MetroBackend.ActiveTheme.Colors.ControlLightLight)

        busyIndicator.BackColor = MetroBackend.ActiveTheme.Colors.Accent
        busyIndicator.InactiveSegmentColor = MetroBackend.ActiveTheme.Colors.AccentDark
    End Sub


End Class
End Namespace
