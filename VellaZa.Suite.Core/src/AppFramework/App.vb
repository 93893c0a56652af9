' Builds and runs a Windows Forms application environment. The constructor creates the settings,
' statistics, language, plugin, logging, systray, port, location and form helpers, reads the
' startup parameters, and sets a start state from the single-instance mutex, the expiry date and
' the assembly token check. Initialize must come next. It logs system details, hooks optional
' events, lays out and creates the data folders, starts profile optimisation, applies a pending
' restore archive, and then loads system, statistical, custom and plugin data. Run registers the
' main form, starts the ports and enters the message loop; when the loop returns it calls Exit,
' which saves everything unless saving is switched off, releases the mutex and then exits or
' restarts the process.
Imports System.IO
Imports System.Reflection
Imports VellaZa.Suite.Core.AppFramework.Languages
Imports VellaZa.Suite.Core.ExtensionMethods
Imports VellaZa.Suite.Core.ExtensionMethodsStringEmpty
Imports Newtonsoft.Json

Namespace AppFramework

    ''' <summary>
    ''' Represents an application environment and provides methods of accessing general parts of the framework.
    ''' </summary>
    ''' <remarks></remarks>
    <JsonObject(MemberSerialization:=MemberSerialization.OptIn)>
    Public Class App
        Implements IDisposable

        ''' <summary>
        ''' Set by Initialize when a custom settings type is supplied. Whether it is set later
        ''' decides if custom settings are loaded, returned from Initialize and saved on Exit.
        ''' </summary>
        Private customSettingsType As Type = Nothing
        ''' <summary>
        ''' Checked by Run, which refuses to start while it is False. Only Initialize sets it, and
        ''' only after every loading step has finished.
        ''' </summary>
        Private isInitialized As Boolean = False
        ''' <summary>
        ''' Named after AppId and created only when single-instance mode is on and the "nomutex"
        ''' parameter is absent. Exit releases it and Dispose disposes it.
        ''' </summary>
        Private mutex As System.Threading.Mutex
        Friend Property LoggingForm As Metro.Forms.LogMetroForm
        Friend Property ThemeEditorForm As VellaZa.Suite.Core.AppFramework.Forms.Editors.ThemeEditor
        Friend Property LanguageEditorForm As VellaZa.Suite.Core.AppFramework.Forms.Editors.LanguageEditor
        ''' <summary>
        ''' Initialize only overwrites it when a host is actually passed, so a later call with
        ''' Nothing keeps the earlier host.
        ''' </summary>
        Private _pluginHost As Plugins.PluginHost
        Public ReadOnly Property PluginHost() As Plugins.PluginHost
            Get
                Return _pluginHost
            End Get
        End Property
        ''' <summary>
        ''' Declared WithEvents so the Handles clauses on userIdleComponent_UserIdle and
        ''' userIdleComponent_UserWakeUp attach automatically when SetupEvents assigns an instance.
        ''' </summary>
        Private WithEvents userIdleComponent As VellaZa.Suite.Core.AppFramework.Forms.Controls.Components.UserIdle
        ''' <summary>
        ''' Filled by the Mutex constructor's output argument and True when this process owns the
        ''' named mutex. Exit checks it so that only the owning instance calls ReleaseMutex, then
        ''' clears it so a second Exit skips the release.
        ''' </summary>
        Private mutexIsOurs As Boolean

#Region "   === Events ==="

        ''' <summary>
        ''' Raised through userIdleComponent, which exists only when UserIdleEventInterval is above
        ''' zero.
        ''' </summary>
        Public Event UserIdle(sender As Object, e As UserIdleEventArgs)
        Public Event UserWakeUp(sender As Object, e As UserWakeUpEventArgs)

        ''' <summary>
        ''' Raised near the start of Exit, before anything is saved, and carries whether a restart
        ''' is pending.
        ''' </summary>
        Public Event ApplicationExiting(sender As Object, e As ApplicationExitingEventArgs)
        Public Event ApplicationExit(sender As Object, e As ApplicationExitEventArgs)
        ''' <summary>
        ''' Raised only when EnableEvents led SetupEvents to hook the NetworkChange events.
        ''' NetworkChange raises its events on a background thread, so handlers that touch forms
        ''' have to marshal back to the UI thread.
        ''' </summary>
        Public Event ApplicationNetworkAddressChanged(sender As Object, e As EventArgs)
        Public Event ApplicationNetworkAvailabilityChanged(sender As Object, e As EventArgs)
        ''' <summary>
        ''' AppPathsSetup is raised at the end of every SetupPaths call. AppPathsCreated is raised
        ''' by CreatePaths and by CreatePathsCustom.
        ''' </summary>
        Public Event AppPathsSetup(sender As Object, e As AppPathsSetupEventArgs)
        Public Event AppPathsCreated(sender As Object, e As AppPathsCreatedEventArgs)

        '   Systray
        Public Event MainForm_MinimisedToSystray(sender As Object, e As MainFormMinimisedToSystrayEventArgs)
        ''' <summary>
        ''' Visual Basic allows RaiseEvent only inside the declaring class. These Protected Friend
        ''' helpers let other framework types, such as the systray wrapper, raise the systray events
        ''' on the application's behalf.
        ''' </summary>
        Protected Friend Sub RaiseEvent_MainForm_MinimisedToSystray(sender As Object, e As MainFormMinimisedToSystrayEventArgs)
            RaiseEvent MainForm_MinimisedToSystray(sender, e)
        End Sub
        Public Event Systray_Click(sender As Object, e As System.EventArgs)
        Protected Friend Sub RaiseEvent_Systray_Click(sender As Object, e As System.EventArgs)
            RaiseEvent Systray_Click(sender, e)
        End Sub
        Public Event Systray_DoubleClick(sender As Object, e As System.EventArgs)
        Protected Friend Sub RaiseEvent_Systray_DoubleClick(sender As Object, e As System.EventArgs)
            RaiseEvent Systray_DoubleClick(sender, e)
        End Sub
        Public Event Systray_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Protected Friend Sub RaiseEvent_Systray_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)
            RaiseEvent Systray_MouseClick(sender, e)
        End Sub
        Public Event Systray_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Protected Friend Sub RaiseEvent_Systray_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)
            RaiseEvent Systray_MouseDoubleClick(sender, e)
        End Sub
        Public Event Systray_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Protected Friend Sub RaiseEvent_Systray_Mousedown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
            RaiseEvent Systray_MouseDown(sender, e)
        End Sub
        Public Event Systray_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Protected Friend Sub RaiseEvent_Systray_Mousemove(sender As Object, e As System.Windows.Forms.MouseEventArgs)
            RaiseEvent Systray_MouseMove(sender, e)
        End Sub
        Public Event Systray_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Protected Friend Sub RaiseEvent_Systray_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs)
            RaiseEvent Systray_MouseUp(sender, e)
        End Sub
        Public Event Systray_BalloonTipShown(sender As Object, e As System.EventArgs)
        Protected Friend Sub RaiseEvent_Systray_BalloonTipShown(sender As Object, e As System.EventArgs)
            RaiseEvent Systray_BalloonTipShown(sender, e)
        End Sub
        Public Event Systray_BalloonTipClicked(sender As Object, e As System.EventArgs)
        Protected Friend Sub RaiseEvent_Systray_BalloonTipClicked(sender As Object, e As System.EventArgs)
            RaiseEvent Systray_BalloonTipClicked(sender, e)
        End Sub
        Public Event Systray_BalloonTipClosed(sender As Object, e As System.EventArgs)
        Protected Friend Sub RaiseEvent_Systray_BalloonTipClosed(sender As Object, e As System.EventArgs)
            RaiseEvent Systray_BalloonTipClosed(sender, e)
        End Sub

#End Region

        ''' <summary>
        ''' Protected Friend so the framework's other types can reach the parsed parameters,
        ''' settings, plugins, languages and logging directly.
        ''' </summary>
        Protected Friend _parameters As Parameters
        Protected Friend _settings As AppFramework.Settings.AppSettings

        ''' <summary>
        ''' Initialize replaces it with the instance loaded from the statistics file when one
        ''' exists. Run and Exit update its launch count and its durations.
        ''' </summary>
        Private _statistics As AppFramework.Settings.StatisticalSettings
        Private _ports As Ports
        Protected Friend _plugins As AppPlugins
        Protected Friend _languages As AppFramework.Languages.Languages
        Protected Friend _logging As Logging

        Private _mainForm As Form
        <System.Xml.Serialization.XmlIgnore()> _
        <JsonIgnore()> _
        <System.Runtime.Serialization.IgnoreDataMember()> _
        Public Property MainForm() As Form
            Get
                Return _mainForm
            End Get
            Set(ByVal value As Form)
                ' Only the first assignment through this setter succeeds. Run writes the field
                ' directly, so a form passed to Run is used even when one was set here.
                If _mainForm IsNot Nothing Then
                    Throw New InvalidOperationException("The MainForm property cannot be set more than once.")
                End If
                _mainForm = value
            End Set
        End Property

        ''' <summary>
        ''' Created and shown only by the constructor. Run closes it once a main form exists.
        ''' </summary>
        Private _splashForm As Form
        <System.Xml.Serialization.XmlIgnore()> _
        <JsonIgnore()> _
        <System.Runtime.Serialization.IgnoreDataMember()> _
        Public ReadOnly Property SplashForm() As Form
            Get
                Return _splashForm
            End Get
        End Property

        Private _forms As AppFramework.Settings.AppForms

        Private _systray As Systray

        ''' <summary>
        ''' Written only in the constructor. It also serves as the name of the single-instance
        ''' mutex.
        ''' </summary>
        Private _appId As String = ""

        ''' <summary>
        ''' Holds one States value at a time. The constructor may move it to AlreadyRunning, Expired
        ''' or InvalidExecutable. Initialize and Run then overwrite it with Ready and Running
        ''' without reading the earlier value, so those start outcomes are only visible between
        ''' construction and Initialize.
        ''' </summary>
        Private _state As States = States.Uninitialised

        Friend _locations As AppFramework.Settings.LocationsSettings
        ''' <summary>
        ''' Set by SetupPaths from the "portable" parameter or the marker file, or by the IsPortable
        ''' setter.
        ''' </summary>
        Friend _isPortable As Boolean
        ''' <summary>
        ''' When True, folder creation, PGO, restores, location cleanup and all saving in Exit are
        ''' skipped.
        ''' </summary>
        Friend _neverSaveAnything As Boolean
        ''' <summary>
        ''' Chooses the file extension in SetupPaths and is passed to the loaders in Initialize. It
        ''' has to be set before Initialize for the file names to match it.
        ''' </summary>
        Private _Serializer As Serializers = Serializers.Json

        ''' <summary>
        ''' Records that SetupEvents attached the application and network handlers, so Dispose knows
        ''' to detach them.
        ''' </summary>
        Private eventsEnabled As Boolean


        ''' <summary>
        ''' The order matters: the helper objects are built first because the following lines read
        ''' settings, parameters and locations through them. The start checks run in sequence, and
        ''' each failing check overwrites _state, so when several apply the last one wins. For
        ''' example, an expired build that also fails the token check ends as InvalidExecutable.
        ''' </summary>
        Public Sub New(appName As String, appId As String, Optional ByVal parameters As String() = Nothing, Optional ByVal splashForm As Type = Nothing, Optional ByVal splashImage As Image = Nothing, Optional ByVal expiry? As DateTime = Nothing, Optional ByVal publicKeyToken As String = Nothing, Optional ByVal overrideAppPathName As String = Nothing)
            _parameters = New Parameters(parameters)
            _settings = New AppFramework.Settings.AppSettings(Me)
            _statistics = New AppFramework.Settings.StatisticalSettings(Me)
            _languages = New AppFramework.Languages.Languages(Me)
            _plugins = New AppPlugins(Me)
            _logging = New Logging(Me)
            _systray = New Systray(Me)
            _ports = New Ports(Me)
            _locations = New AppFramework.Settings.LocationsSettings(Me)

            _forms = New AppFramework.Settings.AppForms(Me)

            Me.Settings.Application._name = appName
            ' Takes the caller's override as given; otherwise it uses the display name passed
            ' through MakeFilesystemLegal. SetupPaths uses it as the folder name under the user's
            ' application data.
            Me.Settings.Application._nameAppPath = If(overrideAppPathName.IsEmpty(), MakeFilesystemLegal(appName), overrideAppPathName)
            _appId = appId

            Me.Settings.About.Title = appName

            ' The "basicui" parameter turns visual styles off even when the settings enable them.
            ' Both this call and SetCompatibleTextRenderingDefault have to run before the first
            ' window is created, which is why they happen in the constructor.
            If Me.Settings.Application.EnableVisualStyles AndAlso Me.Parameters.DoesNotContain("basicui") Then
                Application.EnableVisualStyles()
            End If
            Application.SetCompatibleTextRenderingDefault(Me.Settings.Application.SetCompatibleFontRendering)

            ' Turns statistics off on the constructor's instance. Initialize repeats this after it
            ' replaces that instance with the one loaded from disk.
            If Me.Parameters.Contains("nostats") Then Statistics.TrackStatistics = False

            ' Only the startup folder and the two marker file paths are known at this point. All
            ' data paths are worked out later in SetupPaths.
            Locations.Path._application = Application.StartupPath
            Locations.File._portable = Path.Combine(Locations.Path._application, "portable")
            Locations.File._lock = Path.Combine(Locations.Path._application, "lock")
            ' Hooked before Initialize, so assemblies requested from then on are looked for in the
            ' AssemblyResolves folders, which SetupPaths fills with the plugins folder.
            AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf AppDomain_AssemblyResolve

            If Me.Settings.Application.SingleInstance AndAlso Me.Parameters.DoesNotContain("nomutex") Then
                ' initiallyOwned True requests ownership at creation. If another process already
                ' holds a mutex with this AppId, mutexIsOurs comes back False and the state
                ' becomes AlreadyRunning. The caller decides what to do with that state.
                mutex = New System.Threading.Mutex(True, Me.AppId, mutexIsOurs)
                If Not mutexIsOurs Then
                    _state = States.AlreadyRunning
                End If
            End If

            ' Compared against the local clock. Nothing means there is no expiry.
            If expiry IsNot Nothing AndAlso Date.Now > expiry Then
                _state = States.Expired
            End If

            ' The executing assembly's public key token bytes are turned into text with
            ' ToBasicString and compared with the supplied string. An assembly without a token is
            ' treated as invalid.
            If publicKeyToken.IsNotEmpty() Then
                Dim publicKeyTokenReference As Byte() = Assembly.GetExecutingAssembly().GetName().GetPublicKeyToken()
                If publicKeyTokenReference.IsEmpty() OrElse publicKeyTokenReference.ToBasicString <> publicKeyToken Then
                    _state = States.InvalidExecutable
                End If
            End If

            ' The "delay" value is passed to Thread.Sleep as milliseconds, so delay=2000 blocks
            ' the constructor and the calling thread for two seconds. CInt throws when the value
            ' is not numeric. The state reads UserDelay only while sleeping and then returns to
            ' whatever the earlier checks set.
            If Me.Parameters.Contains("delay") Then
                Dim delayTime As Integer = CInt(Me.Parameters.GetValue("delay", "0"))
                If delayTime > 0 Then
                    Dim previousState As States = _state
                    _state = States.UserDelay
                    Threading.Thread.Sleep(delayTime)
                    _state = previousState
                End If
            End If

            ' The splash appears only when no earlier check changed the state, so an
            ' already-running, expired or invalid start shows no splash. splashForm must be a Form
            ' type with a parameterless constructor for Activator.CreateInstance and the
            ' DirectCast to succeed.
            If Me.Parameters.DoesNotContain(New String() {"hidesplash", "nosplash"}) AndAlso splashForm IsNot Nothing AndAlso _state = States.Uninitialised Then
                _splashForm = DirectCast(Activator.CreateInstance(splashForm), Form)
                ' The image and title are applied only to the framework's own Splash form. Other
                ' splash types are shown as they are.
                If splashImage IsNot Nothing AndAlso TypeOf (_splashForm) Is Forms.Splash Then
                    DirectCast(_splashForm, Forms.Splash).graBackground.Image = splashImage
                    DirectCast(_splashForm, Forms.Splash).graBackground.Title = appName
                End If
                _splashForm.Show()
            End If
        End Sub

