' Keeps the program's log as an in-memory list of time-stamped entries, which Initialise must
' create before the first Add. Each Add appends to the list and, while the log window is open,
' also passes the new entry to that window. Save writes the whole list to the log file as one
' tab-separated line per entry under a header line.
Imports System.ComponentModel
Imports VellaZa.Suite.Core.ExtensionMethods

Namespace Common
Public Class Logging

#Region " Properties "

    Public Shared Property Log As List(Of LogEntry)

#End Region

#Region " Initialisation "

    ''' <summary>
    ''' A repeated call keeps the same list object but empties it, so the window and other holders
    ''' see the reset.
    ''' </summary>
    Friend Shared Sub Initialise()
        If Log Is Nothing Then
            Log = New List(Of LogEntry)
        Else
            Log.Clear()
        End If

        Add("The Image Collector v" & Application.ProductVersion & " initialised.")
    End Sub

#End Region

    ''' <summary>
    ''' The other two overloads record an Information entry, the parameterless one with empty text.
    ''' </summary>
    Friend Shared Sub Add(ByVal text As String, type As LogEntry.LogEntryType)
        Dim entry As New LogEntry(text, type)
        Log.Add(entry)
        If Not Forms.Log Is Nothing Then Forms.Log.AddSingleLogEntry(entry)
    End Sub

    Friend Shared Sub Add(ByVal text As String)
        Dim entry As New LogEntry(text, LogEntry.LogEntryType.Information)
        Log.Add(entry)
        If Not Forms.Log Is Nothing Then Forms.Log.AddSingleLogEntry(entry)
    End Sub

    Friend Shared Sub Add()
        Dim entry As New LogEntry(String.Empty, LogEntry.LogEntryType.Information)
        Log.Add(entry)
        If Not Forms.Log Is Nothing Then Forms.Log.AddSingleLogEntry(entry)
    End Sub

    ''' <summary>
    ''' Saves log contents to file.
    ''' </summary>
    Friend Shared Sub Save()
        ' Nothing is written when IsEmpty reports the list has no entries.
        If Not Log.IsEmpty Then
            Dim logContents As String = "The Image Collector v" & Application.ProductVersion & " : http://collector-app.example/" & Environment.NewLine
            For Each entry As LogEntry In Log
                ' Each line is a tab, the entry's long time string, the type name (for example
                ' Warning), a tab and the text.
                logContents &= vbTab & entry.Time.ToLongTimeString & vbTab & entry.Type.ToString & vbTab & entry.Text & Environment.NewLine
            Next
            logContents.ToFile(Locations.File.Log)
        End If
    End Sub

#Region " Classes "

    ''' <summary>
    ''' The time is taken from the local clock when the entry is built; constructors that take no
    ''' type leave Type at its default, Information.
    ''' </summary>
    Class LogEntry

#Region " Members "

        Private _Time As DateTime
        Public Property Time() As DateTime
            Get
                Return _Time
            End Get
            Set(value As DateTime)
                _Time = value
            End Set
        End Property

        Private _Type As LogEntryType
        Public Property Type() As LogEntryType
            Get
                Return _Type
            End Get
            Set(value As LogEntryType)
                _Type = value
            End Set
        End Property

        Private _Text As String
        Public Property Text() As String
            Get
                Return _Text
            End Get
            Set(value As String)
                _Text = value
            End Set
        End Property

#End Region

#Region " Initialisation "

        Public Sub New(ByVal text As String, type As LogEntryType)
            Time = DateTime.Now
            Me.Text = text
            Me.Type = type
        End Sub

        Public Sub New(ByVal text As String)
            Time = DateTime.Now
            Me.Text = text
        End Sub

        Public Sub New()
            Time = DateTime.Now
        End Sub

#End Region

#Region " Enums "

        ''' <summary>
        ''' Sets icon to display in <see cref="Forms.Log.lvwLog">Forms.Log.lvwLog</see>
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Advanced)>
        Public Enum LogEntryType
            ''' <summary>
            ''' The values match Gui.StatusType, 0 to 2.
            ''' </summary>
            Information = 0
            Warning = 1
            [Error] = 2
        End Enum

#End Region

    End Class

#End Region

End Class
End Namespace
