' Stand-in for 7-Zip's command line program (Tools\7z.exe beside The Image Collector), which is
' not to be had on this platform. It runs Debian's 7z (package p7zip-full) with the same
' arguments; 7z writes to this program's own output, and its exit code is returned.
Module Program

    Function Main(args As String()) As Integer
        Dim arguments As String = String.Join(" ", args.Select(Function(a) ControlChars.Quote & a.Replace("\", "\\").Replace("""", "\""") & ControlChars.Quote))
        Using p As Process = Process.Start(New ProcessStartInfo("7z", arguments) With {.UseShellExecute = False})
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

End Module
