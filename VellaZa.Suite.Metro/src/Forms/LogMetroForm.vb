' Shows an application's in-memory log in a window with two lists: categories on one side and the
' entries of the selected category on the other. The caller builds an AppProxyLog holding the app
' name, owning form, saving switch and entry list, and passes it to the constructor. The Load
' handler then builds the category list and selects its first item, which raises the selection
' handler that fills the entry list. When saving is enabled, a SAVE window button opens a context
' menu whose items turn either the shown entries or every entry into text, then send it to the
' clipboard or to a file. LogEntryProxy is the entry type, with attributes for XML and JSON
' serialization.
Imports VellaZa.Suite.Metro.Forms.Controls.WindowButtons
Imports VellaZa.Suite.Metro.Forms.Controls.Internal
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace Forms
    ''' <summary>
    ''' Load and every later handler read appProxy directly, so a non-null AppProxyLog must be
    ''' passed to the constructor before the form is shown.
    ''' </summary>
    Public Class LogMetroForm
        Inherits MetroForm
        ''' <summary>
        ''' Holder for everything the log window reads. None of its setters check their values, and
        ''' LogEntries returns the same list instance the caller filled.
        ''' </summary>
        Public Class AppProxyLog
            Private _appName As String = ""
            Property AppName() As String
                Get
                    Return _appName
                End Get
                Set(ByVal value As String)
                    _appName = value
                End Set
            End Property
            Private _mainForm As Form
            Property MainForm() As Form
                Get
                    Return _mainForm
                End Get
                Set(ByVal value As Form)
                    _mainForm = value
                End Set
            End Property
            Private _enableUserLogSaving As Boolean = True
            Property EnableUserLogSaving() As Boolean
                Get
                    Return _enableUserLogSaving
                End Get
                Set(ByVal value As Boolean)
                    _enableUserLogSaving = value
                End Set
            End Property
            ''' <summary>
            ''' Read at Load to build the categories and again on every selection change. Entries
            ''' added after the window opens show up in the entry list on the next selection, but
            ''' they never add new categories.
            ''' </summary>
            Private _logEntries As New List(Of LogEntryProxy)
            ''' <summary>
            ''' Get all the log entries for the current user
            ''' </summary>
            Property LogEntries() As List(Of LogEntryProxy)
                Get
                    Return _logEntries
                End Get
                Set(ByVal value As List(Of LogEntryProxy))
                    _logEntries = value
                End Set
            End Property
        End Class

        Private appProxy As AppProxyLog
        Public Sub New(ByVal appProxy As AppProxyLog)

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            Me.appProxy = appProxy

        End Sub

        ''' <summary>
        ''' Declared WithEvents so the Handles clause on saveWindowButton_Clicked attaches when Load
        ''' assigns it. It stays Nothing when saving is disabled, so the click handler never runs.
        ''' </summary>
        Private WithEvents saveWindowButton As TextButton

        Private Sub AboutMetroForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            ' Mirrors the owning form's TopMost so a topmost main window does not cover the log;
            ' with no MainForm the result is False.
            Me.TopMost = appProxy IsNot Nothing AndAlso appProxy.MainForm IsNot Nothing AndAlso appProxy.MainForm.TopMost
            Me.Text = appProxy.AppName & " Log"

            If appProxy.EnableUserLogSaving Then
                saveWindowButton = New TextButton(" SAVE ", "Save log to clipboard or file")
                WindowButtonsCollection.Buttons.Add(New SpacerButton)
                WindowButtonsCollection.Buttons.Add(saveWindowButton)
            End If

            PopulateCategories()
            ' PopulateCategories gives both groups at least one item (five levels, plus "<All>"),
            ' so Items(0) exists in whichever group comes first. Selecting it raises
            ' SelectedIndexChanged, which fills lvwLog.
            If lvwCategories.Groups.Count > 0 Then
                lvwCategories.Groups(0).Items(0).Selected = True
                lvwCategories.Groups(0).Items(0).Focused = True
                lvwCategories.Groups(0).Items(0).EnsureVisible()
            End If
        End Sub

        Private Sub AboutMetroForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing

        End Sub

        Private Sub saveWindowButton_Clicked(ByVal sender As Object, ByVal e As Button.ClickedEventArgs) Handles saveWindowButton.Clicked
            ' The menu opens at the cursor; MousePosition is in screen coordinates.
            ctxSaveLog.Show(MousePosition)
        End Sub

        Private Sub lvwCategories_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvwCategories.SelectedIndexChanged
            ' Switching selection raises this event once for the deselection and once for the new
            ' selection. The empty case clears the entry list, and the second call refills it.
            If lvwCategories.SelectedItems.Count = 0 Then
                lvwLog.Items.Clear()
                Return
            End If

            ' Level items and category items both arrive here by their text, so picking a level
            ' such as "Warning" keeps entries whose Category is "Warning", not entries by Level.
            PopulateCategory(lvwCategories.SelectedItems(0).Text)

        End Sub

        Private Sub lvwLog_DoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lvwLog.DoubleClick

        End Sub

        Private Sub ctxSaveLog_Clipboard_CurrentCategory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxSaveLog_Clipboard_CurrentCategory.Click
            ' False copies only the entries now in lvwLog, that is, those of the selected
            ' category.
            CopyLogToClipboard(GetLogText(False))
        End Sub

        Private Sub ctxSaveLog_Clipboard_AllCategories_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxSaveLog_Clipboard_AllCategories.Click
            CopyLogToClipboard(GetLogText(True))
        End Sub

        Private Sub ctxSaveLog_Disk_CurrentCategory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxSaveLog_Disk_CurrentCategory.Click
            SaveLogToDisk(GetLogText(False))
        End Sub

        Private Sub ctxSaveLog_Disk_AllCategories_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxSaveLog_Disk_AllCategories.Click
            SaveLogToDisk(GetLogText(True))
        End Sub

        Private Sub ctxSaveLog_SendToDeveloper_CurrentCategory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxSaveLog_SendToDeveloper_CurrentCategory.Click

        End Sub

        Private Sub ctxSaveLog_SendToDeveloper_AllCategories_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxSaveLog_SendToDeveloper_AllCategories.Click

        End Sub

