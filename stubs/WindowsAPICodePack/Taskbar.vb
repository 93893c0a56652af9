' Stand-in for the Windows API Code Pack's taskbar part (Microsoft.WindowsAPICodePack.Shell.dll,
' namespace Microsoft.WindowsAPICodePack.Taskbar), which is not to be had here. It has only the
' members The Image Collector calls; there is no Windows taskbar, so IsPlatformSupported is False
' and the program never goes further than that check.

Namespace Microsoft.WindowsAPICodePack.Taskbar

    Public Enum TaskbarProgressBarState
        NoProgress = 0
        Indeterminate = 1
        Normal = 2
    End Enum

    Public Class TaskbarManager

        Private Shared _instance As TaskbarManager

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property IsPlatformSupported As Boolean
            Get
                Return False
            End Get
        End Property

        Public Shared ReadOnly Property Instance As TaskbarManager
            Get
                If _instance Is Nothing Then _instance = New TaskbarManager
                Return _instance
            End Get
        End Property

        Public Property ApplicationId As String

        Public Sub SetApplicationIdForSpecificWindow(windowHandle As IntPtr, appId As String)
        End Sub

        Public Sub SetProgressState(state As TaskbarProgressBarState)
        End Sub

        Public Sub SetProgressState(state As TaskbarProgressBarState, windowHandle As IntPtr)
        End Sub

        Public Sub SetProgressValue(currentValue As Integer, maximumValue As Integer)
        End Sub

    End Class

End Namespace
