Namespace AppFramework.Languages

    ''' <summary>
    ''' The App's language set-up, run by Initialize when Settings.Application.EnableLanguages is on.
    ''' </summary>
    Public Class Languages

        Friend _parent As App

        Public Sub New(app As App)
            _parent = app
        End Sub

        ''' <summary>
        ''' Logs the user interface language and the language files found in Locations.Path.Languages.
        ''' </summary>
        Public Sub Setup()
            _parent.AddLogEntryIfEnabled("Language: " & Globalization.CultureInfo.CurrentUICulture.Name & ".", Logging.Levels.Debug, "Startup")
            If Not System.IO.Directory.Exists(_parent.Locations.Path.Languages) Then Return
            For Each fileName In System.IO.Directory.GetFiles(_parent.Locations.Path.Languages)
                _parent.AddLogEntryIfEnabled("    Language file: " & System.IO.Path.GetFileName(fileName), Logging.Levels.Debug, "Startup")
            Next
        End Sub

    End Class

End Namespace
