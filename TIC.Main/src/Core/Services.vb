' Tracks the active service plugin and updates the main form's service toolbar to match its
' features. Setting Active unhooks the option click handlers of the previous service. It then
' looks up the container whose pack reports itself active, rebuilds the Options dropdown from the
' new service, and shows or hides each toolbar button. Initialise must run before Display: it
' fills ServiceLogosImageList keyed by service Guid, which Display uses as row image keys, and it
' initialises each plugin with its settings file path. ServiceOptionClicked turns an option click
' into a Download click when the gui state or a setting asks for that.
Imports System.Windows.Forms
Imports VellaZa.Suite
Imports VellaZa.Suite.Controls.ExtensionMethods
Imports VellaZa.Suite.Core.ExtensionMethods
Imports TIC.Main.Common

Namespace Core

    Friend Class Services
        ''' <summary>
        ''' Kept only so the setter can detach its handlers from the previous service's option
        ''' items.
        ''' </summary>
        Private Shared _prevActive As Plugins.IService
        Private Shared _active As Plugins.IService
        Private Shared _activeContainer As Plugins.Container

        Public Shared Property Active As Plugins.IService
            Get
                Return _active
            End Get
            Set
                ' The old value is saved before _active changes, so its features decide whether
                ' handlers need removing.
                _prevActive = _active
                _active = Value

                ' Handlers are removed because the setter adds them again whenever a service
                ' becomes active. Without removal, option items that are added again would fire
                ' ServiceOptionClicked more than once per click.
                If Common.Forms.Main.tbrService_Options.DropDownItems.Count > 0 AndAlso
                                               _prevActive IsNot Nothing AndAlso
                                               _prevActive.SupportedFeatures.SupportsRightClickShortcut Then
                    For Each item As ToolStripItem In Common.Forms.Main.tbrService_Options.DropDownItems
                        If TypeOf item Is ToolStripMenuItem Then RemoveHandler item.Click, AddressOf Services.ServiceOptionClicked
                    Next
                End If

                ' Uses the first container whose pack reports an active service. It stays Nothing
                ' when no service is active or none matches.
                _activeContainer = If(_active Is Nothing, Nothing, Plugins.Handler.List.Find(Function(c) PluginSystem.TIC.Services.IsActive(c.IPack)))

                Common.Forms.Main.tbrService_NothingSelected.Visible = (Services.Active Is Nothing)

                ' Old options are cleared for every new value, including Nothing, before the new
                ' service's items are added.
                Common.Forms.Main.tbrService_Options.DropDownItems.Clear()
                If _active IsNot Nothing Then
                    With Common.Forms.Main
                        .tbrService_Download.Visible = _active.SupportedFeatures.SupportsDownload
                        .tbrService_Next.Visible = _active.SupportedFeatures.SupportsNext
                        .tbrService_Previous.Visible = _active.SupportedFeatures.SupportsPrevious
                        ' The Settings button needs both a settings object and the
                        ' editable-settings feature flag.
                        .tbrService_Settings.Visible = (_active.Settings IsNot Nothing AndAlso _active.SupportedFeatures.SupportsEditableSettings)

                        .tbrService_Website.Visible = (_active.Information.ServiceWebsite IsNot Nothing AndAlso _active.Information.ServiceWebsite.Length > 0)
                        .tbrService_Information.Visible = True

                        .tbrService_Options.Visible = (_active.Options IsNot Nothing)
                        If _active.Information.Logo16 IsNot Nothing Then
                            .tbrService_Options.Image = _active.Information.Logo16
                        Else
                            .tbrService_Options.Image = My.Resources.navigate_down
                        End If

                        If _active.Options IsNot Nothing AndAlso _active.Options.Count > 0 Then
                            For Each item In _active.Options
                                .tbrService_Options.DropDownItems.Add(item)
                                ' Handlers are attached only for services that support the
                                ' right-click shortcut. This is the same condition the setter
                                ' checks on _prevActive before removing them.
                                If _active.SupportedFeatures.SupportsRightClickShortcut AndAlso TypeOf item Is ToolStripMenuItem Then AddHandler item.Click, AddressOf Services.ServiceOptionClicked
                            Next
                        End If

                    End With

                Else
                    Common.Forms.Main.tbrService_Download.Visible = False
                    Common.Forms.Main.tbrService_Next.Visible = False
                    Common.Forms.Main.tbrService_Previous.Visible = False
                    Common.Forms.Main.tbrService_Settings.Visible = False
                    Common.Forms.Main.tbrService_Website.Visible = False
                    Common.Forms.Main.tbrService_Information.Visible = False
                    Common.Forms.Main.tbrService_Options.Visible = False

                End If


            End Set
        End Property

        Public Shared ReadOnly Property ActiveContainer As Plugins.Container
            Get
                Return _activeContainer
            End Get
        End Property

        Friend Shared Property ServiceLogosImageList As ImageList

        ''' <summary>
        ''' True as soon as any loaded plugin pack reports premium, and False for an empty handler
        ''' list.
        ''' </summary>
        Friend Shared Function PremiumPackInstalled() As Boolean
            For Each container In Plugins.Handler.List
                If container.IPack.Information.IsPremium Then Return True
            Next
            Return False
        End Function

        Friend Shared Sub Initialise()
            ' The two underscore-prefixed keys are reserved entries added before any service Guid.
            ServiceLogosImageList = New ImageList() With {.ColorDepth = ColorDepth.Depth32Bit, .ImageSize = New Size(16, 16)}
            ServiceLogosImageList.Images.Add("_Blank", My.Resources.Blank16)
            ServiceLogosImageList.Images.Add("_ActiveItem", My.Resources.arrow_right_green)


            For Each service In PluginSystem.TIC.Services.List
                ' A second service with an already-registered Guid is skipped completely: it gets
                ' no logo, no settings path and no Initialize call.
                If Not ServiceLogosImageList.Images.ContainsKey(service.Information.Guid) Then
                    ServiceLogosImageList.Images.Add(service.Information.Guid, service.Information.Logo16)

                    ' The settings file is named after the Guid made filesystem-legal, with ".jso"
                    ' added. The path is set before Initialize so it is available during that
                    ' call.
                    If service.Settings IsNot Nothing Then service.Settings._settingsFile = IO.Path.Combine(Locations.Path.ApplicationDataPlugins, VellaZa.Suite.FileSystem.IO.File.MakeFilesystemLegal(service.Information.Guid, False) & ".jso")

                    service.Initialize(PluginSystem.TIC, Settings.Main)
                    ' Set again after Initialize, so the path is also present if Initialize
                    ' assigned a new Settings object.
                    If service.Settings IsNot Nothing Then service.Settings._settingsFile = IO.Path.Combine(Locations.Path.ApplicationDataPlugins, VellaZa.Suite.FileSystem.IO.File.MakeFilesystemLegal(service.Information.Guid, False) & ".jso")
                End If
            Next


        End Sub


        Friend Shared Sub Display(listView As Controls.ListView)
            listView.BeginUpdate()
            listView.Items.Clear()
            listView.Groups.Clear()

            For Each service In PluginSystem.TIC.Services.List
                ' Only Booru services are listed. They are grouped by their Rating text, and each
                ' uses its Guid as the key into ServiceLogosImageList.
                If service.Information.Type = Plugins.IService.ServiceType.Booru Then
                    Dim g = listView.GetOrCreateGroup(service.Information.Rating.ToString, service.Information.Rating.ToString)
                    listView.Items.Add(New ListViewItem(service.Information.Name, service.Information.Guid, g) With {.Tag = service})
                End If
            Next

            If TypeOf listView Is Controls.ListView Then listView.AutoSizeLastColumn()
            ' The first row is selected so a service is highlighted after every rebuild.
            If listView.Items.Count > 0 Then listView.Items(0).Select(False)

            Common.Forms.Main.graNoServices.Visible = (listView.Items.Count = 0)

            listView.EndUpdate()

            If TypeOf listView Is Controls.ListView Then

                listView.AutoSizeLastColumn(20)
                ' Defaults to True, so a thrown exception and a False return are both treated as
                ' failure.
                Dim success As Boolean = True
                Try
                    success = listView.SetGroupState(Controls.ListView.ListViewGroupState.CollapsibleOpen)

                Catch ex As Exception
                    success = False

                End Try

                ' On failure the error is logged, the wrong-framework graphic is shown and the
                ' startup message is raised.
                If Not success Then
                    Logging.Add("There was an error while setting the groupstate for the Services list. Please ensure you are running version 4.5.2 of the Microsoft .NET framework!", Logging.LogEntry.LogEntryType.Error)
                    Common.Forms.Main.graWrongDotNet.Visible = True
                    Common.Messages.Startup_IncorrectDotNetFramework()
                End If

            End If
        End Sub


        Friend Shared Sub ServiceOptionClicked(sender As Object, e As EventArgs)
            ' The right-click flag is cleared after use, so the next option click triggers a
            ' download only if the setting is on or another right-click sets the flag again.
            If Common.Gui.ServiceOptionsInvokedViaRightClick OrElse Settings.Main.Gui.AutoDownloadUponSubCategorySelection Then
                Common.Gui.ServiceOptionsInvokedViaRightClick = False
                Common.Forms.Main.tbrService_Download.PerformClick()
            End If
        End Sub

    End Class

End Namespace
