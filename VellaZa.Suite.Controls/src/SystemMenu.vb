Imports System.Runtime.InteropServices

''' <summary>
''' Adds "Always on Top" and "About..." to the system menu of Form. Choosing Always on Top
''' toggles the form's TopMost and raises AlwaysOnTopChanged; About raises AboutClick. The menu
''' is a user32 feature: where that is missing (not Windows) nothing is added.
''' </summary>
Public Class SystemMenu
    Inherits Component

    Public Class AlwaysOnTopChangedEventArgs
        Inherits EventArgs

        Public Sub New(onTop As Boolean)
            Me.OnTop = onTop
        End Sub

        ''' <summary>
        ''' Holds TopMost as it is after the toggle.
        ''' </summary>
        Public ReadOnly Property OnTop As Boolean
    End Class

    Public Event AlwaysOnTopChanged(sender As Object, e As AlwaysOnTopChangedEventArgs)
    Public Event AboutClick(sender As Object, e As EventArgs)

    Private Const WM_SYSCOMMAND As Integer = &H112
    Private Const WM_INITMENUPOPUP As Integer = &H117
    ''' <summary>
    ''' MF_STRING, MF_UNCHECKED and MF_BYCOMMAND are zero, so combining them with Or changes no
    ''' bits. They only make the calls readable.
    ''' </summary>
    Private Const MF_STRING As Integer = &H0
    Private Const MF_SEPARATOR As Integer = &H800
    Private Const MF_CHECKED As Integer = &H8
    Private Const MF_UNCHECKED As Integer = &H0
    Private Const MF_BYCOMMAND As Integer = &H0
    ''' <summary>
    ''' Both IDs have their low four bits clear. WndProc masks the command with &amp;HFFF0 before
    ''' comparing, so an ID with any of those bits set could never match. Both also stay below the
    ''' system's own SC_ commands, which start at &amp;HF000.
    ''' </summary>
    Private Const ID_ALWAYSONTOP As Integer = &H1F10
    Private Const ID_ABOUT As Integer = &H1F20

    ''' <summary>
    ''' With bRevert False, this returns the handle of the window's own menu copy, which can then be
    ''' modified.
    ''' </summary>
    <DllImport("user32.dll")>
    Private Shared Function GetSystemMenu(hWnd As IntPtr, bRevert As Boolean) As IntPtr
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto)>
    Private Shared Function AppendMenu(hMenu As IntPtr, uFlags As Integer, uIDNewItem As IntPtr, lpNewItem As String) As Boolean
    End Function

    <DllImport("user32.dll")>
    Private Shared Function CheckMenuItem(hMenu As IntPtr, uIDCheckItem As Integer, uCheck As Integer) As Integer
    End Function

    Private _form As Form
    ''' <summary>
    ''' One hook is used for the component's whole life and is moved to the current form handle on
    ''' each Install.
    ''' </summary>
    Private ReadOnly _hook As New MenuHook(Me)

    ''' <summary>The window whose system menu gets the entries.</summary>
    <DefaultValue(GetType(Form), Nothing)>
    Public Property Form As Form
        Get
            Return _form
        End Get
        Set(value As Form)
            ' Detaches from the previous form, so that form no longer triggers Install when its
            ' handle is created.
            If _form IsNot Nothing Then RemoveHandler _form.HandleCreated, AddressOf Form_HandleCreated
            _form = value
            If _form Is Nothing Then Exit Property
            AddHandler _form.HandleCreated, AddressOf Form_HandleCreated
            ' If the handle already exists, HandleCreated has already fired, so the entries are
            ' installed now. Otherwise each HandleCreated, including one after the handle is
            ' recreated, appends them to the new window's menu.
            If _form.IsHandleCreated Then Me.Install()
        End Set
    End Property

    Private Sub Form_HandleCreated(sender As Object, e As EventArgs)
        Me.Install()
    End Sub

    Private Shared Function IsUser32Available() As Boolean
        ' The user32 calls are made only when the platform reports Win32NT.
        Return Environment.OSVersion.Platform = PlatformID.Win32NT
    End Function

    Private Sub Install()
        If Not IsUser32Available() Then Exit Sub
        Dim menu As IntPtr = GetSystemMenu(_form.Handle, False)
        AppendMenu(menu, MF_SEPARATOR, IntPtr.Zero, Nothing)
        AppendMenu(menu, MF_STRING Or If(_form.TopMost, MF_CHECKED, MF_UNCHECKED), New IntPtr(ID_ALWAYSONTOP), "Always on Top")
        AppendMenu(menu, MF_STRING, New IntPtr(ID_ABOUT), "About...")
        ' A NativeWindow holds one handle at a time, and assigning a second while one is held
        ' fails, so any previous handle is released first.
        If _hook.Handle <> IntPtr.Zero Then _hook.ReleaseHandle()
        _hook.AssignHandle(_form.Handle)
    End Sub

    ''' <summary>Handles a system-menu command; True when it was one of the added entries.</summary>
    Private Function OnSystemCommand(command As Integer) As Boolean
        Select Case command
            Case ID_ALWAYSONTOP
                ' TopMost changes before the event is raised, so handlers already see the new
                ' value in OnTop.
                _form.TopMost = Not _form.TopMost
                RaiseEvent AlwaysOnTopChanged(Me, New AlwaysOnTopChangedEventArgs(_form.TopMost))
                ' True makes WndProc swallow the message, so default processing never sees the
                ' added command.
                Return True
            Case ID_ABOUT
                RaiseEvent AboutClick(Me, EventArgs.Empty)
                Return True
        End Select
        ' Other commands, such as move or close, return False and go on to the form's normal
        ' handling.
        Return False
    End Function

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then
            If _hook.Handle <> IntPtr.Zero Then _hook.ReleaseHandle()
            ' Going through the property setter removes the HandleCreated handler.
            Me.Form = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>Listens to the form's messages for the added menu entries.</summary>
    Private Class MenuHook
        Inherits NativeWindow

        Private ReadOnly _owner As SystemMenu

        Public Sub New(owner As SystemMenu)
            _owner = owner
        End Sub

        Protected Overrides Sub WndProc(ByRef m As Message)
            ' The system uses the low four bits of wParam internally. For example, &H1F13 masks to
            ' &H1F10, which is Always on Top.
            If m.Msg = WM_SYSCOMMAND AndAlso _owner.OnSystemCommand(m.WParam.ToInt32 And &HFFF0) Then Exit Sub
            ' WM_INITMENUPOPUP arrives before a menu opens, so the check mark is refreshed every
            ' time the menu is shown.
            If m.Msg = WM_INITMENUPOPUP AndAlso _owner._form IsNot Nothing Then
                ' Keeps the check mark in step with TopMost, which settings may also change.
                CheckMenuItem(GetSystemMenu(_owner._form.Handle, False), ID_ALWAYSONTOP,
                              MF_BYCOMMAND Or If(_owner._form.TopMost, MF_CHECKED, MF_UNCHECKED))
            End If
            ' Every message except a handled command reaches the base, so the form otherwise
            ' behaves as usual.
            MyBase.WndProc(m)
        End Sub
    End Class

End Class