#Region "    === Properties:  General ==="
        Public ReadOnly Property Parameters() As Parameters
            Get
                Return _parameters
            End Get
        End Property
        Public ReadOnly Property Settings() As AppFramework.Settings.AppSettings
            Get
                Return _settings
            End Get
        End Property
        Public ReadOnly Property Statistics() As AppFramework.Settings.StatisticalSettings
            Get
                Return _statistics
            End Get
        End Property
        Public ReadOnly Property Ports() As Ports
            Get
                Return _ports
            End Get
        End Property
        Public ReadOnly Property Plugins() As AppPlugins
            Get
                Return _plugins
            End Get
        End Property
        ''' <summary>
        ''' Gets the Languages object responsible for application language management.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Languages() As AppFramework.Languages.Languages
            Get
                Return _languages
            End Get
        End Property
        Public ReadOnly Property Logging() As Logging
            Get
                Return _logging
            End Get
        End Property
#End Region

#Region "    === Properties: User Interface ==="

        Public ReadOnly Property Forms() As AppFramework.Settings.AppForms
            Get
                Return _forms
            End Get
        End Property


        ''' <summary>
        ''' Gets a reference to the application's <see cref="Systray" /> object instance.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Systray() As Systray
            Get
                Return _systray
            End Get
        End Property

