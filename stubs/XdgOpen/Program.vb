' Stand-in for xdg-open, the system's way to open an address in the browser or a file or folder
' with its application (Shell.LaunchBrowser, Shell.Launch and Directory.Explore start it). There is
' no desktop here, so it appends each address or path it is given as a line to the log named by
' TIC_OPEN_LOG, or else ~/.cache/tic-xdg-open.log.
Module Program

    Function Main(args As String()) As Integer
        If args.Length = 0 Then Return 1
        Dim logFile As String = Environment.GetEnvironmentVariable("TIC_OPEN_LOG")
        If String.IsNullOrEmpty(logFile) Then
            logFile = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".cache", "tic-xdg-open.log")
        End If
        System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(logFile)))
        ' Copies started at the same moment take turns through a lock file made with CreateNew.
        Dim lockFile As String = logFile & ".lock"
        For attempt = 1 To 100
            Try
                Using System.IO.File.Open(lockFile, System.IO.FileMode.CreateNew)
                End Using
            Catch ex As System.IO.IOException
                Threading.Thread.Sleep(50)
                Continue For
            End Try
            Try
                System.IO.File.AppendAllText(logFile, String.Join(" ", args) & vbLf)
            Finally
                System.IO.File.Delete(lockFile)
            End Try
            Return 0
        Next
        Return 1
    End Function

End Module
