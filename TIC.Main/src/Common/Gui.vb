Imports System.Drawing.Imaging
Imports VellaZa.Suite.Core.ExtensionMethods
Imports VellaZa.Suite.FileSystem.IO

Namespace Common
''' <summary>
''' Shared window helpers for the main form: status-bar text and icons, progress, the empty-list
''' placeholders, boss mode and window icons. Every member but IconFromBitmap reaches into
''' Forms.Main, so it must already be assigned.
''' </summary>
Public Class Gui

    Private Declare Auto Function DestroyIcon Lib "user32.dll" (hIcon As IntPtr) As Boolean

    ''' <summary>
    ''' An icon of its own made from the bitmap. The handle that GetHicon makes is destroyed on
    ''' Windows; Mono has no user32.
    ''' </summary>
    Friend Shared Function IconFromBitmap(bitmap As Bitmap) As Icon
        Dim hIcon As IntPtr = bitmap.GetHicon
        Using handleIcon As Icon = Icon.FromHandle(hIcon)
            IconFromBitmap = CType(handleIcon.Clone(), Icon)
        End Using
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then DestroyIcon(hIcon)
    End Function
#Region " Properties "

    ''' <summary>
    ''' ImageList for use with <see cref="Forms.Main.cbxCategories">cbxCategories</see>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Property CategoriesImageList As New ImageList With {
                           .ColorDepth = ColorDepth.Depth32Bit,
                           .ImageSize = New Size(16, 16)}

    ''' <summary>
    ''' Informs the <see cref="Forms.Main.ctxLviServices_Options_Click(Object, System.EventArgs)">ServiceOptions</see> function
    ''' that it was invoked via <see cref="Forms.Main.lvwServices_MouseClick(Object, System.Windows.Forms.MouseEventArgs)">right-click</see> (rather than via a method invocation).
    ''' </summary>
    ''' <value></value>
    ''' <returns>True if it was, False if it wasn't.</returns>
    ''' <remarks></remarks>
    Friend Shared Property ServiceOptionsInvokedViaRightClick As Boolean

    ''' <summary>
    ''' Template for labNoItems_Body holding the {preview} and {download} placeholders. It must be
    ''' set before UpdateNoItemsControlsText runs, because String.Replace cannot be called on
    ''' Nothing.
    ''' </summary>
    Friend Shared Property NoItems_Body As String

    ''' <summary>
    ''' Gets or sets the visibility for various controls
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Property GraNoItemsVisible As Boolean
        Get
            ' Only graNoItems is read; the setter keeps it, graNoItems2, graNoItems3 and the
            ' animation timer in step, so any one of them stands for the group.
            Return Forms.Main.graNoItems.Visible
        End Get
        Set(value As Boolean)
            Forms.Main.graNoItems.Visible = value
            Forms.Main.graNoItems2.Visible = value
            Forms.Main.graNoItems3.Visible = value
            ' The timer runs only while the placeholder is shown.
            Forms.Main.tmrGraNoItemsAnimator.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' True while the lists are hidden by ToggleBossMode. It is recalculated at the end of each
    ''' toggle.
    ''' </summary>
    Friend Shared Property BossMode As Boolean

#End Region

#Region " Methods - Status "

    ''' <summary>
    ''' Sets text for the <see cref="Forms.Main.tssGeneral">main status text</see> and assigns 
    ''' the <see cref="Global.My.Resources.Resources.about">about</see> icon.
    ''' </summary>
    ''' <param name="text">The text to be set.</param>
    Friend Shared Sub Status(ByVal text As String)

        ' Calls can arrive before the main form exists; they are dropped rather than queued.
        If Forms.Main Is Nothing Then Exit Sub

        If Forms.Main.StatusStrip.InvokeRequired Then
            Dim d As New StatusTextCB(AddressOf Status)
            ' BeginInvoke does not wait, so a worker thread carries on at once. Queued updates are
            ' applied on the UI thread in the order they were posted.
            Forms.Main.StatusStrip.BeginInvoke(d, New Object() {text})
        Else
            If Not Forms.Main.tssGeneral.Image Is My.Resources.about Then Forms.Main.tssGeneral.Image = My.Resources.about

            Forms.Main.tssGeneral.Text = text
            ' Refresh paints straight away, so the text appears even if the UI thread stays busy
            ' after this call.
            Forms.Main.StatusStrip.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' The values match LogEntry.LogEntryType 0 to 2.
    ''' </summary>
    Public Enum StatusType
        Information = 0
        Warning = 1
        [Error] = 2
    End Enum

    ''' <summary>
    ''' Sets text for the <see cref="Forms.Main.tssGeneral">main status text</see> and assigns an icon
    ''' that's appropriate to type; <see cref="Global.My.Resources.Resources.about"></see>, <see cref="Global.My.Resources.Resources.sign_warning">warning</see> or <see cref="Global.My.Resources.Resources.delete">cross</see>.
    ''' </summary>
    ''' <param name="text">The text to be set.</param>
    ''' <param name="type"><see cref="StatusType">Information</see>, <see cref="StatusType">Warning</see> or <see cref="StatusType">[Error]</see></param>
    Friend Shared Sub Status(ByVal text As String, ByVal type As StatusType)
        If Forms.Main.StatusStrip.InvokeRequired Then
            Dim d As New StatusTextTypeCB(AddressOf Status)
            Forms.Main.StatusStrip.BeginInvoke(d, New Object() {text, type})
        Else
            Select Case type
                Case StatusType.Information : If Not Forms.Main.tssGeneral.Image Is My.Resources.about Then Forms.Main.tssGeneral.Image = My.Resources.about
                Case StatusType.Warning : If Not Forms.Main.tssGeneral.Image Is My.Resources.sign_warning Then Forms.Main.tssGeneral.Image = My.Resources.sign_warning
                Case StatusType.Error : If Not Forms.Main.tssGeneral.Image Is My.Resources.delete Then Forms.Main.tssGeneral.Image = My.Resources.delete
            End Select

            Forms.Main.tssGeneral.Text = text
            ' Repaints now for the same reason as the single-argument overload.
            Forms.Main.StatusStrip.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Controls the progress bar and reports progress.
    ''' </summary>
    ''' <param name="maximum">The maximum value.</param>
    ''' <param name="value">The current value.</param>
    Friend Shared Sub Progress(ByVal maximum As Int32, ByVal value As Int32)
        If Forms.Main.StatusStrip.InvokeRequired Then
            Dim d As New ProgressCB(AddressOf Progress)
            Forms.Main.StatusStrip.BeginInvoke(d, New Object() {maximum, value})
        Else
            ' The pair -1, -1 means "finished": the bar, the stop button and the size label are
            ' hidden.
            If maximum = -1 AndAlso value = -1 Then
                Forms.Main.tssStop.Visible = False
                Forms.Main.prgProgress.Visible = False
                Forms.Main.tssProgressSize.Visible = False
                Exit Sub
            End If

            SyncLock Forms.Main.prgProgress
                ' Any other maximum of zero or less selects marquee style, and value is ignored.
                If maximum > 0 Then
                    If Not Forms.Main.prgProgress.Style = ProgressBarStyle.Continuous Then Forms.Main.prgProgress.Style = ProgressBarStyle.Continuous

                    Forms.Main.prgProgress.Maximum = maximum
                    ' Value must lie between 0 and Maximum, or ProgressBar throws
                    ' ArgumentOutOfRangeException.
                    Forms.Main.prgProgress.Value = value
                Else
                    If Not Forms.Main.prgProgress.Style = ProgressBarStyle.Marquee Then Forms.Main.prgProgress.Style = ProgressBarStyle.Marquee
                End If

                ' The size label is written only when the bar first appears. Later calls with a
                ' different maximum leave it unchanged until the bar has been hidden with -1, -1.
                If Not Forms.Main.prgProgress.Visible Then
                    Forms.Main.tssProgressSize.Text = File.FormattedFilesize(maximum)
                    Forms.Main.prgProgress.Visible = True
                    Forms.Main.tssProgressSize.Visible = True
                End If
            End SyncLock
        End If
    End Sub