#End Region

#Region "    === Properties:  Operational ==="

        ''' <summary>
        ''' Gets the application ID, only used for Windows Environment reservations. This property is set within the constructor only.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlIgnore()> _
        <Newtonsoft.Json.JsonIgnore()> _
        <System.Runtime.Serialization.IgnoreDataMember()> _
        Public ReadOnly Property AppId() As String
            Get
                Return _appId
            End Get
        End Property


        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(GetType(States), "Uninitalised")>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        <System.Runtime.Serialization.IgnoreDataMember()>
        Public Property State() As States
            Get
                Return _state
            End Get
            Set(ByVal value As States)
                ' A public setter, so callers can change the state directly. The constructor,
                ' Initialize and Run also write it.
                _state = value
            End Set
        End Property

        ''' <summary>
        ''' Contains methods and properties that relate to AppPaths, or locations on the file system.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        <JsonIgnore()> _
        <System.Runtime.Serialization.IgnoreDataMember()> _
        Public ReadOnly Property Locations() As AppFramework.Settings.LocationsSettings
            Get
                Return _locations
            End Get
        End Property

        ''' <summary>
        ''' Gets or set whether the application is to run in portable mode.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(False)>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property IsPortable() As Boolean
            Get
                Return _isPortable
            End Get
            Set(ByVal value As Boolean)
                ' Passing True to SetupPaths skips the parameter and marker-file detection, so
                ' this new value is not overwritten. CreatePaths then makes the folders for the
                ' new layout unless NeverSaveAnything is set. The plugins path is recalculated
                ' only when empty, so it keeps its earlier value.
                _isPortable = value
                SetupPaths(True)
                CreatePaths()
            End Set
        End Property

        ''' <summary>
        ''' Indicates if the application should never save any settings, plugins, etc.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.Category("")>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        <System.ComponentModel.DefaultValue(False)>
        Public Property NeverSaveAnything() As Boolean
            Get
                Return _neverSaveAnything
            End Get
            Set(ByVal value As Boolean)
                ' Read by CreatePaths, PerformPGO, PerformRestores, cleanup and Exit. Changing it
                ' after Initialize still affects what Exit saves.
                _neverSaveAnything = value
            End Set
        End Property


        ''' <summary>
        ''' Specifies the serialization method to use.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(GetType(Serializers), "Json")>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property Serializer() As Serializers
            Get
                Return _Serializer
            End Get
            Set(ByVal value As Serializers)
                _Serializer = value
            End Set
        End Property

#End Region

#Region "    === Methods: Public ==="

