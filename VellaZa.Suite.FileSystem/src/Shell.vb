''' <summary>
''' Opens addresses and files through the system: the shell on Windows, xdg-open elsewhere.
''' </summary>
Public NotInheritable Class Shell

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Opens an address (http, mailto) in the default browser.
    ''' </summary>
    Public Shared Sub LaunchBrowser(url As String)
        Open(url)
    End Sub

    ''' <summary>
    ''' Opens a file with the application the system has for it. False when it could not be started.
    ''' </summary>
    Public Shared Function Launch(fileName As String) As Boolean
        Return Open(fileName)
    End Function

    Friend Shared ReadOnly Property IsWindows As Boolean
        Get
            Return Environment.OSVersion.Platform = PlatformID.Win32NT
        End Get
    End Property

    ' Process.Start(target) with shell execute does not hand the target on outside Windows, so
    ' xdg-open is started with it there.
    Friend Shared Function Open(target As String, Optional windowsProgram As String = Nothing) As Boolean
        Try
            If IsWindows Then
                If windowsProgram Is Nothing Then
                    Process.Start(target)
                Else
                    Process.Start(windowsProgram, target)
                End If
            Else
                Dim info As New ProcessStartInfo("xdg-open", ControlChars.Quote & target & ControlChars.Quote) With {.UseShellExecute = False}
                Using Process.Start(info)
                End Using
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