#Region "Methods"
        ''' <summary>
        ''' Populates the levels and categories
        ''' </summary>
        Private Sub PopulateCategories()
            lvwCategories.BeginUpdate()
            Dim categoriesGroup As ListViewGroup = lvwCategories.GetOrCreateGroup("Categories")
            Dim levelsGroup As ListViewGroup = lvwCategories.GetOrCreateGroup("Levels")
            lvwCategories.Items.Add(New ListViewItem("Verbose") With {.Group = levelsGroup})
            lvwCategories.Items.Add(New ListViewItem("Debug") With {.Group = levelsGroup})
            lvwCategories.Items.Add(New ListViewItem("Information") With {.Group = levelsGroup})
            lvwCategories.Items.Add(New ListViewItem("Warning") With {.Group = levelsGroup})
            lvwCategories.Items.Add(New ListViewItem("Error") With {.Group = levelsGroup})

            Dim userCategories As New List(Of String)
            ' "<All>" is always the first item of the Categories group, and it is the name
            ' PopulateCategory treats as no filter.
            userCategories.Add("<All>")
            lvwCategories.Items.Add(New ListViewItem(userCategories(userCategories.Count - 1)) With {.Group = categoriesGroup})
            For Each entry As LogEntryProxy In appProxy.LogEntries
                ' Names are deduplicated by lowercase, while the first-seen spelling is shown. For
                ' example, categories "Net", "net" and "UI" give the items <All>, Net and UI.
                ' Entries with no category add nothing.
                If entry.Category Is Nothing OrElse userCategories.Contains(entry.Category.ToLower) Then
                    Continue For
                End If

                userCategories.Add(entry.Category.ToLower)
                Dim item As ListViewItem = New ListViewItem(entry.Category) With {.Group = categoriesGroup}
                lvwCategories.Items.Add(item)
            Next entry
            lvwCategories.EndUpdate()
            lvwCategories.SetGroupState(ListView.ListViewGroupState.Collapsible)
        End Sub

        ''' <summary>
        ''' Populates the log entries for the supplied category
        ''' </summary>
        Private Sub PopulateCategory(ByVal category As String)
            lvwLog.BeginUpdate()
            lvwLog.Items.Clear()
            For Each entry As LogEntryProxy In appProxy.LogEntries
                ' Trace for the selection "Net": an entry with category "NET" is kept (the match
                ' ignores case), an entry with category Nothing is kept for every selection, and
                ' "UI" is skipped. Selecting "<All>" keeps everything.
                If category <> "<All>" AndAlso entry.Category IsNot Nothing AndAlso category.ToLower <> entry.Category.ToLower Then
                    Continue For
                End If

                ' The first column is the 24-hour time of day with two digits per part, so 9:05:03
                ' PM becomes "21:05:03" and the date is dropped. Tag keeps the entry so GetLogText
                ' can read it back.
                Dim item As ListViewItem = New ListViewItem(entry.Time.Hour.ToString("00") & ":" & entry.Time.Minute.ToString("00") & ":" & entry.Time.Second.ToString("00")) With {.Tag = entry}
                With item
                    .SubItems.Add(entry.Text)

                End With
                lvwLog.Items.Add(item)
            Next entry
            lvwLog.RemoveFirstItem(True, 1)
            lvwLog.RemoveLastItem(True, 1)
            lvwLog.EndUpdate()
        End Sub

        ''' <summary>
        ''' One line per entry, oldest first: the entries shown for the current category, or every
        ''' entry of the log.
        ''' </summary>
        Private Function GetLogText(allCategories As Boolean) As String
            ' Current-category mode reads the entries back from each lvwLog item's Tag, so it
            ' follows that list's present content and order. All mode takes LogEntries in list
            ' order with no sorting. Both sequences are lazy and are enumerated by String.Join.
            Dim entries As IEnumerable(Of LogEntryProxy) = If(allCategories, appProxy.LogEntries, lvwLog.Items.Cast(Of ListViewItem).Select(Function(item) DirectCast(item.Tag, LogEntryProxy)))
            ' Each line is the full date and 24-hour time, two spaces, then
            ' LogEntryProxy.ToString, ending in text such as "[Net] Warning: Timeout". No entries
            ' give an empty string, and the last line has no trailing newline.
            Return String.Join(Environment.NewLine, entries.Select(Function(entry) entry.Time.ToString("yyyy-MM-dd HH:mm:ss") & "  " & entry.ToString()))
        End Function

        ''' <summary>
        ''' The clipboard takes no empty text, so an empty log leaves it as it was.
        ''' </summary>
        Private Sub CopyLogToClipboard(text As String)
            If text.IsNotEmpty Then Clipboard.SetText(text)
        End Sub

        Private Sub SaveLogToDisk(text As String)
            dlgSave.Title = "Save log as..."
            dlgSave.Filter = "Log Files (*.log)|*.log|Text Files (*.txt)|*.txt"
            ' The suggested name is the app name, " Log", today's date as day, abbreviated month
            ' and year in brackets, then ".log". The filter offers .log first, then .txt.
            dlgSave.FileName = appProxy.AppName & " Log [" & DateTime.Now.ToString("dd-MMM-yyyy") & "].log"
            ' Only an OK result writes. WriteAllText creates or replaces the chosen file, and
            ' empty text still produces an empty file.
            If dlgSave.ShowDialog(Me) = DialogResult.OK Then System.IO.File.WriteAllText(dlgSave.FileName, text)
        End Sub
#End Region

#Region "Fields"
        ''' <summary>
        ''' OptOut makes Json.NET serialize every public member not marked as ignored, so the four
        ''' properties round-trip through JSON. The parameterless constructor lets serializers
        ''' create instances.
        ''' </summary>
        <Serializable(), JsonObject(MemberSerialization:=MemberSerialization.OptOut)>
        Public Class LogEntryProxy
            Public Sub New(ByVal text As String, ByVal level As Levels, ByVal category As String, ByVal time As Date)
                Me.Text = text
                Me.Level = level
                Me.Category = category
                Me.Time = time
            End Sub
            ''' <summary>
            ''' New instance
            ''' </summary>
            Public Sub New()
            End Sub

            ''' <summary>
            ''' A new entry defaults to the moment it is constructed. The parameterless constructor
            ''' therefore yields the current time, Information level, empty text and no category.
            ''' </summary>
            Private _time As Date = Date.Now
            <Category(""), DefaultValue(GetType(Date), Nothing), Description(""), Browsable(True), XmlAttribute()> _
            Property Time() As Date
                Get
                    Return _time
                End Get
                Set(ByVal value As Date)
                    _time = value
                End Set
            End Property

            Private _level As Levels = Levels.Information
            ''' <summary>
            ''' XmlAttribute makes XmlSerializer write each of these properties as an attribute of
            ''' the entry's element. A value equal to its DefaultValue, such as Information here or
            ''' empty Text, is left out of the XML.
            ''' </summary>
            <Category(""), DefaultValue(GetType(Levels), "Information"), Description(""), Browsable(True), XmlAttribute(), DataMember(EmitDefaultValue:=False)> _
            Property Level() As Levels
                Get
                    Return _level
                End Get
                Set(ByVal value As Levels)
                    _level = value
                End Set
            End Property

            Private _category As String
            <Category(""), DefaultValue(GetType(String), Nothing), Description(""), Browsable(True), XmlAttribute(), DataMember(EmitDefaultValue:=False)>
            Property Category() As String
                Get
                    Return _category
                End Get
                Set(ByVal value As String)
                    _category = value
                End Set
            End Property

            Private _text As String = ""
            <Category(""), DefaultValue(""), Description(""), Browsable(True), XmlAttribute, DataMember(EmitDefaultValue:=False)> _
            Property Text() As String
                Get
                    Return _text
                End Get
                Set(ByVal value As String)
                    _text = value
                End Set
            End Property

            Public Overrides Function ToString() As String
                ' When IsNotEmpty holds for the text, the result is "[Category] Level: Text",
                ' without the bracket part if Category is Nothing or empty. For example, Category
                ' "Net", Level Warning and Text "Timeout" give "[Net] Warning: Timeout", and no
                ' category gives "Warning: Timeout". Otherwise it falls back to Object.ToString,
                ' the type name.
                If _text.IsNotEmpty Then
                    Return If(_category IsNot Nothing AndAlso _category.Length > 0, "[" & _category & "] ", "") & _level.ToString & ": " & _text
                Else
                    Return MyBase.ToString
                End If
            End Function

            <EditorBrowsable(EditorBrowsableState.Advanced)> _
            Public Enum Levels
                Debug
                Verbose
                Information
                Warning
                Fatal
            End Enum
        End Class

#End Region

End Class
End Namespace
