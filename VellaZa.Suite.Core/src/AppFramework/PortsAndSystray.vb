' Holds two app components that each keep a link to their owning App. Ports runs a single-instance
' named-pipe server on a background thread: Start checks Mode and Name and spawns the thread, the
' thread creates the pipe and waits for one client, and Stop disconnects, disposes and aborts.
' Systray wraps a Windows Forms NotifyIcon. Its setters store values in fields and push them to
' the icon only once it exists, and Enabled creates or tears the icon down. Icon events go to the
' App's RaiseEvent methods, while a Resize handler on the main form and left clicks on the icon
' hide or show the window through IsMainWindowInSystray.
Imports VellaZa.Suite.Core.AppFramework.Settings
Imports VellaZa.Suite.Core.ExtensionMethodsStringEmpty
Imports VellaZa.Suite.FileSystem
Imports Newtonsoft

Namespace AppFramework
    ''' <summary>
    ''' Represents a Port.
    ''' </summary>
    <ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
    <Json.JsonObject(Json.MemberSerialization.OptIn)>
    Public NotInheritable Class Ports

        ''' <summary>
        ''' Specifies the possible modes of a Port.
        ''' </summary>
        <ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Enum Modes
            ''' <summary>
            ''' The Port is disabled.
            ''' </summary>
            Disabled

            ''' <summary>
            ''' The Port is available only to the current user.
            ''' </summary>
            [Private]

            ''' <summary>
            ''' The Port is available to any user.
            ''' </summary>
            [Public]
        End Enum

        ''' <summary>
        ''' Worker thread created anew by each Start call; Stop aborts the one stored by the latest
        ''' call.
        ''' </summary>
        Private _pipeServerThread As System.Threading.Thread
        ''' <summary>
        ''' Assigned on the worker thread inside doStart, not in Start, so it stays Nothing until
        ''' that thread has run; Stop treats Nothing as not started.
        ''' </summary>
        Private _pipeServer As System.IO.Pipes.NamedPipeServerStream

        ''' <summary>
        ''' Back-reference to the owning App, excluded from XML, JSON and data-contract
        ''' serialization so the link is never written out; the constructor taking an App sets it,
        ''' the parameterless one leaves it Nothing.
        ''' </summary>
        <Xml.Serialization.XmlIgnore>
        <Json.JsonIgnore>
        <Runtime.Serialization.IgnoreDataMember>
        Friend _parent As App
        ''' <summary>
        ''' Disabled by default, so Start returns at once until a caller picks Private or Public;
        ''' Start treats those two values alike.
        ''' </summary>
        Private _mode As Modes = Modes.Disabled
        ''' <summary>
        ''' Used as the pipe name; an empty value makes Start throw once Mode is not Disabled.
        ''' </summary>
        Private _name As String = ""

        Public Sub New(ByVal app As App)
            _parent = app
        End Sub

        ''' <summary>
        ''' Creates a new instance of the <see cref="Ports" /> class.
        ''' </summary>
        Public Sub New()
            'Nothing
        End Sub

        ''' <summary>
        ''' Gets the parent of the current Port object.
        ''' </summary>
        <Xml.Serialization.XmlIgnore>
        <Json.JsonIgnore>
        <Runtime.Serialization.IgnoreDataMember>
        Public ReadOnly Property Parent As App
            Get
                Return _parent
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets a value specifying the current Port's mode.
        ''' </summary>
        <ComponentModel.Category("")>
        <ComponentModel.DefaultValue(GetType(Modes), "Disabled")>
        <ComponentModel.Description("")>
        <ComponentModel.Browsable(True)>
        Public Property Mode As Modes
            Get
                Return _mode
            End Get
            Set(value As Modes)
                _mode = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the name of the current Port.
        ''' </summary>
        <ComponentModel.Category("")>
        <ComponentModel.DefaultValue("")>
        <ComponentModel.Description("")>
        <ComponentModel.Browsable(True)>
        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
            End Set
        End Property

        Public Sub Start()
            ' Checked before the name, so a disabled port with no name neither starts nor throws.
            If _mode = Modes.Disabled Then Return
            ' The empty-name case is reported as ArgumentNullException, with the property name as
            ' the parameter name.
            If _name.IsEmpty Then Throw New ArgumentNullException("Name", "The Name property needs to be set.")
            ' Each call makes and stores a new thread running doStart, which is where the pipe
            ' itself gets built.
            _pipeServerThread = New Threading.Thread(AddressOf doStart)
            With _pipeServerThread
                .Name = "IPC Server"
                ' A background thread does not keep the process alive, so a port still waiting for
                ' a client does not block exit.
                .IsBackground = True
                .Priority = Threading.ThreadPriority.BelowNormal
                .Start()
            End With
        End Sub

        Public Sub [Stop]()
            If _pipeServer Is Nothing Then Return
            If _pipeServer.IsConnected Then _pipeServer.Disconnect()
            ' If doStart is still blocked waiting for a client, any exception the wait raises
            ' after this is caught there.
            _pipeServer.Dispose()
            _pipeServerThread.Abort()
        End Sub

        ''' <summary>
        ''' DebuggerStepThrough makes the debugger step over this method rather than into it.
        ''' </summary>
        <Diagnostics.DebuggerStepThrough>
        Private Sub doStart()
            ' Allows at most one server instance, so a second server with the same name cannot be
            ' created while this one exists. Message mode keeps each write as one message.
            ' Message mode exists on Windows only (Mono elsewhere throws PlatformNotSupportedException), so other platforms use byte mode.
            _pipeServer = New System.IO.Pipes.NamedPipeServerStream(_name, System.IO.Pipes.PipeDirection.InOut, 1, If(Environment.OSVersion.Platform = PlatformID.Win32NT, System.IO.Pipes.PipeTransmissionMode.Message, System.IO.Pipes.PipeTransmissionMode.Byte), System.IO.Pipes.PipeOptions.Asynchronous)
            Try
                ' Blocks the worker thread until one client connects; any exception from the wait
                ' is caught and ignored, after which the method returns and the thread ends.
                _pipeServer.WaitForConnection()
            Catch ex As Exception
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Represents a Systray component.
    ''' </summary>
    <Serializable>
    <ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
    Public Class Systray
        Implements IDisposable

        ''' <summary>
        ''' Owning App; every event forwarder and the window methods go through it, so those need
        ''' the App-taking constructor. Kept out of all three serializers.
        ''' </summary>
        <Xml.Serialization.XmlIgnore>
        <Json.JsonIgnore>
        <Runtime.Serialization.IgnoreDataMember>
        Friend _parent As App
        ''' <summary>
        ''' Created by Initialize and disposed and cleared when Enabled is set to False; while it is
        ''' Nothing the setters only store their value.
        ''' </summary>
        Private _notifyIcon As System.Windows.Forms.NotifyIcon
        Private _enabled As Boolean
        ''' <summary>
        ''' True by default, so an icon created by Initialize is visible unless Visible was set to
        ''' False first.
        ''' </summary>
        Private _visible As Boolean = True
        ''' <summary>
        ''' Empty means Initialize shows the application name from the App settings as the tooltip.
        ''' </summary>
        Private _text As String = ""
        Private _bitmap As System.Drawing.Bitmap
        Private _contextMenuStrip As System.Windows.Forms.ContextMenuStrip
        ''' <summary>
        ''' Separate from _contextMenuStrip although both feed the same NotifyIcon.ContextMenuStrip;
        ''' Initialize applies only _contextMenuStrip.
        ''' </summary>
        Private _contextMenu As System.Windows.Forms.ContextMenuStrip
        Private _hideToSystrayOnMinimise As Boolean
        ''' <summary>
        ''' Only the IsMainWindowInSystray setter writes this, also for the minimise handler.
        ''' ShowWindow, HideWindow and ToggleWindow leave it unchanged.
        ''' </summary>
        Private _isMainWindowInSystray As Boolean
        ''' <summary>
        ''' The form whose Resize event is watched, set through SetMainForm; the show, hide and
        ''' toggle methods use the App's MainForm instead, so the two can differ.
        ''' </summary>
        Private _mainForm As System.Windows.Forms.Form
        ''' <summary>
        ''' True while Form_Resize is attached to _mainForm, so the handler is not attached twice
        ''' and is only removed when attached.
        ''' </summary>
        Private _mainFormHandlersAttached As Boolean

        Public Sub New(app As App)
            _parent = app
        End Sub

        ''' <summary>
        ''' Creates a new instance of the <see cref="Systray" /> class.
        ''' </summary>
        Public Sub New()
            'Nothing
        End Sub

        ''' <summary>
        ''' Gets the parent of the current Systray object.
        ''' </summary>
        <Xml.Serialization.XmlIgnore>
        <Json.JsonIgnore>
        <Runtime.Serialization.IgnoreDataMember>
        Protected Friend ReadOnly Property Parent As App
            Get
                Return _parent
            End Get
        End Property

        ''' <summary>
        ''' Gets the <see cref="System.Windows.Forms.NotifyIcon" /> object this Systray is based on.
        ''' </summary>
        <Xml.Serialization.XmlIgnore>
        <Json.JsonIgnore>
        <Runtime.Serialization.IgnoreDataMember>
        Public ReadOnly Property NotifyIcon As System.Windows.Forms.NotifyIcon
            Get
                ' Nothing until Initialize runs, and again after Enabled is set to False.
                Return _notifyIcon
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets a value indicating whether the Systray is initialized.
        ''' </summary>
        <ComponentModel.Category("Appearence")>
        <ComponentModel.DefaultValue(False)>
        <ComponentModel.Description("")>
        <ComponentModel.Browsable(True)>
        <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                ' The flag is stored first, so with no parent the value is kept but no icon is
                ' created or removed.
                _enabled = value
                If _parent Is Nothing Then Return
                If _enabled Then
                    ' Setting True while an icon already exists leaves it as is; only a missing
                    ' icon is created.
                    If _notifyIcon Is Nothing Then
                        Initialize()
                        Return
                    End If
                Else
                    ' Turning off an icon that was never created does nothing.
                    If _notifyIcon Is Nothing Then Return
                    'deinitialize
                    RemoveHandlers()
                    ' Handlers are detached before disposal, then the field is cleared so the
                    ' setters stop writing to the disposed icon and a later Enabled = True builds
                    ' a new one.
                    _notifyIcon.Dispose()
                    _notifyIcon = Nothing
                End If
            End Set
        End Property


        ''' <summary>
        ''' Gets or sets the Systray's visiblibity.
        ''' </summary>
        <ComponentModel.Category("Appearence")>
        <ComponentModel.DefaultValue(True)>
        <ComponentModel.Description("")>
        <ComponentModel.Browsable(True)>
        <Xml.Serialization.XmlIgnore>
        <Json.JsonIgnore>
        <Runtime.Serialization.IgnoreDataMember>
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                ' Stored even with no icon, so Initialize applies it when the icon is created;
                ' Text, Image and both menu properties follow the same store-then-apply pattern.
                _visible = value
                If _notifyIcon Is Nothing Then Return
                _notifyIcon.Visible = _visible
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the text that is displayed when the mouse pointer rests on the notification area icon.
        ''' </summary>
        <ComponentModel.Category("Appearence")>
        <ComponentModel.DefaultValue("")>
        <ComponentModel.Description("")>
        <ComponentModel.Browsable(True)>
        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                If _notifyIcon Is Nothing Then Return
                ' Unlike Initialize, this writes the text as given: setting Text to an empty
                ' string on a live icon leaves an empty tooltip rather than the application name.
                _notifyIcon.Text = _text
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the current icon image.
        ''' </summary>
        <ComponentModel.Category("Appearence")>
        <ComponentModel.DefaultValue(GetType(Drawing.Bitmap), Nothing)>
        <ComponentModel.Description("")>
        <ComponentModel.Browsable(True)>
        <Xml.Serialization.XmlIgnore>
        <Json.JsonIgnore>
        <Runtime.Serialization.IgnoreDataMember>
        Public Property Image As System.Drawing.Bitmap
            Get
                Return _bitmap
            End Get
            Set(value As System.Drawing.Bitmap)
                _bitmap = value
                If _notifyIcon Is Nothing Then Return
                If _bitmap Is Nothing Then
                    _notifyIcon.Icon = Nothing
                Else
                    ' Icon.FromHandle wraps a new HICON taken from the bitmap, so each set builds
                    ' a fresh icon from the current pixels.
                    _notifyIcon.Icon = System.Drawing.Icon.FromHandle(_bitmap.GetHicon)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the ContextMenu to be displayed on right click.
        ''' </summary>
        <ComponentModel.Category("Behavior")>
        <ComponentModel.DefaultValue(GetType(System.Windows.Forms.ContextMenuStrip), Nothing)>
        <ComponentModel.Description("")>
        <ComponentModel.Browsable(True)>
        <Xml.Serialization.XmlIgnore>
        <Json.JsonIgnore>
        <Runtime.Serialization.IgnoreDataMember>
        Public Property ContextMenuStrip As System.Windows.Forms.ContextMenuStrip
            Get
                Return _contextMenuStrip
            End Get
            Set(value As System.Windows.Forms.ContextMenuStrip)
                _contextMenuStrip = value
                If _notifyIcon Is Nothing Then Return
                ' Shares the NotifyIcon property with ContextMenu, so whichever of the two was set
                ' last while the icon exists is the menu shown.
                _notifyIcon.ContextMenuStrip = _contextMenuStrip
            End Set
        End Property

        ''' <summary>
        ''' Not applied by Initialize: after the icon is recreated, the menu comes from
        ''' ContextMenuStrip until this property is set again.
        ''' </summary>
        <ComponentModel.Category("Behavior")>
        <ComponentModel.DefaultValue(GetType(System.Windows.Forms.ContextMenuStrip), Nothing)>
        <ComponentModel.Description("")>
        <ComponentModel.Browsable(True)>
        <Xml.Serialization.XmlIgnore>
        <Json.JsonIgnore>
        <Runtime.Serialization.IgnoreDataMember>
        Public Property ContextMenu As System.Windows.Forms.ContextMenuStrip
            Get
                Return _contextMenu
            End Get
            Set(value As System.Windows.Forms.ContextMenuStrip)
                _contextMenu = value
                If _notifyIcon Is Nothing Then Return
                _notifyIcon.ContextMenuStrip = _contextMenu
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets whether to hide the app to systray when clicking on the Minimise button instead.
        ''' </summary>
        <ComponentModel.Category("Behavior")>
        <ComponentModel.DefaultValue(False)>
        <ComponentModel.Description("")>
        <ComponentModel.Browsable(True)>
        Public Property HideToSystrayOnMinimise As Boolean
            Get
                Return _hideToSystrayOnMinimise
            End Get
            Set(value As Boolean)
                ' Read when the icon is left-clicked and when the main form is minimised.
                _hideToSystrayOnMinimise = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets a value indicating whether the window is currently in Systray mode.
        ''' </summary>
        <ComponentModel.Category("Behavior")>
        <ComponentModel.DefaultValue(False)>
        <Json.JsonIgnore>
        <ComponentModel.Description("")>
        <ComponentModel.Browsable(True)>
        Public Property IsMainWindowInSystray As Boolean
            Get
                Return _isMainWindowInSystray
            End Get
            Set(value As Boolean)
                ' Every assignment hides or shows the window, even when the value is unchanged, so
                ' each one also raises the App's minimised-to-systray event and throws when the
                ' App has no main form.
                _isMainWindowInSystray = value
                If _isMainWindowInSystray Then
                    'hide window
                    HideWindow()
                Else
                    'show window
                    ShowWindow()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Decides by the form's Visible state, not by IsMainWindowInSystray: a visible form is
        ''' hidden and a hidden one is shown.
        ''' </summary>
        Public Sub ToggleWindow()
            ' Like ShowWindow and HideWindow, this fails fast with InvalidOperationException when
            ' the App has no main form.
            If _parent.MainForm Is Nothing Then Throw New InvalidOperationException("The MainForm property must not be null (Nothing in Visual Basic). Please set it before calling this method.")
            If _parent.MainForm.Visible Then
                HideWindow()
            Else
                ShowWindow()
            End If
        End Sub

        Public Sub ShowWindow()
            If _parent.MainForm Is Nothing Then Throw New InvalidOperationException("The MainForm property must not be null (Nothing in Visual Basic). Set it before calling this method.")
            ' Shows the form, then restores it from the Minimized state that HideWindow leaves it
            ' in.
            _parent.MainForm.Show()
            _parent.MainForm.WindowState = FormWindowState.Normal
            ' Raises the event with False on every call, even if the form was already visible.
            _parent.RaiseEvent_MainForm_MinimisedToSystray(_parent, New App.MainFormMinimisedToSystrayEventArgs(False))
        End Sub

        ''' <summary>
        ''' Minimises before hiding, so ShowWindow's restore to Normal takes effect later, then
        ''' raises the event with True. Assigning Minimized raises Resize, so with SetMainForm's
        ''' handler attached and HideToSystrayOnMinimise set, Form_Resize calls back into this method.
        ''' </summary>
        Public Sub HideWindow()
            If _parent.MainForm Is Nothing Then Throw New InvalidOperationException("The MainForm property must not be null (Nothing in Visual Basic). Please set it before calling this method.")
            'hide window
            If _parent.MainForm.WindowState <> FormWindowState.Minimized Then _parent.MainForm.WindowState = FormWindowState.Minimized
            ' When reached from Form_Resize the form is already minimised, so the check above
            ' skips the assignment and Resize is not raised again, which ends the chain here.
            _parent.MainForm.Hide()
            ' The event is raised with the App as sender, not this Systray.
            _parent.RaiseEvent_MainForm_MinimisedToSystray(_parent, New App.MainFormMinimisedToSystrayEventArgs(True))
        End Sub

        ''' <summary>
        ''' Points the Resize watch at a form; passing Nothing only detaches from the previous form.
        ''' </summary>
        Friend Sub SetMainForm(form As System.Windows.Forms.Form)
            ' Must run before the field is overwritten, since it detaches from whatever _mainForm
            ' currently holds.
            RemoveHandlersFromMainForm()
            _mainForm = form
            If _mainForm Is Nothing Then Return
            AddHandlersToMainForm()
        End Sub

        ''' <summary>
        ''' Initializes the systray instance.
        ''' </summary>
        Public Sub Initialize()
            ' Reuses an existing icon, so calling this again re-applies all stored values to it.
            If _notifyIcon Is Nothing Then
                _notifyIcon = New System.Windows.Forms.NotifyIcon
            End If
            ' Falls back to the App's application name when no text is set; with text set,
            ' Settings is not read.
            _notifyIcon.Text = If(_text.IsNotEmpty, _text, _parent.Settings.Application.Name)
            If _bitmap Is Nothing Then
                _notifyIcon.Icon = Nothing
            Else
                _notifyIcon.Icon = System.Drawing.Icon.FromHandle(_bitmap.GetHicon)
            End If
            ' Only ContextMenuStrip is applied here, not ContextMenu.
            _notifyIcon.ContextMenuStrip = _contextMenuStrip
            _notifyIcon.Visible = _visible
            ' Attaches the ten icon event forwarders; Enabled = False and Dispose detach them
            ' through RemoveHandlers.
            AddHandlers()
        End Sub

        ''' <summary>
        ''' Each Systray_ handler passes the NotifyIcon event straight to the matching RaiseEvent
        ''' method on the App, so App listeners see the NotifyIcon as sender.
        ''' </summary>
        Private Sub Systray_Click(sender As Object, e As EventArgs)
            _parent.RaiseEvent_Systray_Click(sender, e)
        End Sub

        Private Sub Systray_DoubleClick(sender As Object, e As EventArgs)
            _parent.RaiseEvent_Systray_DoubleClick(sender, e)
        End Sub

        Private Sub Systray_MouseClick(sender As Object, e As Windows.Forms.MouseEventArgs)
            _parent.RaiseEvent_Systray_MouseClick(sender, e)
            ' Left click flips IsMainWindowInSystray when the parent's Systray has
            ' HideToSystrayOnMinimise set. With the flag False, a click sets it True and
            ' HideWindow runs; the next click sets it False and ShowWindow runs. Other buttons
            ' only raise the event.
            If e.Button = MouseButtons.Left AndAlso _parent.Systray._hideToSystrayOnMinimise Then IsMainWindowInSystray = Not IsMainWindowInSystray
        End Sub

        Private Sub Systray_MouseDoubleClick(sender As Object, e As Windows.Forms.MouseEventArgs)
            _parent.RaiseEvent_Systray_MouseDoubleClick(sender, e)
        End Sub

        Private Sub Systray_MouseDown(sender As Object, e As Windows.Forms.MouseEventArgs)
            _parent.RaiseEvent_Systray_Mousedown(sender, e)
        End Sub

        Private Sub Systray_MouseMove(sender As Object, e As Windows.Forms.MouseEventArgs)
            _parent.RaiseEvent_Systray_Mousemove(sender, e)
        End Sub

        Private Sub Systray_MouseUp(sender As Object, e As Windows.Forms.MouseEventArgs)
            _parent.RaiseEvent_Systray_MouseUp(sender, e)
        End Sub

        Private Sub Systray_BalloonTipShown(sender As Object, e As EventArgs)
            _parent.RaiseEvent_Systray_BalloonTipShown(sender, e)
        End Sub

        Private Sub Systray_BalloonTipClicked(sender As Object, e As EventArgs)
            _parent.RaiseEvent_Systray_BalloonTipClicked(sender, e)
        End Sub

        Private Sub Systray_BalloonTipClosed(sender As Object, e As EventArgs)
            _parent.RaiseEvent_Systray_BalloonTipClosed(sender, e)
        End Sub

        Private Sub Form_Resize(sender As Object, e As EventArgs)
            ' Any resize that does not end minimised, and any resize while HideToSystrayOnMinimise
            ' is off, is ignored.
            If _mainForm.WindowState <> FormWindowState.Minimized OrElse Not _hideToSystrayOnMinimise Then Return
            ' Goes through the property setter, so the flag becomes True and HideWindow hides the
            ' already minimised form.
            IsMainWindowInSystray = True
        End Sub

        ''' <summary>
        ''' Each AddHandler here has a matching RemoveHandler below; an event added to one list
        ''' needs the same entry in the other so that disabling detaches everything.
        ''' </summary>
        Private Sub AddHandlers()
            AddHandler _notifyIcon.Click, AddressOf Systray_Click
            AddHandler _notifyIcon.DoubleClick, AddressOf Systray_DoubleClick
            AddHandler _notifyIcon.MouseClick, AddressOf Systray_MouseClick
            AddHandler _notifyIcon.MouseDoubleClick, AddressOf Systray_MouseDoubleClick
            AddHandler _notifyIcon.MouseDown, AddressOf Systray_MouseDown
            AddHandler _notifyIcon.MouseMove, AddressOf Systray_MouseMove
            AddHandler _notifyIcon.MouseUp, AddressOf Systray_MouseUp
            AddHandler _notifyIcon.BalloonTipShown, AddressOf Systray_BalloonTipShown
            AddHandler _notifyIcon.BalloonTipClicked, AddressOf Systray_BalloonTipClicked
            AddHandler _notifyIcon.BalloonTipClosed, AddressOf Systray_BalloonTipClosed
        End Sub

        Private Sub RemoveHandlers()
            RemoveHandler _notifyIcon.Click, AddressOf Systray_Click
            RemoveHandler _notifyIcon.DoubleClick, AddressOf Systray_DoubleClick
            RemoveHandler _notifyIcon.MouseClick, AddressOf Systray_MouseClick
            RemoveHandler _notifyIcon.MouseDoubleClick, AddressOf Systray_MouseDoubleClick
            RemoveHandler _notifyIcon.MouseDown, AddressOf Systray_MouseDown
            RemoveHandler _notifyIcon.MouseMove, AddressOf Systray_MouseMove
            RemoveHandler _notifyIcon.MouseUp, AddressOf Systray_MouseUp
            RemoveHandler _notifyIcon.BalloonTipShown, AddressOf Systray_BalloonTipShown
            RemoveHandler _notifyIcon.BalloonTipClicked, AddressOf Systray_BalloonTipClicked
            RemoveHandler _notifyIcon.BalloonTipClosed, AddressOf Systray_BalloonTipClosed
        End Sub

        Private Sub AddHandlersToMainForm()
            ' If a handler is already attached it is removed first, so the form never holds
            ' Form_Resize twice.
            If _mainFormHandlersAttached AndAlso _mainForm IsNot Nothing Then RemoveHandlersFromMainForm()
            If _mainForm Is Nothing Then Return
            AddHandler _mainForm.Resize, AddressOf Form_Resize
            _mainFormHandlersAttached = True
        End Sub

        Private Sub RemoveHandlersFromMainForm()
            ' The flag is cleared even when no form is set, so the next attach always proceeds.
            If _mainFormHandlersAttached AndAlso _mainForm IsNot Nothing Then RemoveHandler _mainForm.Resize, AddressOf Form_Resize
            _mainFormHandlersAttached = False
        End Sub

#Region "IDisposable Support"
        ''' <summary>
        ''' Set after the first Dispose call; later calls find it True and skip the cleanup.
        ''' </summary>
        Private disposedValue As Boolean ' To detect redundant calls

        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' Only when an icon exists are its handlers and the form's Resize handler
                    ' detached; the icon is hidden and its image cleared before it is disposed.
                    If _notifyIcon IsNot Nothing Then
                        RemoveHandlers()
                        RemoveHandlersFromMainForm()
                        _notifyIcon.Visible = False
                        _notifyIcon.Icon = Nothing
                        _notifyIcon.Dispose()
                    End If
                    If _bitmap IsNot Nothing Then
                        ' Only the reference is dropped; Dispose is not called on the bitmap here.
                        _bitmap = Nothing
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            ' Tells the runtime not to finalize this object, following the standard dispose
            ' pattern.
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class
End Namespace
