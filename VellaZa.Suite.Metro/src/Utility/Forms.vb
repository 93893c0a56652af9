' Provides Win32 helpers for borderless forms. One rewrites a form's CreateParams into a
' drop-shadowed, topmost tool-window popup, and the other lets a form be moved by dragging it as
' if by its title bar. Both are shared and keep no state. GetCreateParamsForDropShadow takes and
' returns a CreateParams, as a CreateParams override does; PerformDrag acts on the form it is
' given.
Imports System.Runtime.InteropServices

Namespace Utility
Public Class Forms

#Region "Private Component"
    <Flags>
    Private Enum WindowStyle As Integer
        WS_POPUP = &H80000000
        WS_CLIPSIBLINGS = &H4000000
    End Enum

    <Flags>
    Private Enum ClassStyle As Integer
        CS_DBLCLKS = 8
        CS_SAVEBITS = &H800
        CS_DROPSHADOW = &H20000
    End Enum
    <Flags>
    Private Enum WindowExStyle As Integer
        WS_EX_TOPMOST = &H8
        WS_EX_ACCEPTFILES = &H10
        WS_EX_TRANSPARENT = &H20
        WS_EX_MDICHILD = &H40
        WS_EX_TOOLWINDOW = &H80
        WS_EX_WINDOWEDGE = &H100
        WS_EX_CLIENTEDGE = &H200
        WS_EX_CONTEXTHELP = &H400
        WS_EX_RIGHT = &H1000
        WS_EX_LEFT = &H0
        WS_EX_RTLREADING = &H2000
        WS_EX_LTRREADING = &H0
        WS_EX_LEFTSCROLLBAR = &H4000
        WS_EX_RIGHTSCROLLBAR = &H0
        WS_EX_CONTROLPARENT = &H10000
        WS_EX_STATICEDGE = &H20000
        WS_EX_APPWINDOW = &H40000
        WS_EX_OVERLAPPEDWINDOW = &H300
        WS_EX_PALETTEWINDOW = &H188
        WS_EX_LAYERED = &H80000
    End Enum

#End Region

    ''' <summary>
    ''' CreateParams is a class, so the caller's object is changed in place and returned; on systems
    ''' without drop-shadow support it comes back untouched.
    ''' </summary>
    Public Shared Function GetCreateParamsForDropShadow(ByVal myBaseParams As CreateParams) As CreateParams
        Dim cp As CreateParams = myBaseParams
        If System.Windows.Forms.OSFeature.IsPresent(SystemParameter.DropShadow) Then
            ' These assign rather than Or, so every class, window and extended style from the base
            ' parameters is replaced, not added to.
            cp.ClassStyle = ClassStyle.CS_SAVEBITS Or ClassStyle.CS_DBLCLKS Or ClassStyle.CS_DROPSHADOW
            cp.Style = WindowStyle.WS_CLIPSIBLINGS Or WindowStyle.WS_POPUP
            cp.ExStyle = WindowExStyle.WS_EX_TOOLWINDOW Or WindowExStyle.WS_EX_TOPMOST
        End If
        Return cp
    End Function

    Private Const WM_SYSCOMMAND As Integer = &H112
    Private Const WM_NCLBUTTONDOWN As Integer = &HA1
    Private Const WM_NCLBUTTONUP As Integer = &HA2
    Private Const HT_CAPTION As Integer = 2
    Private Const SC_MOVE As Integer = &HF010
    Private Const SC_MOUSEMOVE As Integer = &HF012
    Private Const SC_MOUSEMENU As Integer = &HF090

    <DllImport("user32.dll")>
    Private Shared Function ReleaseCapture() As Boolean
    End Function
    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function SendMessage(hWnd As IntPtr, Msg As _
    Int32, wParam As IntPtr, lParam As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Call while the left button is down, for example from a MouseDown handler: releasing the
    ''' capture taken on mouse down, then sending WM_NCLBUTTONDOWN with HT_CAPTION, makes Windows
    ''' run its usual title-bar move for the form. Return values are ignored.
    ''' </summary>
    Public Shared Sub PerformDrag(form As Windows.Forms.Form)
        ReleaseCapture()
        SendMessage(form.Handle, WM_NCLBUTTONDOWN, _
                New System.IntPtr(HT_CAPTION), System.IntPtr.Zero)
    End Sub

End Class
End Namespace