#End Region

#Region " Methods - General "

    ''' <summary>
    ''' Rebuilds the category icon list from every .png under the icons folder, searching all
    ''' subfolders. Each icon is keyed by its file name without extension.
    ''' </summary>
    Friend Shared Sub PopulateCategoriesImageList()
        Dim directoryFiles As Directory.FileItems = Directory.GetFiles(Locations.Path.ApplicationDataIcons, _
            New Directory.SearchOptions("\.png$", System.IO.SearchOption.AllDirectories))
        ' If no listing comes back, the existing images are kept rather than cleared.
        If Not directoryFiles Is Nothing Then
            CategoriesImageList.Images.Clear()
            ' These three fixed keys are added before the user icons, so they always take indexes
            ' 0 to 2.
            CategoriesImageList.Images.Add("Blank", My.Resources.Blank16)
            CategoriesImageList.Images.Add("_ActiveCategory", My.Resources.arrow_right_green)
            CategoriesImageList.Images.Add("_FolderError", My.Resources.folder_error)
            For Each fileItem As Directory.FileItems.FileItem In directoryFiles.Items
                CategoriesImageList.Images.Add(System.IO.Path.GetFileNameWithoutExtension(fileItem.FileName),
                fileItem.PathAndFilename.LoadAsImage(PixelFormat.Undefined))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Toggles main form into 'boss mode'; hides/shows all buttons, services, categories, items, log (shows smaller version of) and viewer.
    ''' </summary>
    Friend Shared Sub ToggleBossMode()
        ' Each call flips visibility, so two calls restore the original layout.
        Forms.Main.lvwServices.Visible = Not Forms.Main.lvwServices.Visible
        Forms.Main.lvwCategories.Visible = Not Forms.Main.lvwCategories.Visible
        Forms.Main.lvwItems.Visible = Not Forms.Main.lvwItems.Visible
        ' A placeholder is shown only for a list that is visible and empty.
        Forms.Main.graNoServices.Visible = (Forms.Main.lvwServices.Visible AndAlso Forms.Main.lvwServices.Items.Count = 0)
        Forms.Main.graNoCategories.Visible = (Forms.Main.lvwCategories.Visible AndAlso Forms.Main.lvwCategories.Items.Count = 0)
        GraNoItemsVisible = (Forms.Main.lvwItems.Visible AndAlso Forms.Main.lvwItems.Items.Count = 0)
        Forms.Main.tbrService.Visible = Not Forms.Main.tbrService.Visible
        If Forms.Main.lvwServices.Visible Then
            ' The premium menu appears only while the lists are visible and the pack is not
            ' installed.
            Forms.Main.mnuPremiumPack.Visible = Not Core.Services.PremiumPackInstalled()
        Else
            Forms.Main.mnuPremiumPack.Visible = False
        End If
        If Not Forms.Viewer Is Nothing Then
            Forms.Viewer.picViewer.Visible = Not Forms.Viewer.picViewer.Visible
            If Not Forms.Viewer.Browser Is Nothing Then
                ' The browser follows the picture box, so both hide together.
                Forms.Viewer.Browser.Visible = Forms.Viewer.picViewer.Visible
            End If
        End If

        ' Derived from the services list after the flip: hidden lists mean boss mode is on.
        BossMode = (Not Forms.Main.lvwServices.Visible)
    End Sub

    ''' <summary>
    ''' Updates <see cref="Forms.Main.labNoItems_Body">Forms.Main.labNoItems_Body</see> text to reflect mouse 'shortcut'
    ''' settings (download by click or double-click).
    ''' </summary>
    Friend Shared Sub UpdateNoItemsControlsText()
        ' Takes a fresh copy of the template each time, so earlier substitutions never stick.
        Forms.Main.labNoItems_Body.Text = NoItems_Body.Replace("{preview}", Core.Mouse.GetInputForMouseAction(Plugins.Item.ItemAction.Preview))
        Forms.Main.labNoItems_Body.Text = Forms.Main.labNoItems_Body.Text.Replace("{download}", Core.Mouse.GetInputForMouseAction(Plugins.Item.ItemAction.DownloadToCategory))
        Forms.Main.ctxItems_PreviewSelected.ShortcutKeyDisplayString = Core.Mouse.GetInputForMouseActionAbbreviated(Plugins.Item.ItemAction.Preview)
        Forms.Main.ctxItems_Download_Selected.ShortcutKeyDisplayString = Core.Mouse.GetInputForMouseActionAbbreviated(Plugins.Item.ItemAction.DownloadToCategory)
    End Sub

#End Region

#Region " Delegates "

    ''' <summary>
    ''' These signatures match the Status and Progress overloads, so AddressOf binds to the intended
    ''' one when marshalling to the UI thread.
    ''' </summary>
    Private Delegate Sub StatusTextCB(ByVal text As String)

    Private Delegate Sub StatusTextTypeCB(ByVal text As String, type As StatusType)

    Private Delegate Sub ProgressCB(ByVal maximum As Int32, ByVal value As Int32)

#End Region

End Class
End Namespace