#Region "            * Initialise and Run"
        '   Initialise

        ''' <summary>
        ''' Initialises the Application environment. This must be called before <see cref="Run(Form)" /> can be used. Returns Type T in the case that you want to specify and use custom settings. <see cref="Initialize()" />.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Initialize(Of T)(ByVal pluginHost As Plugins.PluginHost) As T

            ' The parameterless overload passes NullType as the marker. The check compares only
            ' the simple type name, so any type called NullType counts as no custom settings.
            If GetType(T).Name <> "NullType" Then
                customSettingsType = GetType(T)
            End If
            If pluginHost IsNot Nothing Then
                _pluginHost = pluginHost
            End If

            ' Each startup log call does nothing when logging is disabled. The call after this
            ' block adds an entry with no text or category.
            AddLogEntryIfEnabled(Me.Settings.Application.Name & " v" & Application.ProductVersion, Logging.Levels.Information, "Startup")
            AddLogEntryIfEnabled("    OS: " & My.Computer.Info.OSFullName & " " & My.Computer.Info.OSVersion & " (" & My.Computer.Info.OSPlatform & "; x" & If(Environment.Is64BitOperatingSystem, "64", "86") & "). CPUs: " & Environment.ProcessorCount.ToString() & ".", Logging.Levels.Information, "Startup")
            AddLogEntryIfEnabled("    Memory: " & My.Computer.Info.AvailablePhysicalMemory.ToFormattedFilesize() & " of " & My.Computer.Info.TotalPhysicalMemory.ToFormattedFilesize() & " free.", Logging.Levels.Information, "Startup")
            AddLogEntryIfEnabled("    UI Culture: " & My.Computer.Info.InstalledUICulture.DisplayName, Logging.Levels.Information, "Startup")
            AddLogEntryIfEnabled(Nothing, Logging.Levels.Information, Nothing)

            ' The order is required. SetupPaths fills the locations that CreatePaths, PerformPGO
            ' and PerformRestores use, and the restore runs before any settings file is loaded, so
            ' restored files are the ones that get read.
            SetupEvents()
            SetupPaths()
            CreatePaths()
            PerformPGO()
            PerformRestores()

            ' Registry keys are written only after SetupPaths has filled every location.
            If _locations.SaveLocationsInRegistry Then
                Locations.CreateLocationRegistryKeys()
            End If

            If _settings.Application.EnableLanguages Then
                _languages.Setup()
            End If

            ' The file name comes from SetupPaths and its extension from Serializer. A Nothing
            ' result leads to a fresh SystemSettings. A loaded instance has its _parent set back
            ' to this App.
            Me.Settings.System = AppFramework.Settings.SystemSettings.Load(Me, Locations.File.System, Serializer)

            If Me.Settings.System IsNot Nothing Then
                Me.Settings.System._parent = Me
            Else
                Me.Settings.System = New AppFramework.Settings.SystemSettings(Me)
            End If

            ' Replaces the instance built in the constructor, so the "nostats" override is applied
            ' again to the new object below.
            _statistics = AppFramework.Settings.StatisticalSettings.Load(Locations.File.Statistics, Serializer)
            If _statistics IsNot Nothing Then
                _statistics._parent = Me
            Else
                _statistics = New AppFramework.Settings.StatisticalSettings(Me)
            End If
            If Me.Parameters.Contains("nostats") Then _statistics.TrackStatistics = False

            If customSettingsType IsNot Nothing Then
                ' Load(Of T) returns Nothing when there is nothing to read, and _isCustomFromDisk
                ' records which case happened. The fallback needs customSettingsType to have a
                ' public parameterless constructor.
                Me.Settings.Custom = AppFramework.Settings.AppSettings.Load(Of T)(Me)
                Try
                    Me.Settings._isCustomFromDisk = Me.Settings.Custom IsNot Nothing
                    If Me.Settings.Custom Is Nothing Then
                        Me.Settings.Custom = Activator.CreateInstance(customSettingsType)
                    End If
                Catch ex As Exception
                    Throw ex
                End Try
            End If
            ' EnablePlugins is an enum used here as a condition, so any nonzero mode runs the
            ' update step and then the scan. Elsewhere it is compared against specific PluginModes
            ' values.
            If _settings.Application.EnablePlugins Then
                _plugins.UpdatePlugins()
                _plugins.ScanPlugins()
            End If

            ' Reached only when every step above completed. An exception anywhere earlier leaves
            ' isInitialized False, and Run then refuses to start.
            _state = States.Ready
            isInitialized = True
            ' With no custom type the result is Nothing, which becomes T's default value.
            ' Otherwise it is Settings.Custom cast to T.
            Return If(customSettingsType IsNot Nothing, CType(Me.Settings.Custom, T), Nothing)


        End Function

        Public Function Initialize(Of T)() As T
            ' Overload for custom settings without a plugin host.
            Return Initialize(Of T)(Nothing)
        End Function


        ''' <summary>
        ''' Initialises the Application environment. This must be called before <see cref="Run(Form)" /> can be used.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Initialize()
            ' Passes the NullType marker, so no custom settings are loaded and the returned value
            ' is discarded.
            Initialize(Of NullType)(Nothing)
        End Sub


        Private Class NullType
            ' Serves no other purpose than as a type marker when initialising with no custom settings.
        End Class

        ''' <summary>
        ''' Runs the application on the main message loop. <see cref="Initialize()" /> must be called beforehand.
        ''' </summary>
        ''' <remarks></remarks>
        Public Function Run(Optional ByVal mainForm As Form = Nothing, Optional ByVal mainFormOptions As AppFramework.Settings.AppForms.RegisterFormOptions = AppFramework.Settings.AppForms.RegisterFormOptions.Auto) As Integer

            ' Preconditions are that Initialize has completed and that any supplied form is not
            ' disposed.
            If Not isInitialized Then Throw New InvalidOperationException("The Initialize() method needs to be called before Run().")
            If mainForm IsNot Nothing AndAlso mainForm.IsDisposed Then Throw New InvalidOperationException("mainForm is disposed.")

            ' Runs here rather than in Initialize, so custom paths added to Locations.Path.Custom
            ' between Initialize and Run are created too.
            CreatePathsCustom()

            If mainForm IsNot Nothing Then
                _mainForm = mainForm
            End If
            _state = States.Running

            ' The splash closes only after the main form is registered. With no main form, the
            ' splash stays open.
            If Me.MainForm IsNot Nothing Then
                Me.Forms.Register(Me.MainForm, mainFormOptions)
                If _splashForm IsNot Nothing AndAlso Not _splashForm.IsDisposed Then
                    _splashForm.Close()
                End If
                AddHandler Me.MainForm.FormClosing, AddressOf MainForm_Closing
                ' The systray receives the form only when hide-on-minimise is configured. Exit
                ' clears it either way.
                If _systray.HideToSystrayOnMinimise Then
                    _systray.SetMainForm(_mainForm)
                End If
            End If

            ' Started before the message loop and stopped in Exit.
            Ports.Start()

            ' Counted before the loop starts. Exit measures the session from _lastLaunched.
            _statistics._launchCount += 1
            _statistics._lastLaunched = Date.Now

            ' Blocks until the message loop ends, normally when the main form closes. The shutdown
            ' sequence then runs on every normal return from the loop.
            Application.Run(Me.MainForm)
            Return [Exit]()
        End Function

        ''' <summary>
        ''' The shutdown sequence. Run calls it after the loop ends, and it is public so it can also
        ''' be called directly. It returns Environment.ExitCode.
        ''' </summary>
        Public Function [Exit]() As Integer

            ' Plugins and ApplicationExiting handlers are told first, while settings are still
            ' unsaved, so changes they make are included in the saves below.
            Plugins.NotifyOfShutdown()
            RaiseEvent ApplicationExiting(Me, New ApplicationExitingEventArgs(_settings.System.RestartRequired))

            ' Run sets _lastLaunched, so calling Exit without Run leaves it empty and .Value
            ' throws. For example, a session launched 90 minutes before exit stores 1:30:00 as
            ' _lastDuration and adds it to _totalDuration.
            _statistics._lastExited = Date.Now
            _statistics._lastDuration = Date.Now - _statistics._lastLaunched.Value
            _statistics._totalDuration += _statistics._lastDuration

            ' Plugin settings are skipped when saving is off, or when the plugin mode is the one
            ' that runs plugins without settings.
            If Not _neverSaveAnything AndAlso _settings.Application.EnablePlugins <> AppFramework.Settings.ApplicationSettings.PluginModes.ScanInstantiateInitializeNoSettings Then Plugins.SavePluginsSettings()
            Ports.Stop()
            ' Detaches the FormClosing handler attached in Run and clears the systray's form
            ' reference.
            If MainForm IsNot Nothing Then
                RemoveHandler MainForm.FormClosing, AddressOf MainForm_Closing
                _systray.SetMainForm(Nothing)
            End If
            If LoggingForm IsNot Nothing AndAlso Not LoggingForm.IsDisposed Then
                LoggingForm.Close()
            End If
            ' Custom settings are saved only when a custom type was given, saving is allowed and
            ' Settings.SaveSettings is on. The system and statistics saves below do not check
            ' SaveSettings.
            If customSettingsType IsNot Nothing AndAlso Not _neverSaveAnything AndAlso Settings.SaveSettings Then
                Settings.Save()
            End If

            ' These saves write to the paths set by SetupPaths. Location cleanup runs after them,
            ' and the log is written only when logging is on and at least one entry exists.
            If Not _neverSaveAnything Then
                Me.Settings.System.Save(Of AppFramework.Settings.SystemSettings)(Locations.File.System)
                Me.Statistics.Save(Of AppFramework.Settings.SystemSettings)(Locations.File.Statistics)
                Plugins.Save()
                PerformLocationCleanUp()
                If Settings.Logging.EnableLogging AndAlso Logging.Entries.Count > 0 Then Logging.Save()
            End If

            ' Only the instance that owns the mutex may release it. Clearing mutexIsOurs makes a
            ' repeated Exit skip this step.
            If mutex IsNot Nothing AndAlso mutexIsOurs Then
                mutex.ReleaseMutex()
                mutexIsOurs = False
            End If

            ' Raised after everything is saved, with the restart flag and the current exit code.
            ' Subscribers may also receive this event from Application_Exit when EnableEvents
            ' hooked Application.ApplicationExit.
            RaiseEvent ApplicationExit(Me, New ApplicationExitEventArgs(_settings.System.RestartRequired, Environment.ExitCode))
            ' Restart or exit is chosen from SystemSettings.RestartRequired. An exception from
            ' Application.Exit is swallowed so the exit code is still returned.
            If Me.Settings.System.RestartRequired Then
                Application.Restart()
            Else
                Try
                    Application.Exit()
                Catch ex As Exception
                End Try
            End If
            Return Environment.ExitCode

        End Function
