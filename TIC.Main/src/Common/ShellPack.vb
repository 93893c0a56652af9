' Wraps the taskbar manager of the Windows API Code Pack, used to show progress on the main
' window's taskbar button. Initialize checks platform support once and stores the result; every
' other member does nothing when it is False. Initialize needs Forms.Main, because it ties the
' application id to that window's handle. Every call into the library swallows its exceptions, so
' taskbar trouble never reaches the caller.
Namespace Common
Class ShellPack

#Region " Members "

#Region " Properties "

    Friend Shared Property WindowsTaskbar As Microsoft.WindowsAPICodePack.Taskbar.TaskbarManager

#End Region

#Region " Variables "

    Private Shared _isTaskbarSupported As Boolean

#End Region

#End Region

    Friend Shared ReadOnly Property IsTaskbarSupported As Boolean
        Get
            Return _isTaskbarSupported
        End Get
    End Property

    Friend Shared Sub Initialize()
        Try
            ' If the support check throws, the flag stays False and all taskbar calls are skipped.
            _isTaskbarSupported = Microsoft.WindowsAPICodePack.Taskbar.TaskbarManager.IsPlatformSupported
        Catch ex As Exception

        End Try

        If _isTaskbarSupported Then
            Try
                WindowsTaskbar = Microsoft.WindowsAPICodePack.Taskbar.TaskbarManager.Instance
                WindowsTaskbar.ApplicationId = System.Windows.Forms.Application.ProductName
                ' The main window gets the same id as the application, so the taskbar groups it
                ' under the product name.
                WindowsTaskbar.SetApplicationIdForSpecificWindow(Forms.Main.Handle, System.Windows.Forms.Application.ProductName)
            Catch ex As Exception

            End Try
        End If
    End Sub

    Friend Shared Sub Dispose()
        If _isTaskbarSupported Then
            If Not Forms.Main.Handle.Equals(IntPtr.Zero) Then
                ' Clears any progress shown on the main window's button before shutdown.
                Try : WindowsTaskbar.SetProgressState(Microsoft.WindowsAPICodePack.Taskbar.TaskbarProgressBarState.NoProgress, Forms.Main.Handle)
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    Friend Shared Sub SetProgressState(ByVal state As Microsoft.WindowsAPICodePack.Taskbar.TaskbarProgressBarState)
        If _isTaskbarSupported Then
            Try : WindowsTaskbar.SetProgressState(state)
            Catch ex As Exception

            End Try
        End If
    End Sub

    Friend Shared Sub SetProgressValue(ByVal currentValue As Integer, maximumValue As Integer)
        If _isTaskbarSupported Then
            Try : WindowsTaskbar.SetProgressValue(currentValue, maximumValue)
            Catch ex As Exception

            End Try
        End If
    End Sub
End Class
End Namespace
