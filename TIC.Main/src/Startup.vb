' Starts the desktop application. It installs an assembly resolver, reads command-line switches,
' and stops when another copy already runs. It then prepares logging, storage locations,
' profiling, pending updates and settings before showing the main window. The switches basicui,
' nomutex, nopique and nopgo each turn one step off. The mutex is held until the main form closes
' or an early exit disposes it.
Imports VellaZa.Pique
Imports VellaZa.Suite.FileSystem

Public Class Startup

    Friend Const APP_GUID As String = "2C6476DD-ED02-4CCE-A080-7093CCDAD526"

    Friend Shared Property Parameters() As VellaZa.Suite.Core.Parameters
    Private Shared AssemblyResolve_Done As Boolean = False

    <STAThread>
    Public Shared Sub Main(args() As String)
        ' Hooked first, so any assembly that later steps load and the runtime cannot find goes
        ' through CurrentDomain_AssemblyResolve.
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf CurrentDomain_AssemblyResolve

        Parameters = New VellaZa.Suite.Core.Parameters(args)

        ' Both calls must run before any window is created, which holds because the main form is
        ' built much later.
        If Parameters.DoesNotContain("basicui") Then
            Application.EnableVisualStyles()
            Application.SetCompatibleTextRenderingDefault(False)
        End If

        ' Run one instance only
        Dim createdNew As Boolean
        ' The named mutex is owned at creation. createdNew is False when another copy already
        ' holds it.
        Dim appMutex As New Threading.Mutex(True, "BQS_THEIMAGECOLLECTOR", createdNew:=createdNew)
        ' Mono does not share named mutexes between processes, so elsewhere a locked file decides.
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then createdNew = TakeInstanceLock()
        ' With nomutex a second copy carries on alongside the first instead of exiting here.
        If Parameters.DoesNotContain("nomutex") AndAlso Not createdNew Then
            appMutex.Dispose()
            Return
        End If

        ' Without this step ExceptionHandler stays Nothing and no crash reporting is hooked.
        If Parameters.DoesNotContain("nopique") Then SetupPique()
        ' Logging starts before the portable-mode check so that its result can be logged straight
        ' away.
        Common.Logging.Initialise()
        Common.Locations.CheckPortableMode()
        Common.Logging.Add("Portable mode is " & If(Common.Locations.PortableMode, "enabled.", "disabled."))

        ' Root of the drive holding the application, e.g. a path under D:\Apps gives D:\.
        Common.Locations.TicDrive = IO.Directory.GetDirectoryRoot(Common.Locations.Path.Application)

        Common.Locations.InitialiseApplicationData()

        Try
            ' Records which methods are JIT-compiled into Default.pgo so that later launches can
            ' compile them early on background threads. Any failure is ignored and startup goes
            ' on.
            If Parameters.DoesNotContain("nopgo") Then
                Runtime.ProfileOptimization.SetProfileRoot(Common.Locations.Path.PGO)
                Runtime.ProfileOptimization.StartProfile("Default.pgo")
            End If
        Catch ex As Exception
            ' do nothing for now
        End Try

        ' If installing updates fails, startup ends: the mutex and the resolver are released and
        ' the user is told to reinstall, so the main form never opens.
        Try
            Common.Locations.InstallUpdates()
        Catch ex As Exception
            appMutex.Dispose()
            RemoveHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf CurrentDomain_AssemblyResolve
            MessageBox.Show("The VellaZa.Suite.FileSystem.dll file appears to be outdated. Please try uninstalling TIC, and then installing it again. This should fix the problem.", "Load Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try

        Common.Settings.Load()

        Common.Gui.PopulateCategoriesImageList()

        Common.Forms.Main = New Forms.Main

        ' Run blocks while it pumps messages, and the cleanup below runs only after the main form
        ' closes.
        Application.Run(Common.Forms.Main)

        ' Shutdown my mutex
        RemoveHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf CurrentDomain_AssemblyResolve
        appMutex.Dispose()

    End Sub

    Private Shared Function CurrentDomain_AssemblyResolve(sender As Object, args As ResolveEventArgs) As System.Reflection.Assembly

        If args.Name Is Nothing OrElse args.Name.Contains("mscor") Then Return Nothing
        Dim assemblyFile As String = Nothing
        Dim commaIndex As Integer = args.Name.IndexOf(","c)
        ' A name with no comma, or one starting with a comma, is not resolved.
        If commaIndex > 0 Then
            Try
                assemblyFile = args.Name.Substring(0, commaIndex)
            Catch ex As Exception
                Return Nothing
            End Try
            If assemblyFile Is Nothing OrElse assemblyFile.Length = 0 Then
                Return Nothing
            End If
            assemblyFile &= ".dll"
            ' The test is case-insensitive: pack. must start the name, while service., system. or
            ' plugin. may appear anywhere in it.
            If assemblyFile.ToLower.StartsWith("pack.") OrElse assemblyFile.ToLower.Contains("service.") OrElse assemblyFile.ToLower.Contains("system.") OrElse assemblyFile.ToLower.Contains("plugin.") Then
                assemblyFile = IO.Path.Combine(IO.Path.Combine(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "TheImageCollector"), "Plugins"), assemblyFile)
            Else
                assemblyFile = IO.Path.Combine(Application.StartupPath, assemblyFile)
            End If
            Try
                ' A missing file or a failed load gives Nothing rather than throwing inside the
                ' resolver.
                If Not IO.File.Exists(assemblyFile) Then
                    Return Nothing
                End If
                Return Reflection.Assembly.LoadFrom(assemblyFile)
            Catch ex As Exception
                Return Nothing
            End Try
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Kept in a shared field so that the stream, and the lock on its handle, stay open for the
    ''' life of the process.
    ''' </summary>
    Private Shared _instanceLock As Global.System.IO.FileStream

    <Runtime.InteropServices.DllImport("libc")>
    Private Shared Function flock(fd As Integer, operation As Integer) As Integer
    End Function

    ''' <summary>
    ''' True when no other copy holds the lock file (flock LOCK_EX Or LOCK_NB). The lock goes with
    ''' the process.
    ''' </summary>
    Private Shared Function TakeInstanceLock() As Boolean
        _instanceLock = New Global.System.IO.FileStream(Global.System.IO.Path.Combine(Global.System.IO.Path.GetTempPath, "BQS_THEIMAGECOLLECTOR.lock"), Global.System.IO.FileMode.OpenOrCreate)
        Return flock(_instanceLock.SafeFileHandle.DangerousGetHandle.ToInt32, 6) = 0
    End Function

    Friend Shared Property ExceptionHandler As PiqueExceptionHandler

    Private Shared Sub SetupPique()
        ExceptionHandler = New PiqueExceptionHandler _
            With {
                 .SubmissionUrl = "http://pique.example/submit.php",
                 .CompanyName = "vendor.example",
                 .ApplicationName = Application.ProductName,
                 .ApplicationVersion = Application.ProductVersion
                }

        ' UI-thread exceptions go to OnThreadException and all other unhandled ones go to the
        ' app-domain handler.
        AddHandler Application.ThreadException, AddressOf ExceptionHandler.OnThreadException
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf ExceptionHandler.OnThreadExceptionAppDomain
    End Sub

End Class