#End Region

        Public Sub SplashStatus(ByVal text As String)
            ' Does nothing when there is no splash or when the splash is not the framework's
            ' Splash form.
            If _splashForm IsNot Nothing AndAlso TypeOf (_splashForm) Is Forms.Splash Then
                DirectCast(_splashForm, Forms.Splash).SplashText(text)
            End If
        End Sub

        ''' <summary>
        ''' The text is transformed in three passes: the tab marker becomes a tab, {app} becomes the
        ''' application name, and each | becomes a line break. For example, "Saved|\t\Done by {app}"
        ''' for an app named Notes shows "Saved", then a new line with a tab and "Done by Notes".
        ''' Because | is replaced last, a | inside the application name also breaks the line. A
        ''' Nothing caption falls back to the application name.
        ''' </summary>
        Public Overloads Function Message(ByVal text As String, Optional ByVal caption As String = Nothing, Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional icon As MessageBoxIcon = MessageBoxIcon.Information, Optional ByVal tabEncodeString As String = "\t\") As Windows.Forms.DialogResult
            If text Is Nothing Then
                Throw New ArgumentNullException("text", "The text parameter cannot be null (Nothing in Visual Basic).")
            End If

            text = text.Replace(tabEncodeString, vbTab)
            text = text.Replace("{app}", Me.Settings.Application.Name)

            Return MessageBox.Show(text.Replace("|", Environment.NewLine), If(caption Is Nothing, Me.Settings.Application.Name, caption), buttons, icon)

        End Function

        '   Setup
        Friend Sub SetupPaths(Optional isPortableModeChange As Boolean = False)

            ' Portable
            If Not isPortableModeChange Then _isPortable = (Me.Parameters.Contains("portable") OrElse Locations.File.Portable.ExistsOnDisk())
            ' On a normal start, portable mode comes from the "portable" parameter or a file named
            ' portable beside the executable. With isPortableModeChange True, the value already in
            ' _isPortable is kept.
            If Not isPortableModeChange AndAlso _isPortable Then
                AddLogEntryIfEnabled("Portable mode is enabled.", Logging.Levels.Debug, "Startup")
            End If

            ' Application Data
            Dim appDataPath As String = MakeFilesystemLegal(If(Me.Settings.Application.NameAppPath.IsNotEmpty(), Me.Settings.Application.NameAppPath, Me.Settings.Application.Name))
            ' Non-portable data lives in a folder named after NameAppPath, or Name, under the
            ' ApplicationData special folder. Portable data lives in a Settings folder beside the
            ' executable. For example, NameAppPath "Notes" gives ApplicationData\Notes, while
            ' portable mode gives <startup>\Settings.
            If Not IsPortable Then
                Locations.Path._applicationData = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), appDataPath)
            Else
                Locations.Path._applicationData = Path.Combine(Locations.Path.Application, "Settings")
            End If

            Locations.Path._pgo = Path.Combine(Locations.Path.ApplicationData, "PGO")

            ' Plugins is filled only while still empty, so a path set before Initialize is kept,
            ' and the plugin settings folder follows it.
            If Locations.Path.Plugins.IsEmpty Then Locations.Path._plugins = Path.Combine(Locations.Path.ApplicationData, "Plugins")
            Locations.Path._pluginSettings = Path.Combine(Locations.Path.Plugins, "Settings")
            Locations.Path._updates = Path.Combine(Locations.Path.ApplicationData, "Updates")
            ' A sibling of Updates rather than a child, for example ...\Updates-Temp next to
            ' ...\Updates.
            Locations.Path._updatesTemp = Locations.Path._updates & "-Temp"
            Locations.Path._themes = Path.Combine(Locations.Path.ApplicationData, "Themes")
            Locations.Path._languages = Path.Combine(Locations.Path.ApplicationData, "Languages")

            ' With Json the files become Settings.jso, System.jso and so on; any other serializer
            ' gives .xml. Changing Serializer afterwards does not rename these paths until
            ' SetupPaths runs again.
            Dim extension As String = If(Serializer = Serializers.Json, ".jso", ".xml")

            Locations.File._application = Path.Combine(Locations.Path.Application, System.Diagnostics.Process.GetCurrentProcess.ProcessName & ".exe")
            Locations.File._settings = Path.Combine(Locations.Path.ApplicationData, "Settings" & extension)
            Locations.File._system = Path.Combine(Locations.Path.ApplicationData, "System" & extension)
            Locations.File._statistics = Path.Combine(Locations.Path.ApplicationData, "Statistics" & extension)
            Locations.File._license = Path.Combine(Locations.Path.ApplicationData, "License" & extension)
            Locations.File._plugins = Path.Combine(Locations.Path.ApplicationData, "Plugins" & extension)
            Locations.File._log = Path.Combine(Locations.Path.ApplicationData, "Log.txt")
            Locations.File._restarting = Path.Combine(Locations.Path.ApplicationData, "IsRestarting.txt")
            ' Only a file name. PerformPGO uses it relative to the PGO folder set through
            ' SetProfileRoot.
            Locations.File.PGO = "Default.pgo"
            Dim toolsPath As String = Path.Combine(Locations.Path.Application, "Tools")
            ' The archiver path is set only when Tools\7z.exe exists beside the executable.
            ' PerformRestores reads it.
            If toolsPath.DirectoryExistsOnDisk() Then
                Locations.Path._tools = toolsPath
                toolsPath = Path.Combine(Locations.Path.Tools, "7z.exe")
                If toolsPath.ExistsOnDisk() Then
                    Locations.File._archiver = toolsPath
                End If
            End If

            ' Libraries
            Locations.Path.AssemblyResolves.Add(Locations.Path.Plugins)

            ' Raised after every path is assigned, so handlers can read or adjust Locations. The
            ' argument tells them whether the call came from a portable-mode switch.
            RaiseEvent AppPathsSetup(Me, New AppPathsSetupEventArgs(isPortableModeChange))

        End Sub
        ''' <summary>
        ''' Performs application environment setup relating to events.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub SetupEvents()

            ' A zero or negative interval disables idle detection entirely.
            If Me.Settings.Application.UserIdleEventInterval > 0 Then
                userIdleComponent = New Forms.Controls.Components.UserIdle With {.Interval = Me.Settings.Application.UserIdleEventInterval}
                userIdleComponent.Enabled = True
            End If

            ' These are static events, which keep a reference to this object until Dispose removes
            ' the handlers. eventsEnabled records that removal is needed.
            If Me.Settings.Application.EnableEvents Then
                AddHandler Application.ApplicationExit, AddressOf Application_Exit
                AddHandler Net.NetworkInformation.NetworkChange.NetworkAddressChanged, AddressOf Application_NetworkAddressChanged
                AddHandler Net.NetworkInformation.NetworkChange.NetworkAvailabilityChanged, AddressOf Application_NetworkAvailabilityChanged
                eventsEnabled = True
            End If

        End Sub
        ''' <summary>
        ''' Create the standard default Application paths.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub CreatePaths()
            If Not _neverSaveAnything Then

                ' Collects only the folders this call actually made. wasAlreadyCreated is an
                ' output of Utility.Directory.Create and is reused for each call.
                Dim pathsCreated As New Collections.ObjectModel.Collection(Of String)
                Dim wasAlreadyCreated As Boolean

                ' Application Data Path
                If Utility.Directory.Create(Locations.Path.ApplicationData, wasAlreadyCreated) Then
                    ' Subfolders are attempted only when the ApplicationData folder exists. If it
                    ' cannot be created, a fatal entry is logged, _hasStartupErrors is set and
                    ' AppPathsCreated is not raised.
                    If wasAlreadyCreated = False Then pathsCreated.Add(Locations.Path.ApplicationData)

                    If Me.Settings.Startup.EnablePGO Then
                        Utility.Directory.Create(Locations.Path.PGO, wasAlreadyCreated)
                        If Not wasAlreadyCreated Then pathsCreated.Add(Locations.Path.PGO)
                    End If

                    If Me.Settings.Application.EnableTheming Then
                        Utility.Directory.Create(Locations.Path.Themes, wasAlreadyCreated)
                        If Not wasAlreadyCreated Then pathsCreated.Add(Locations.Path.Themes)
                    End If

                    If Me.Settings.Application.EnableLanguages Then
                        Utility.Directory.Create(Locations.Path.Languages, wasAlreadyCreated)
                        If Not wasAlreadyCreated Then pathsCreated.Add(Locations.Path.Languages)
                    End If

                    ' The plugin folders are made for any mode other than None.
                    If _settings.Application.EnablePlugins <> AppFramework.Settings.ApplicationSettings.PluginModes.None Then
                        Utility.Directory.Create(Locations.Path.Plugins, wasAlreadyCreated)
                        If Not wasAlreadyCreated Then pathsCreated.Add(Locations.Path.Plugins)
                        Utility.Directory.Create(Locations.Path.PluginSettings, wasAlreadyCreated)
                        If Not wasAlreadyCreated Then pathsCreated.Add(Locations.Path.PluginSettings)
                    End If

                    ' Updates is created regardless of the feature settings; PerformRestores looks
                    ' in it for Restore.afb.
                    Utility.Directory.Create(Locations.Path._updates, wasAlreadyCreated)
                    If wasAlreadyCreated = False Then pathsCreated.Add(Locations.Path._updates)

                    ' Raised even when nothing new was created, with includesCustom False.
                    RaiseEvent AppPathsCreated(Me, New AppPathsCreatedEventArgs(False, pathsCreated))
                Else
                    AddLogEntryIfEnabled("There was an error creating the AppData path.", Logging.Levels.Fatal, "Startup")
                    _logging._hasStartupErrors = True
                End If

            End If
        End Sub
        ''' <summary>
        ''' Unlike CreatePaths, a failure on one custom path is logged and the loop continues with
        ''' the rest. The event fires only when at least one folder was new.
        ''' </summary>
        Public Sub CreatePathsCustom()
            If Not _neverSaveAnything Then

                Dim pathsCreated As New Collections.ObjectModel.Collection(Of String)
                Dim wasAlreadyCreated As Boolean

                For Each customPath As KeyValuePair(Of String, String) In _locations.Path.Custom
                    If Utility.Directory.Create(customPath.Value, wasAlreadyCreated) Then
                        If Not wasAlreadyCreated Then pathsCreated.Add(customPath.Value)
                    Else
                        AddLogEntryIfEnabled("Error creating custom path " & customPath.Key & ": " & customPath.Value, Logging.Levels.Fatal, "Startup")
                        _logging._hasStartupErrors = True
                    End If
                Next

                If pathsCreated.Count > 0 Then RaiseEvent AppPathsCreated(Me, New AppPathsCreatedEventArgs(True, pathsCreated))

            End If
        End Sub
        ''' <summary>
        ''' Starts multicore JIT profile optimisation. The profile root has to be set before
        ''' StartProfile, since StartProfile does nothing without a root. The step is skipped when
        ''' saving is off, when PGO is disabled in settings, or when the "nopgo" parameter is
        ''' present.
        ''' </summary>
        Private Sub PerformPGO()

            If Not _neverSaveAnything Then
                If Not Me.Settings.Startup.EnablePGO Then
                    AddLogEntryIfEnabled("PGO has been disabled via settings.", Logging.Levels.Debug, "Startup")
                    Exit Sub
                End If
                If Me.Parameters.Contains("nopgo") Then
                    AddLogEntryIfEnabled("PGO has been disabled via a startup parameter.", Logging.Levels.Debug, "Startup")
                    Exit Sub
                End If
                ' An empty folder or profile name only logs a warning, and startup continues.
                If Locations.Path.PGO.IsEmpty OrElse Locations.File.PGO.IsEmpty Then
                    AddLogEntryIfEnabled("PGO path or profile is empty.", Logging.Levels.Warning, "Startup")
                Else
                    ' Failures are logged and flag a startup error, but they do not stop
                    ' Initialize.
                    Try
                        System.Runtime.ProfileOptimization.SetProfileRoot(Locations.Path.PGO)
                        System.Runtime.ProfileOptimization.StartProfile(Locations.File.PGO)
                    Catch ex As Exception
                        AddLogEntryIfEnabled("Error during PGO profile initialisation.", Logging.Levels.Debug, "Startup")
                        _logging._hasStartupErrors = True
                    End Try
                End If

            End If

        End Sub

        ''' <summary>
        ''' Runs before any settings file is loaded, so files extracted from Updates\Restore.afb
        ''' into ApplicationData are what the loaders then read. The archive is opened with the
        ''' 7-Zip archiver path found in SetupPaths.
        ''' </summary>
        Private Sub PerformRestores()
            If Not _neverSaveAnything Then
                Dim restorationFile As String = Path.Combine(Locations.Path.Updates, "Restore.afb")
                If FileSystem.IO.File.Exists(restorationFile) Then
                    AddLogEntryIfEnabled("A restoration file has been found; restoring.", Logging.Levels.Information, "Startup")
                    Dim fileArchive As New FileSystem.IO.File.Archive(Locations.File.Archiver) With {.Archiver = FileSystem.IO.File.Archive.ArchiveTypes.SevenZip, .MultiThreaded = True}
                    fileArchive.DecompressionDestination = Locations.Path.ApplicationData
                    fileArchive.Filename = restorationFile
                    If fileArchive.Decompress() Then
                        AddLogEntryIfEnabled("Restoration file has been successfully restored.", Logging.Levels.Information, "Startup")
                        ' The archive is deleted only after a successful extraction. If deletion
                        ' fails, it is extracted again at every start.
                        If Not FileSystem.IO.File.Delete(restorationFile) Then
                            AddLogEntryIfEnabled("Error deleting Updates\Restore.afb; until it is manually deleted, it will keep getting restored. Please delete it manually.", Logging.Levels.Fatal, "Startup")
                        End If
                    Else
                        ' A failed extraction leaves the archive in place, so the restore is tried
                        ' again at the next start. The archiver's output is logged.
                        AddLogEntryIfEnabled("There was an error restoring the restoration file.", Logging.Levels.Fatal, "Startup")
                        AddLogEntryIfEnabled("  Error: " & fileArchive.OutputStandardAsLine, Logging.Levels.Fatal, "Startup")
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Performs clean up on any <see cref="AppFramework.Settings.LocationsSettings">Locations</see> that have a <see cref="AppFramework.Settings.LocationsSettings.CleanUpEntry">CleanUpEntry</see> instance within <see cref="Locations.CleanUps" />.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub PerformLocationCleanUp()

            ' Called from Exit after the saves.
            If Not _neverSaveAnything AndAlso Locations.CleanUps.Count <> 0 Then
                AddLogEntryIfEnabled("Performing location cleanup on " & Locations.CleanUps.Count.ToString("N0") & " item(s).", Logging.Levels.Debug, "Startup")

                For Each cleanUpEntry As AppFramework.Settings.LocationsSettings.CleanUpEntry In Locations.CleanUps
                    ' Directory entries are deleted only when they exist. File entries go to
                    ' Utility.File.Delete with False as its second argument. Entries of any other
                    ' type are ignored.
                    If cleanUpEntry._type = AppFramework.Settings.LocationsSettings.CleanUpEntry.CleanUpEntryTypes.Directory Then
                        If Utility.Directory.Exists(cleanUpEntry._path) Then FileSystem.IO.Directory.Delete(cleanUpEntry._path)
                    ElseIf cleanUpEntry._type = AppFramework.Settings.LocationsSettings.CleanUpEntry.CleanUpEntryTypes.File Then
                        Utility.File.Delete(cleanUpEntry._path, False)
                    End If
                Next

            End If

        End Sub

        ''' <summary>
        ''' Add a Log Entry of text, of <see cref="Logging.Levels" /> of level, using name category if enabled. Returns the entry if enabled and logged, otherwise Nothing.
        ''' </summary>
        ''' <param name="text">The log entry text.</param>
        ''' <param name="level">The levels of the entry.</param>
        ''' <param name="category">The category of the log entry.</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Function AddLogEntryIfEnabled(ByVal text As String, Optional ByVal level As Logging.Levels = Logging.Levels.Debug, Optional ByVal category As String = Nothing) As Logging.Entry
            ' Logging.Add is not called at all when logging is off. Callers then receive Nothing
            ' and must not assume an entry exists.
            If Not Me.Settings.Logging.EnableLogging Then Return Nothing
            Return Me.Logging.Add(text, level, category)
        End Function

        Private Function AppDomain_AssemblyResolve(sender As Object, e As ResolveEventArgs) As Reflection.Assembly
            If e.Name.Contains(".resources,") OrElse Locations.Path.AssemblyResolves.Count = 0 Then Return Nothing
            Dim requiredFile As String = If(e.Name.Contains(", "), e.Name.Substring(0, e.Name.IndexOf(","c)), e.Name) & ".dll"

            For Each basePath In Locations.Path.AssemblyResolves
                Dim filePath As String = Path.Combine(basePath, requiredFile)
                If FileSystem.IO.File.Exists(filePath) Then
                    ' A load failure is ignored and the next folder is tried. Returning Nothing
                    ' tells the runtime the assembly was not found here.
                    Try
                        Return Assembly.LoadFrom(filePath)
                    Catch ex As Exception
                    End Try
                End If
            Next
            Return Nothing
        End Function

        Private Sub MainForm_Closing(sender As Object, e As FormClosingEventArgs)
        End Sub

        Private Sub userIdleComponent_UserIdle(sender As Object, e As EventArgs) Handles userIdleComponent.UserIdle
            ' Forwarded with new argument objects. The original sender, the idle component, is
            ' passed on.
            RaiseEvent UserIdle(sender, New UserIdleEventArgs())
        End Sub
        Private Sub userIdleComponent_UserWakeUp(sender As Object, e As EventArgs) Handles userIdleComponent.UserWakeUp
            RaiseEvent UserWakeUp(sender, New UserWakeUpEventArgs())
        End Sub

        Private Sub Application_Exit(sender As Object, e As EventArgs)
            ' Hooked only when EnableEvents is on. Subscribers can receive ApplicationExit from
            ' here as well as from Exit.
            RaiseEvent ApplicationExit(Me, New ApplicationExitEventArgs(_settings.System.RestartRequired, Environment.ExitCode))
        End Sub
        Private Sub Application_NetworkAddressChanged(sender As Object, e As System.EventArgs)
            RaiseEvent ApplicationNetworkAddressChanged(Me, e)
        End Sub
        Private Sub Application_NetworkAvailabilityChanged(sender As Object, e As System.EventArgs)
            RaiseEvent ApplicationNetworkAvailabilityChanged(Me, e)
        End Sub

        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Enum Serializers
            ''' <summary>
            ''' MicrosoftXml gives .xml files and Json gives .jso files in SetupPaths.
            ''' </summary>
            MicrosoftXml = 0
            Json = 1
        End Enum

        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Enum States
            ''' <summary>
            ''' _state holds one value at a time. The shown code assigns these values and never
            ''' combines them.
            ''' </summary>
            Uninitialised = 0
            Ready = 1
            Running = 2
            AlreadyRunning = 4
            Expired = 8
            UserDelay = 16
            InvalidExecutable = 256
        End Enum

#End Region

#Region "    === Class EventArguments ==="

        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Class UserIdleEventArgs
            Inherits EventArgs

        End Class
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Class UserWakeUpEventArgs
            Inherits EventArgs

        End Class

        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Class AppPathsSetupEventArgs
            Inherits System.EventArgs

            ''' <summary>
            ''' True when the paths were recalculated from the IsPortable setter rather than during
            ''' Initialize.
            ''' </summary>
            Private _portableModeChanged As Boolean

            Public Sub New(portableModeChanged As Boolean)
                _portableModeChanged = portableModeChanged
            End Sub

            Public ReadOnly Property PortableModeChanged() As Boolean
                Get
                    Return _portableModeChanged
                End Get
            End Property

        End Class
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Class AppPathsCreatedEventArgs
            Inherits System.EventArgs

            Private _includesCustom As Boolean
            Private _paths As System.Collections.ObjectModel.Collection(Of String)

            Public Sub New(includesCustom As Boolean, paths As System.Collections.ObjectModel.Collection(Of String))
                _includesCustom = includesCustom
                ' An empty or Nothing list is replaced by a new empty collection, so _paths is
                ' never Nothing.
                If paths IsNot Nothing AndAlso paths.Count > 0 Then
                    _paths = paths
                Else
                    _paths = New System.Collections.ObjectModel.Collection(Of String)
                End If
            End Sub
            Public Sub New()
                _paths = New Collections.ObjectModel.Collection(Of String)
            End Sub

            Public ReadOnly Property IncludesCustom() As Boolean
                Get
                    Return _includesCustom
                End Get
            End Property
            Public ReadOnly Property Paths() As Collections.ObjectModel.ReadOnlyCollection(Of String)
                Get
                    ' Wraps the stored collection rather than copying it, so each call returns a
                    ' new read-only view over the same items.
                    Return New Collections.ObjectModel.ReadOnlyCollection(Of String)(_paths)
                End Get
            End Property
            Public Function Contains(path As String) As Boolean
                For Each myPath In _paths
                    ' Compared with =, so the match follows the project's Option Compare setting.
                    If myPath = path Then Return True
                Next
                Return False
            End Function

        End Class

        ' Systray
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Class MainFormMinimisedToSystrayEventArgs
            Inherits System.EventArgs

            Private _isMinimised As Boolean

            Public Sub New(ByVal isMinimised As Boolean)
                ' The parameterless constructor leaves IsMinimised False.
                _isMinimised = isMinimised
            End Sub
            Public Sub New()
            End Sub

            Public ReadOnly Property IsMinimised() As Boolean
                Get
                    Return _isMinimised
                End Get
            End Property

        End Class

        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Class ApplicationExitingEventArgs
            Inherits System.EventArgs

            Private _isRestarting As Boolean

            Public Sub New(ByVal isRestarting As Boolean)
                _isRestarting = isRestarting
            End Sub
            Public Sub New()
            End Sub

            Public ReadOnly Property IsRestarting() As Boolean
                Get
                    Return _isRestarting
                End Get
            End Property

        End Class
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Class ApplicationExitEventArgs
            Inherits System.EventArgs

            Private _isRestarting As Boolean
            Private _exitCode As Integer

            ''' <summary>
            ''' Exit and Application_Exit both pass SystemSettings.RestartRequired and
            ''' Environment.ExitCode.
            ''' </summary>
            Public Sub New(ByVal isRestarting As Boolean, ByVal exitCode As Integer)
                _isRestarting = isRestarting
                _exitCode = exitCode
            End Sub
            Public Sub New()
            End Sub

            Public ReadOnly Property IsRestarting() As Boolean
                Get
                    Return _isRestarting
                End Get
            End Property
            Public ReadOnly Property ExitCode() As Integer
                Get
                    Return _exitCode
                End Get
            End Property

        End Class

#End Region

#Region "    === Methods: Protected and Friend ==="
        ''' <summary>
        ''' Add a Log Entry if logging is enabled. Returns the entry if written, otherwise Nothing.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Function AddLogEntryIfEnabled() As Logging.Entry
            If Not Me.Settings.Logging.EnableLogging Then Return Nothing
            ' Adds an entry with empty text and category at Information level.
            Return Me.Logging.Add("", Logging.Levels.Information, "")
        End Function
#End Region

#Region "    === IDisposable Support ==="

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' Only the first call does any work, and disposedValue is set even when disposing is
            ' False.
            If Not disposedValue Then
                If disposing Then
                    ' Handler removal, idle component shutdown, systray disposal and mutex
                    ' disposal all sit inside this check, so they happen only when SetupEvents
                    ' attached events. The mutex is disposed here but released only in Exit.
                    If eventsEnabled Then
                        RemoveHandler Application.ApplicationExit, AddressOf Application_Exit
                        RemoveHandler Net.NetworkInformation.NetworkChange.NetworkAddressChanged, AddressOf Application_NetworkAddressChanged
                        RemoveHandler Net.NetworkInformation.NetworkChange.NetworkAvailabilityChanged, AddressOf Application_NetworkAvailabilityChanged
                        RemoveHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf AppDomain_AssemblyResolve
                        If userIdleComponent IsNot Nothing Then
                            userIdleComponent.Enabled = False
                            userIdleComponent.Dispose()
                        End If
                        Systray.Dispose()
                        If mutex IsNot Nothing Then mutex.Dispose()
                        eventsEnabled = False
                    End If
                End If
            End If
            disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Set by the first Dispose call so that later calls skip the cleanup.
        ''' </summary>
        Private disposedValue As Boolean  ' To detect redundant calls

#End Region

    End Class

End Namespace
