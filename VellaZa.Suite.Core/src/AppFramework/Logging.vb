Imports VellaZa.Suite.Metro.Forms

Namespace AppFramework

    ''' <summary>
    ''' The App's log. Entries are the Log window's own entry type (LogMetroForm.LogEntryProxy),
    ''' so <see cref="Entries"/> can be handed to a LogMetroForm as its LogEntries.
    ''' </summary>
    Public Class Logging

        Private ReadOnly _parent As App
        Private ReadOnly _entries As New List(Of LogMetroForm.LogEntryProxy)
        Friend _hasStartupErrors As Boolean

        ''' <summary>
        ''' The same five levels, in the same order, as LogMetroForm.LogEntryProxy.Levels.
        ''' </summary>
        Public Enum Levels
            Debug
            Verbose
            Information
            Warning
            Fatal
        End Enum

        Public Class Entry
            Inherits LogMetroForm.LogEntryProxy

            Public Sub New(text As String, level As Levels, category As String)
                MyBase.New(text, CType(level, LogMetroForm.LogEntryProxy.Levels), category, Date.Now)
            End Sub
        End Class

        Public Sub New(app As App)
            _parent = app
        End Sub

        Public ReadOnly Property Entries As List(Of LogMetroForm.LogEntryProxy)
            Get
                Return _entries
            End Get
        End Property

        Public Function Add(text As String, level As Levels, category As String) As Entry
            Dim newEntry As New Entry(If(text, ""), level, category)
            SyncLock _entries
                _entries.Add(newEntry)
            End SyncLock
            Return newEntry
        End Function

        ''' <summary>
        ''' Writes every entry to Locations.File.Log, one tab-separated line each: time, level,
        ''' category, text.
        ''' </summary>
        Public Sub Save()
            Dim text As New System.Text.StringBuilder()
            SyncLock _entries
                For Each item In _entries
                    text.Append(item.Time.ToString("yyyy-MM-dd HH:mm:ss")).Append(vbTab).Append(item.Level.ToString()).Append(vbTab).Append(item.Category).Append(vbTab).AppendLine(item.Text)
                Next
            End SyncLock
            System.IO.File.WriteAllText(_parent.Locations.File.Log, text.ToString())
        End Sub

    End Class

End Namespace
