' Draws a strip of selectable tabs, plus an optional centred caption made of text and an image,
' into an off-screen bitmap that OnPaint copies to the screen. Property setters, collection
' changes, resizes, theme changes and mouse updates all funnel into Recalculate, which resizes the
' bitmap when needed and picks one of four renderers by style and orientation. Each renderer also
' stores every laid-out tab's hit rectangle in its Zone. The mouse, drag and keyboard handlers
' hit-test against those Zones and change SelectedTab. Its setter raises a cancellable
' TabChanging, re-renders, pushes the chosen tab's panel name and watermark to MetroForm when one
' is set, then raises TabChanged. Zones are therefore only as current as the last render.
Imports System.ComponentModel
Imports System.Collections.Specialized
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Security.Permissions
Imports System.Xml.Serialization
Imports VellaZa.Suite.Metro.MetroBackend


Namespace Forms.Controls


    ''' <summary>
    ''' Essentially a multi-autohiding-panel panel.
    ''' </summary>
    <Serializable()>
    <DefaultProperty("Tabs")>
    <DefaultEvent("CaptionClick")> _
    Public Class Tabber

#Region "Fields"
        ' These are used to see whether the user has set a value, or whether the Control just wants to go ahead with its defaults

        Private Const WATERMARK_OFFSET_NOTSET_X As Integer = -9549
        Private Const WATERMARK_OFFSET_NOTSET_Y As Integer = -9829

        ''' <summary>
        ''' Registered with MetroBackend in the constructor outside design mode; its PropertyChanged
        ''' event drives Subscription_PropertyChanged, which reloads the theme brushes and
        ''' re-renders.
        ''' </summary>
        Friend WithEvents Subscription As MetroBackend.Subscription

        ''' <summary>
        ''' Hit area of the caption in client coordinates, set by RedrawCaption; it stays empty when
        ''' there is no text or no image, which turns off caption hover and CaptionClick.
        ''' </summary>
        Private captionRectangle As Rectangle
        ''' <summary>
        ''' Reason reported by the next TabChanging and TabChanged; only a left click on a tab sets
        ''' it to User here, and the SelectedTab setter puts it back to Unknown after raising
        ''' TabChanged.
        ''' </summary>
        Private tabChangeReason As ChangeReasons = ChangeReasons.Unknown
        Private highlightColorRamp As VellaZa.Suite.Metro.Utility.ColorRamp
        ''' <summary>
        ''' Off-screen image that every renderer draws into; OnPaint only copies it, so nothing new
        ''' shows until Recalculate or RedrawCaption has drawn into it and the control is
        ''' invalidated.
        ''' </summary>
        Private buffer As Bitmap
        ''' <summary>
        ''' Size the buffer was created at; Recalculate compares these with the current Width and
        ''' Height to decide whether the buffer must be rebuilt.
        ''' </summary>
        Private bitmapWidth As Integer
        Private bitmapHeight As Integer
        ''' <summary>
        ''' True until the end of the constructor, so that setters run there, such as ItemPadding,
        ''' return from Recalculate at once instead of drawing a half-built control.
        ''' </summary>
        Private isInitialising As Boolean = True
#End Region

#Region "Events setup"
        ''' <summary>
        ''' Raised once when the pointer enters the caption rectangle and once when it leaves, with
        ''' IsHighlighted telling which.
        ''' </summary>
        Public Event CaptionHover As CaptionHoverEventHandler
        Public Event CaptionClick As CaptionClickEventHandler
        Public Event TabHover As TabHoverEventHandler
        ''' <summary>
        ''' Raised before every SelectedTab assignment, even when the new tab is the current one;
        ''' setting Cancel leaves both the selection and the drawing untouched.
        ''' </summary>
        Public Event TabChanging As TabChangingEventHandler
        Public Event TabChanged As TabChangedEventHandler
#End Region

#Region "Rendering"
        ''' <summary>
        ''' Only copies the buffer built by Recalculate; no tab drawing happens here, so a change
        ''' shows only after a re-render followed by an invalidate.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            e.Graphics.DrawImage(buffer, 0, 0, bitmapWidth, bitmapHeight)
        End Sub

        <UIPermission(SecurityAction.Demand, Window:=UIPermissionWindow.AllWindows)>
        Protected Overrides Function ProcessMnemonic(ByVal charCode As Char) As Boolean
            ' Alt plus the letter marked with an ampersand in Text moves focus to this control,
            ' provided it can be selected.
            If CanSelect And IsMnemonic(charCode, Text) Then
                Focus()
                Return True
            End If
            Return False
        End Function
#End Region

#Region "Component behaviour"
        ''' <summary>
        ''' Backing field for the current tab; it is Nothing until a selection is made, a case the
        ''' Select methods and the wheel handler each deal with in their own way.
        ''' </summary>
        Private _selectedTab As Tab
        <Category(""), _
         DefaultValue(GetType(Tab), Nothing), _
         Description(""), _
         Browsable(False), _
         DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
         XmlIgnore()> _
        Public Property SelectedTab() As Tab
            Get
                Return _selectedTab
            End Get
            Set(value As Tab)
                ' Kept so TabChanged can report the previous tab after the field has been
                ' overwritten.
                Dim oldTab = _selectedTab

                Dim args = New TabChangingEventArgs(_selectedTab, value, tabChangeReason)
                RaiseEvent TabChanging(Me, args)
                If args.Cancel Then
                    Return
                End If

                _selectedTab = value
                ' Re-rendering before the form is updated and TabChanged is raised means the
                ' buffer already shows the new selection when handlers run.
                Recalculate(True)

                ' Form side effects run only when there is a MetroForm and the new tab is not
                ' Nothing; clearing the selection leaves the form's active control and watermark
                ' as they were.
                If MetroForm IsNot Nothing AndAlso _selectedTab IsNot Nothing Then
                    If _selectedTab IsNot Nothing AndAlso Not _selectedTab.PanelName.IsEmpty() Then
                        MetroForm.ActivateControlByName(_selectedTab.PanelName)
                    End If

                    ' The watermark image is always replaced, so a tab without one hands Nothing
                    ' to the form. A tab left at its default offset of (0,0) matches neither
                    ' marker, so that offset is applied; only a tab given a marker value keeps the
                    ' form's current offset.
                    MetroForm.WatermarkImage = _selectedTab.WatermarkImage

                    ' An offset is applied as given only when neither coordinate equals its
                    ' marker; otherwise the form's offset is left alone.
                    If _selectedTab.WatermarkImageOffset.X <> WATERMARK_OFFSET_NOTSET_X AndAlso _selectedTab.WatermarkImageOffset.Y <> WATERMARK_OFFSET_NOTSET_Y Then
                        ' The Tab has been asked to handle the watermark offset, so oblige
                        MetroForm.WatermarkImageOffset = _selectedTab.WatermarkImageOffset
                    End If

                End If

                ' Raised after MetroForm has been updated; the reason is reset afterwards so the
                ' next change starts from Unknown.
                RaiseEvent TabChanged(Me, New TabChangedEventArgs(oldTab, _selectedTab, tabChangeReason))
                tabChangeReason = ChangeReasons.Unknown
            End Set
        End Property

        ''' <summary>
        ''' The constructor attaches Tab_CollectionChanged outside design mode, so adding, removing,
        ''' replacing or moving tabs re-renders; editing a Tab's own properties raises nothing and
        ''' shows only at the next render.
        ''' </summary>
        Private WithEvents _tabs As TabCollection
        <Category(""), _
         DefaultValue(GetType(TabCollection), Nothing), _
         Description(""), _
         Browsable(True), _
         DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property Tabs() As TabCollection
            Get
                Return _tabs
            End Get
        End Property
#End Region

#Region "Visual behaviour"
        ''' <summary>
        ''' Caption text; it is drawn only together with Image, so setting Text alone shows no
        ''' caption.
        ''' </summary>
        Private _text As String = ""
        <Category("Appearance"), _
         DefaultValue(""), _
         Description(""), _
         Browsable(True), _
         DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
        Public Overrides Property Text() As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                ' Only the caption area is drawn over the current buffer, rather than a full
                ' Recalculate, and then the control is invalidated.
                RedrawCaption(True)
            End Set
        End Property

        ''' <summary>
        ''' The caption text brushes come from the theme at construction and again on every theme
        ''' change; _textCurrentBrush points at one of the two and is switched by the hover
        ''' handlers, which test it against _textHoverBrush with Equals.
        ''' </summary>
        Private _textNormalBrush As SolidBrush = ActiveTheme.Brushes.AccentLightLight
        Private _textHoverBrush As SolidBrush = ActiveTheme.Brushes.AccentText
        Private _textCurrentBrush As SolidBrush = _textNormalBrush
        ''' <summary>
        ''' Shared by the caption and every tab label; the constructor hides the ampersand hotkey
        ''' marker and Tabber_ChangeUICues toggles it.
        ''' </summary>
        Private textStringFormat As StringFormat
        ''' <summary>
        ''' Moves the caption: X is added to its centred position and Y is used directly as its top
        ''' edge.
        ''' </summary>
        Private _textOffset As Point = New Point(0, 12)
        <Category("Appearance"), _
         DefaultValue(GetType(Point), "0,12"), _
         Description(""), _
         Browsable(True)> _
        Public Property TextOffset() As Point
            Get
                Return _textOffset
            End Get
            Set(value As Point)
                _textOffset = value
                Recalculate(True)
            End Set
        End Property

        ''' <summary>
        ''' _image is drawn while the pointer is over the caption, _imageHover holds a
        ''' half-transparent copy drawn otherwise, and _imageCurrent is whichever one RedrawCaption
        ''' should use.
        ''' </summary>
        Private _image As Image
        Private _imageHover As Image
        Private _imageCurrent As Image
        <Category("Appearance"), _
         DefaultValue(GetType(Image), Nothing), _
         Description(""), _
         Browsable(True)> _
        Public Property Image() As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                ' The control takes ownership of an assigned image: assigning again disposes the
                ' previous image and its copy, so a caller should not keep using an image after
                ' replacing it.
                If _image IsNot Nothing Then
                    _image.Dispose()
                End If
                If _imageHover IsNot Nothing Then
                    _imageHover.Dispose()
                End If

                _image = value
                If value IsNot Nothing Then _imageHover = VellaZa.Suite.Metro.Utility.Image.SetAlpha(value, 0.5F)
                ' Starts in the not-hovered state, which draws the half-transparent copy.
                _imageCurrent = _imageHover

                Recalculate(True)
            End Set
        End Property

        ''' <summary>
        ''' Stored locally and on the base control; the Zune renderers clear with it, and the
        ''' accented horizontal fade and the Zune bottom gradient blend into it.
        ''' </summary>
        Private _backColor As Color = Color.White
        <Category("Appearance"), _
         DefaultValue(GetType(Color), "White"), _
         Description(""), _
         Browsable(True)> _
        Public Overrides Property BackColor() As Color
            Get
                Return _backColor
            End Get
            Set(value As Color)
                MyBase.BackColor = value
                _backColor = value
                Recalculate(True)
            End Set
        End Property

        ''' <summary>
        ''' Only the vertical Zune renderer uses this brush, for the labels of enabled tabs.
        ''' </summary>
        Private _foreColor As Color = SystemColors.ControlText
        Private _foreBrush As Brush = SystemBrushes.ControlText
        <Category("Appearance"), _
         DefaultValue(GetType(SystemColors), "ControlText"), _
         Description(""), _
         Browsable(True)> _
        Public Overrides Property ForeColor() As Color
            Get
                Return _foreColor
            End Get
            Set(value As Color)
                MyBase.ForeColor = value
                _foreColor = value
                ' The shared system brush is never disposed; any brush created by an earlier call
                ' to this setter is.
                If _foreBrush IsNot SystemBrushes.ControlText Then _foreBrush.Dispose()
                _foreBrush = New SolidBrush(_foreColor)
                Recalculate(True)
            End Set
        End Property


        ''' <summary>
        ''' Y of the first tab label in the vertical renderers; the horizontal renderers do not use
        ''' it.
        ''' </summary>
        Private _initialItemPadding As Integer = 52
        <Category("Appearance"), _
         DefaultValue(52), _
         Description(""), _
         Browsable(True)> _
        Public Property InitialItemPadding() As Integer
            Get
                Return _initialItemPadding
            End Get
            Set(value As Integer)
                _initialItemPadding = value
                Recalculate(True)
            End Set
        End Property

        ''' <summary>
        ''' Left is the label X in vertical layouts and is added to each tab's width in horizontal
        ''' ones; Top is added between vertical tabs and is split evenly above and below the label
        ''' inside its Zone; Bottom and Right only lengthen the step to the next tab.
        ''' </summary>
        Private _itemPadding As Padding
        <Category("Appearance"), _
         DefaultValue(GetType(Padding), "18,20,0,0"), _
         Description(""), _
         Browsable(True)> _
        Public Property ItemPadding() As Padding
            Get
                Return _itemPadding
            End Get
            Set(value As Padding)
                _itemPadding = value
                Recalculate(True)
            End Set
        End Property

        ''' <summary>
        ''' Read only by the accented horizontal renderer, which then fades the top 12 rows from
        ''' BackColor into the accent colour.
        ''' </summary>
        Private _showFadeIn As Boolean
        <Category("Appearance"), _
         Description(""), _
         Browsable(True), _
         DefaultValue(False)> _
        Public Property ShowFadeIn() As Boolean
            Get
                Return _showFadeIn
            End Get
            Set(value As Boolean)
                _showFadeIn = value
                Recalculate(True)
            End Set
        End Property

        ''' <summary>
        ''' Together with TabberOrientation, selects which of the four renderers Recalculate calls.
        ''' </summary>
        Private _tabberStyle As TabberStyles = TabberStyles.Accented
        <Category("Appearance"), _
         Description(""), _
         Browsable(True), _
         DefaultValue(GetType(TabberStyles), "Accented")> _
        Public Property TabberStyle() As TabberStyles
            Get
                Return _tabberStyle
            End Get
            Set(value As TabberStyles)
                _tabberStyle = value
                Recalculate(True)
            End Set
        End Property

        ''' <summary>
        ''' Read only by the Zune renderers; the accented ones always draw their own 7-pixel
        ''' gradient.
        ''' </summary>
        Private _tabberShadowStyle As TabberShadowStyles = TabberShadowStyles.Gradient
        <Category("Appearance"),
         Description("Whether to draw a drop-shadow separating the tabs and content, and what style to draw it in."),
         Browsable(True),
         DefaultValue(GetType(TabberShadowStyles), "Gradient")>
        Public Property TabberShadowStyle() As TabberShadowStyles
            Get
                Return _tabberShadowStyle
            End Get
            Set(value As TabberShadowStyles)
                _tabberShadowStyle = value
                Recalculate(True)
            End Set
        End Property

        Private _tabberOrientation As TabberOrientations = TabberOrientations.Vertical
        <Category("Appearance"),
         Description(""),
         Browsable(True),
         DefaultValue(GetType(TabberOrientations), "Vertical")>
        Public Property TabberOrientation() As TabberOrientations
            Get
                Return _tabberOrientation
            End Get
            Set(value As TabberOrientations)
                _tabberOrientation = value
                Recalculate(True)
            End Set
        End Property
#End Region

        Public Sub New()
            InitializeComponent()
            ' UserPaint with AllPaintingInWmPaint and OptimizedDoubleBuffer puts all drawing in
            ' OnPaint, and ResizeRedraw invalidates on every resize, which is why Tabber_Resize
            ' can re-render without invalidating.
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.ContainerControl Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.UserPaint, True)
            textStringFormat = New StringFormat(StringFormatFlags.FitBlackBox Or StringFormatFlags.NoClip Or StringFormatFlags.NoWrap) With {
                .HotkeyPrefix = HotkeyPrefix.Hide
            }
            ' The first buffer matches the control's size at construction; Recalculate rebuilds it
            ' as soon as the size differs.
            bitmapWidth = Width
            bitmapHeight = Height
            buffer = New Bitmap(bitmapWidth, bitmapHeight, Imaging.PixelFormat.Format32bppPArgb)
            If Not DesignMode Then
                highlightColorRamp = New VellaZa.Suite.Metro.Utility.ColorRamp()
            End If

            ' Created before the closing Recalculate, which walks the collection.
            _tabs = New TabCollection()
            ItemPadding = New Padding(18, 20, 0, 0)
            Me.Font = MetroBackend.ActiveTheme.Fonts.Section

            ' The collection and theme hooks are attached only outside design mode.
            If Not DesignMode Then
                AddHandler _tabs.CollectionChanged, AddressOf Tab_CollectionChanged

                Subscription = New MetroBackend.Subscription(Me)
                MetroBackend.AddSubscription(Subscription)
            End If

            ' Clearing the flag first is what lets this Recalculate perform the first full render;
            ' every setter call above returned early.
            isInitialising = False
            Recalculate(True)
        End Sub

#Region "Methods"
        ''' <summary>
        ''' While something is dragged over the strip, resting on an eligible tab (visible, enabled,
        ''' with text) selects it; the first Zone that contains the pointer ends the search even
        ''' when its tab is not eligible.
        ''' </summary>
        Private Sub Tabber_DragOver(sender As Object, e As DragEventArgs) Handles Me.DragOver
            If Not AllowDrop Then
                Return
            End If
            If _tabs.Count = 0 Then
                ' With no tabs there is nowhere to drop, so the drag is refused; otherwise Effect
                ' is not changed here.
                e.Effect = DragDropEffects.None
                Return
            End If
            ' MousePosition is in screen coordinates, so it is converted to client coordinates
            ' before the Zones are tested.
            Dim cursorPoint = PointToClient(MousePosition)
            For Each currentTab In _tabs
                If currentTab.Zone.Contains(cursorPoint) Then
                    If (currentTab.IsVisible AndAlso currentTab.IsEnabled) AndAlso (currentTab.Text IsNot Nothing AndAlso currentTab.Text.Length > 0) Then
                        If currentTab IsNot SelectedTab Then
                            SelectedTab = currentTab
                        End If
                    End If
                    Return
                End If
            Next
        End Sub

        Private Sub Tabber_ChangeUICues(sender As Object, e As UICuesEventArgs) Handles Me.ChangeUICues
            ' Shows the ampersand underline only when keyboard cues are requested, then re-renders
            ' so every label picks up the change.
            textStringFormat.HotkeyPrefix = If(Not e.ShowKeyboard, HotkeyPrefix.Hide, HotkeyPrefix.Show)
            Recalculate(True)
        End Sub

        Private Sub Tabber_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
            ' False because ResizeRedraw already invalidates; this only rebuilds the buffer at the
            ' new size and lays the Zones out again.
            Recalculate(False)
        End Sub

        Private Sub Tabber_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyUp
            ' PageUp (Prior) and Up move back, PageDown (Next) and Down move forward, and Home and
            ' End jump to the first and last eligible tab.
            Select Case e.KeyCode
                Case Keys.Prior, Keys.Up
                    SelectPreviousTab()
                    e.Handled = True
                Case Keys.Home
                    SelectFirstTab()
                    e.Handled = True
                Case Keys.Next, Keys.Down
                    SelectNextTab()
                    e.Handled = True
                Case Keys.End
                    SelectLastTab()
                    e.Handled = True
            End Select
        End Sub

        ''' <summary>
        ''' Caption hover is handled first; outside the caption the handler either drags the form,
        ''' when there are no tabs, or updates each tab's highlight and raises TabHover for every
        ''' tab whose state flips.
        ''' </summary>
        Private Sub Tabber_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseMove
            If Not captionRectangle.IsEmpty AndAlso captionRectangle.Contains(e.Location) Then
                ' captionHighlighted makes entering cost one redraw and one CaptionHover rather
                ' than one per mouse move.
                If Not captionHighlighted Then
                    _textCurrentBrush = _textHoverBrush
                    _imageCurrent = _image

                    captionHighlighted = True

                    RedrawCaption(True)
                    RaiseEvent CaptionHover(Me, New CaptionHoverEventArgs(True))
                End If
            Else
                captionHighlighted = False
                ' Leaving is detected from which brush is current, so the not-hovered redraw and
                ' event also happen only once.
                If _textCurrentBrush.Equals(_textHoverBrush) Then
                    _textCurrentBrush = _textNormalBrush
                    _imageCurrent = _imageHover

                    RedrawCaption(True)
                    RaiseEvent CaptionHover(Me, New CaptionHoverEventArgs(False))
                End If

                If _tabs.Count = 0 Then
                    ' An empty strip acts as a drag handle: moving with the left button held asks
                    ' MetroForm to perform a drag.
                    If e.Button = MouseButtons.Left AndAlso MetroForm IsNot Nothing Then
                        MetroForm.PerformDrag()
                    End If
                Else
                    Dim redraw = False
                    Dim hasContainer = False
                    For Each currentTab In _tabs
                        ' Hidden, disabled and text-less tabs never highlight, the same rule that
                        ' click selection uses.
                        If Not currentTab.IsVisible OrElse Not currentTab.IsEnabled OrElse currentTab.Text Is Nothing OrElse currentTab.Text.Length = 0 Then
                            Continue For
                        End If

                        If currentTab.Zone.Contains(e.Location) Then
                            hasContainer = True
                        End If

                        ' Only tabs whose stored highlight differs from the hit test change, so
                        ' each enter or leave raises exactly one TabHover.
                        If currentTab.IsHighlighted <> currentTab.Zone.Contains(e.Location) Then
                            Dim args = New TabHoverEventArgs(currentTab, currentTab.Zone.Contains(e.Location))
                            currentTab.IsHighlighted = args.IsHighlighted

                            redraw = True
                            RaiseEvent TabHover(Me, args)
                        End If
                    Next
                    ' The buffer is re-rendered on every move outside the caption; redraw only
                    ' decides whether the control is invalidated.
                    Recalculate(redraw)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Only the left button acts. A click in the caption raises CaptionClick; otherwise the
        ''' first eligible tab whose Zone contains the point is selected with reason User.
        ''' </summary>
        Private Sub Tabber_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseClick
            If e.Button <> MouseButtons.Left Then
                Return
            End If
            If Not captionRectangle.IsEmpty AndAlso captionRectangle.Contains(e.Location) Then
                RaiseEvent CaptionClick(Me, e)
            Else
                For Each currentTab In _tabs
                    If Not currentTab.IsVisible OrElse Not currentTab.IsEnabled OrElse currentTab.Text.IsEmpty() Then
                        Continue For
                    End If
                    If currentTab.Zone.Contains(e.Location) Then
                        tabChangeReason = ChangeReasons.User
                        SelectedTab = currentTab
                        Exit For
                    End If
                Next
                ' Re-renders even when no tab was hit or the change was cancelled.
                Recalculate(True)
            End If
        End Sub

        ''' <summary>
        ''' With nothing selected and tabs present, the first wheel step selects Tabs(0) without
        ''' checking it; afterwards a notch up (Delta 120) goes to the previous tab and a notch down
        ''' (Delta -120) to the next. With an empty collection, SelectNextTab returns at once.
        ''' </summary>
        Private Sub Tabber_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseWheel
            If Me.SelectedTab Is Nothing AndAlso Me.Tabs.Count > 0 Then
                Me.SelectedTab = Me.Tabs(0)
            Else
                If e.Delta > 100 Then
                    Me.SelectPreviousTab()
                Else
                    Me.SelectNextTab()
                End If

            End If


        End Sub

        ''' <summary>
        ''' Clears caption hover and every tab highlight when the pointer leaves, raising TabHover
        ''' with False for each tab that was lit, and re-renders only if something actually changed.
        ''' </summary>
        Private Sub Tabber_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseLeave
            Dim forceRedraw As Boolean

            If _textCurrentBrush.Equals(_textHoverBrush) Then
                _textCurrentBrush = _textNormalBrush
                _imageCurrent = _imageHover
                forceRedraw = True
            End If

            For Each currentTab In _tabs
                If Not currentTab.IsHighlighted Then Continue For
                forceRedraw = True
                currentTab.IsHighlighted = False
                RaiseEvent TabHover(sender, New TabHoverEventArgs(currentTab, False))
            Next

            If forceRedraw Then
                Recalculate(True)
            End If
        End Sub

        ''' <summary>
        ''' Any add, remove, replace, move or reset lays the tabs out again and redraws them.
        ''' </summary>
        Private Sub Tab_CollectionChanged(ByVal sender As Object, ByVal e As Specialized.NotifyCollectionChangedEventArgs)
            Recalculate(True)
        End Sub

        ''' <summary>
        ''' Selects the default tab for when the Component is first shown.
        ''' </summary>
        Public Sub SelectDefaultTab()
            If _tabs.Count = 0 Then
                Return
            End If
            ' The first visible, enabled tab marked IsDefault wins even without text; if it is
            ' already selected, no events fire.
            For Each currentTab In _tabs
                If currentTab.IsDefault AndAlso currentTab.IsEnabled AndAlso currentTab.IsVisible Then
                    If currentTab IsNot SelectedTab Then
                        SelectedTab = currentTab
                    End If
                    Return
                End If
            Next

            ' Reached only when no tab qualified above: the first visible, enabled tab with text
            ' is chosen, and if none qualifies the selection is left unchanged.
            For Each currentTab In _tabs
                If Not currentTab.IsEnabled OrElse Not currentTab.IsVisible OrElse currentTab.Text Is Nothing OrElse Not currentTab.Text.IsNotEmpty() Then
                    Continue For
                End If
                SelectedTab = currentTab
                Exit For
            Next
        End Sub

        ''' <summary>
        ''' Selects the tab with the given "name", if it exists.
        ''' </summary>
        ''' <param name="key">The "name" of the tab to activate.</param>
        Public Sub SelectTabByKey(ByVal key As String)
            If _tabs.Count = 0 Then
                Return
            End If
            ' Matching ignores case by lowering both sides, so key "Home" finds PanelName "home";
            ' the tab must also be visible, enabled and have text. An empty key skips the search.
            If key.IsNotEmpty() Then
                key = key.ToLower()
                For Each currentTab In _tabs
                    If currentTab.PanelName.ToLower() = key AndAlso currentTab.IsEnabled AndAlso currentTab.IsVisible AndAlso currentTab.Text IsNot Nothing AndAlso currentTab.Text.Length > 0 Then
                        If currentTab IsNot SelectedTab Then
                            SelectedTab = currentTab
                        End If
                        Exit For
                    End If
                Next
            End If
            ' Falls back to the default tab only when nothing is selected at all; an unmatched key
            ' leaves an existing selection in place.
            If SelectedTab Is Nothing Then
                SelectDefaultTab()
            End If
        End Sub

        ''' <summary>
        ''' Selects the first tab in the Tabs collection that is valid and available.
        ''' </summary>
        Public Sub SelectFirstTab()
            ' Hidden and disabled tabs are skipped; if the first eligible tab is already selected,
            ' no events fire.
            For Each currentTab In Tabs
                If Not currentTab.IsVisible OrElse Not currentTab.IsEnabled Then
                    Continue For
                End If
                If SelectedTab Is currentTab Then
                    Return
                End If
                SelectedTab = currentTab
                Exit For
            Next
        End Sub

        ''' <summary>
        ''' Selects the tab before <see cref="SelectedTab"/> which is valid and available.
        ''' </summary>
        Public Sub SelectPreviousTab()
            ' With no selection IndexOf returns -1, so index becomes -2 and nothing happens.
            ' Starting from index 3, if tabs 2 and 1 are hidden or disabled, the loop lands on 0;
            ' if 0 is too, it stops without a change.
            Dim index As Integer = Tabs.IndexOf(SelectedTab) - 1
            If index < 0 Then
                Return
            End If
            While Not Tabs(index).IsEnabled OrElse Not Tabs(index).IsVisible
                index -= 1
                If index < 0 Then
                    Return
                End If
            End While
            SelectedTab = Tabs(index)
        End Sub

        ''' <summary>
        ''' Selects the tab after <see cref="SelectedTab"/> which is valid and available.
        ''' </summary>
        Public Sub SelectNextTab()
            ' With no selection IndexOf returns -1, so the scan starts at 0 and picks the first
            ' visible, enabled tab; from the last tab, index equals Count and nothing happens.
            Dim index As Integer = Tabs.IndexOf(SelectedTab) + 1
            If index >= Tabs.Count Then
                Return
            End If
            For i As Integer = index To Tabs.Count - 1
                If Not Tabs(i).IsEnabled OrElse Not Tabs(i).IsVisible Then
                    Continue For
                End If
                If SelectedTab Is Tabs(i) Then
                    Return
                End If
                SelectedTab = Tabs(i)
                Exit For
            Next
        End Sub

        ''' <summary>
        ''' Selects the last tab in the Tabs collection that is valid and available.
        ''' </summary>
        Public Sub SelectLastTab()
            ' Scans backwards for the last visible, enabled tab; if that tab is already selected,
            ' no events fire.
            For i As Integer = Tabs.Count - 1 To 0 Step -1
                Dim currentTab As Tab = Tabs(i)
                If Not currentTab.IsVisible OrElse Not currentTab.IsEnabled Then
                    Continue For
                End If
                If SelectedTab Is currentTab Then
                    Return
                End If
                SelectedTab = currentTab
                Exit For
            Next
        End Sub

        ''' <summary>
        ''' Finds the tab at the given Point, if there is one
        ''' </summary>
        ''' <param name="point">A Point, usually the current pointer location</param>
        ''' <returns>The Tab located at the given Point, or nothing if no such Tab exists.</returns>
        ''' <remarks>This only searches visible Tabs in the collection</remarks>
        Public Function GetTabAtPoint(ByVal point As Point) As Tab
            ' Only visibility is checked, not IsEnabled or text, and the answer comes from the
            ' Zones of the last render.
            For Each currentTab In _tabs
                If Not currentTab.IsVisible Then
                    Continue For
                End If
                If currentTab.Zone.Contains(point) Then
                    Return currentTab
                End If
            Next
            Return Nothing
        End Function
#End Region

#Region "Internal calculation and painting methods"
        ''' <summary>
        ''' True while the pointer is over the caption; MouseMove uses it to fire hover once, and a
        ''' theme change uses it to restore the matching brush.
        ''' </summary>
        Private captionHighlighted As Boolean

        ''' <summary>
        ''' Draws the caption onto the current buffer without clearing it and updates
        ''' captionRectangle. The renderers pass False because Recalculate invalidates afterwards;
        ''' the Text setter and hover handlers pass True.
        ''' </summary>
        Private Sub RedrawCaption(ByVal forceRedraw As Boolean)
            ' Create the graphics we'll draw on to
            Using g As Graphics = Graphics.FromImage(buffer)
                ' A caption needs both text and an Image; otherwise only the hit rectangle is
                ' cleared.
                If _text IsNot Nothing AndAlso _text.Length > 0 AndAlso _image IsNot Nothing Then
                    ' Measure the text string
                    Dim textSize = g.MeasureString(_text, Me.Font, Width)

                    ' Calculate position of text
                    Dim locationPoint As Point = New Point(CInt(Me.Width / 2 - textSize.Width / 2 - _image.Width / 2) + _textOffset.X, _textOffset.Y)
                    ' Text and image are centred as one unit: with Width 200, text 80 wide, a
                    ' 16x16 image and offset (0,12), X = 100 - 40 - 8 = 52, so the rectangle is
                    ' (52, 12, 96, 18) and the image is drawn at (133, 14).
                    captionRectangle = New Rectangle(locationPoint.X, locationPoint.Y, CInt(textSize.Width + _image.Width), _image.Height + 2)

                    ' Draw caption background
                    g.FillRectangle(MetroBackend.ActiveTheme.Brushes.Accent, captionRectangle)

                    ' Draw caption text
                    g.DrawString(_text, Me.Font, _textCurrentBrush, locationPoint, textStringFormat)
                    ' The size is taken from _image, so the half-transparent copy is drawn at the
                    ' same size as the original.
                    g.DrawImage(_imageCurrent, locationPoint.X + textSize.Width + 1, locationPoint.Y + 2, _image.Width, _image.Height)
                Else
                    If Not captionRectangle.IsEmpty Then
                        ' Assigning Nothing resets the structure to an empty Rectangle, which
                        ' turns off caption hit tests.
                        captionRectangle = Nothing
                    End If
                End If

            End Using

            If forceRedraw Then Me.Invalidate()
        End Sub

        ''' <summary>
        ''' Central re-render: returns during construction or at zero size, rebuilds the buffer when
        ''' the size has changed, redraws background, caption and tabs into it, and invalidates only
        ''' when asked.
        ''' </summary>
        Friend Sub Recalculate(ByVal forceRedraw As Boolean)
            'perform invalid recalc checks that can occur during initialization
            If isInitialising Then
                Return
            End If

            ' A bitmap cannot be created with a zero dimension, so a collapsed control keeps its
            ' old buffer until it has area again.
            If Width = 0 OrElse Height = 0 Then
                Return
            End If

            ' Update buffers if required
            If buffer Is Nothing OrElse bitmapWidth <> Width OrElse bitmapHeight <> Height Then
                ' Recreate the buffers
                If buffer IsNot Nothing Then
                    ' The old buffer is disposed before being replaced, so only one bitmap is held
                    ' at a time.
                    buffer.Dispose()
                End If

                ' Determine the new size
                bitmapWidth = Width
                bitmapHeight = Height

                ' Create new buffers at the new size
                buffer = New Bitmap(bitmapWidth, bitmapHeight, Imaging.PixelFormat.Format32bppPArgb)
            End If

            'draw the background and caption
            Select Case _tabberStyle
                ' Style picks the colour scheme and orientation the layout; each renderer also
                ' stores the Zone of every tab it lays out, for hit testing.
                Case TabberStyles.Accented
                    If _tabberOrientation = TabberOrientations.Vertical Then
                        Recalculate_AccentedVertical()
                    Else
                        Recalculate_AccentedHorizontal()
                    End If
                Case TabberStyles.Zune
                    If _tabberOrientation = TabberOrientations.Vertical Then
                        Recalculate_ZuneVertical()
                    Else
                        Recalculate_ZuneHorizontal()
                    End If
            End Select

            ' Invalidate queues a paint, and OnPaint then copies the freshly drawn buffer.
            If forceRedraw Then Me.Invalidate()
        End Sub

        ''' <summary>
        ''' Accent background, a vertical list of full-width tabs, and a 7-pixel gradient on the
        ''' right edge. With ItemPadding (18,20,0,0), InitialItemPadding 52 and 20-pixel text, the
        ''' first label sits at (18,52) with Zone y 42 and height 40, and the next label at 92, so
        ''' Zones touch with no gap while Bottom is 0.
        ''' </summary>
        Private Sub Recalculate_AccentedVertical()
            Using g As Graphics = Graphics.FromImage(buffer)
                g.InterpolationMode = InterpolationMode.NearestNeighbor

                g.FillRectangle(MetroBackend.ActiveTheme.Brushes.Accent, 0, 0, Width, Height)
                ' The caption is drawn right after the background, so tab fills drawn later cover
                ' it wherever they overlap.
                RedrawCaption(False)

                ' So while the text will be needing their bounds etc. painting now the caption is being drawn, its easier to deal with the loop seperately
                ' Draw the text in their new locations
                If Tabs.Count > 0 Then
                    Dim locationX As Integer = _itemPadding.Left
                    Dim locationY As Integer = _initialItemPadding
                    Dim tabZoneBrush As SolidBrush

                    For Each currentTab In Tabs
                        ' In design mode hidden tabs are still laid out and drawn; at run time
                        ' they are skipped and their Zone is not updated.
                        If Not DesignMode AndAlso Not currentTab.IsVisible Then
                            Continue For
                        End If

                        ' Measure the Text string size
                        Dim textSize As SizeF

                        ' Separators get no Zone and no drawing; they only advance the layout by
                        ' Top plus half the measured text height plus Bottom.
                        If Not currentTab.IsSeparator Then
                            textSize = g.MeasureString(currentTab.Text, Font, Width)

                            ' Calculate position of text
                            currentTab.Zone = New Rectangle(0,
                                                     locationY - CInt(_itemPadding.Top / 2),
                                                     Width,
                                                     CInt(textSize.Height + _itemPadding.Top))

                            ' Determine tab zone brush
                            If _selectedTab Is currentTab Then
                                ' Selected tabs get the lightest accent fill, highlighted ones a
                                ' lighter fill, others none; disabled labels use the grey text
                                ' brush.
                                tabZoneBrush = MetroBackend.ActiveTheme.Brushes.AccentLightLight
                                g.FillRectangle(tabZoneBrush, currentTab.Zone)
                            Else
                                If currentTab.IsHighlighted Then
                                    tabZoneBrush = MetroBackend.ActiveTheme.Brushes.AccentLight
                                    g.FillRectangle(tabZoneBrush, currentTab.Zone)
                                Else
                                    tabZoneBrush = CType(Brushes.Transparent, SolidBrush)
                                End If
                            End If

                            ' Draw Tab text
                            g.DrawString(currentTab.Text, Font, If(currentTab.IsEnabled, MetroBackend.ActiveTheme.Brushes.AccentText, MetroBackend.ActiveTheme.Brushes.AccentGreyText), New Point(locationX, locationY), textStringFormat)

                        Else
                            textSize = g.MeasureString(currentTab.Text, Font, Width)

                            textSize = New Size(CInt(textSize.Width), CInt(textSize.Height \ 2))
                        End If

                        ' Increment locationY
                        locationY = CInt(locationY + (_itemPadding.Top + textSize.Height + _itemPadding.Bottom))

                    Next
                End If

                ' The 7 columns at the right edge fade from the accent colour to its darkest
                ' shade, left to right, over the tab fills.
                Dim shadowX As Integer = Width - 7

                ' Draw the drop-shadow over the contained item
                Using shadowBrush As New LinearGradientBrush(New Rectangle(shadowX, 1, 7, Height - 2), ActiveTheme.Colors.Accent, ActiveTheme.Colors.AccentDarkDark, LinearGradientMode.Horizontal)
                    g.FillRectangle(shadowBrush, shadowX, 1, 7, Height - 1)
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Accent background with full-height tabs laid out left to right, labels centred in their
        ''' Zone and 15 pixels above the bottom, then a 7-pixel gradient along the bottom. With Left
        ''' 18, Right 0 and a 60-pixel label, the Zone is (18, 0, 78, Height), the label X is 39 -
        ''' 30 + 18 = 27, and the next tab starts at 96, exactly where this Zone ends.
        ''' </summary>
        Private Sub Recalculate_AccentedHorizontal()
            Using g As Graphics = Graphics.FromImage(buffer)
                g.InterpolationMode = InterpolationMode.NearestNeighbor

                g.FillRectangle(MetroBackend.ActiveTheme.Brushes.Accent, 0, 0, Width, Height)
                RedrawCaption(False)

                If _tabs.Count > 0 Then
                    Dim locationX As Integer = _itemPadding.Left
                    Dim locationY As Integer = _initialItemPadding
                    Dim tabZoneBrush As SolidBrush = Nothing

                    For Each currentTab In Tabs
                        If Not DesignMode AndAlso Not currentTab.IsVisible Then
                            Continue For
                        End If

                        ' Measure the Text string size
                        Dim textSize As SizeF

                        If Not currentTab.IsSeparator Then

                            textSize = g.MeasureString(currentTab.Text, Font, Width)

                            currentTab.Zone = New Rectangle(locationX,
                                                     0,
                                                     CInt(textSize.Width + _itemPadding.Left),
                                                     Height)

                            ' Determine tab zone color
                            If _selectedTab Is currentTab Then
                                tabZoneBrush = MetroBackend.ActiveTheme.Brushes.AccentLightLight
                                g.FillRectangle(tabZoneBrush, currentTab.Zone)
                            Else
                                If currentTab.IsHighlighted Then
                                    tabZoneBrush = MetroBackend.ActiveTheme.Brushes.AccentLight
                                    g.FillRectangle(tabZoneBrush, currentTab.Zone)
                                Else
                                    tabZoneBrush = CType(Brushes.Transparent, SolidBrush)
                                End If
                            End If

                            ' Draw Tab text
                            g.DrawString(currentTab.Text, Font, If(currentTab.IsEnabled, MetroBackend.ActiveTheme.Brushes.AccentText, MetroBackend.ActiveTheme.Brushes.AccentGreyText), New Point(currentTab.Zone.Width \ 2 - CInt(textSize.Width) \ 2 + locationX, CInt(Height - textSize.Height - 15)), textStringFormat)

                        Else
                            textSize = g.MeasureString(currentTab.Text, Font, Width)
                            textSize = New Size(CInt(textSize.Width), CInt(textSize.Height \ 2))
                        End If


                        ' Increment locationX
                        locationX = CInt(locationX + (_itemPadding.Left + textSize.Width + _itemPadding.Right))
                    Next
                End If

                ' Drawn after the tabs, so the bottom 7 rows of every Zone are covered by the
                ' shadow.
                Dim shadowY As Integer = Height - 7

                ' Draw the drop-shadow over the contained item
                Using shadowBrush As New LinearGradientBrush(New Rectangle(0, shadowY, Width, 7), ActiveTheme.Colors.Accent, ActiveTheme.Colors.AccentDarkDark, LinearGradientMode.Vertical)
                    g.FillRectangle(shadowBrush, 0, shadowY, Width, 7)
                End Using

                ' Drawn last, so the fade lies over the top 12 rows of the tabs and the caption as
                ' well.
                If _showFadeIn Then
                    ' Draw a vertical gradient to imitate the highlight line
                    Using fadeBrush As New LinearGradientBrush(New Rectangle(0, 0, Width, 12), Me.BackColor, ActiveTheme.Colors.Accent, LinearGradientMode.Vertical)
                        g.FillRectangle(fadeBrush, 0, 0, Width, 12)
                    End Using
                End If

            End Using
        End Sub

        ''' <summary>
        ''' BackColor background, the same layout and fills as the accented vertical renderer,
        ''' labels in ForeColor or GrayText, and a right-edge shadow chosen by TabberShadowStyle.
        ''' </summary>
        Private Sub Recalculate_ZuneVertical()
            Using g As Graphics = Graphics.FromImage(buffer)
                g.InterpolationMode = InterpolationMode.NearestNeighbor

                g.Clear(Me.BackColor)
                RedrawCaption(False)

                ' So while the text will be needing their bounds etc. painting now the caption is being drawn, its easier to deal with the loop seperately
                ' Draw the text in their new locations
                If Tabs.Count > 0 Then
                    Dim locationX As Integer = _itemPadding.Left
                    Dim locationY As Integer = _initialItemPadding
                    Dim tabZoneBrush As SolidBrush

                    For Each currentTab In Tabs
                        If Not DesignMode AndAlso Not currentTab.IsVisible Then
                            Continue For
                        End If

                        ' Measure the Text string size
                        Dim textSize As SizeF

                        If Not currentTab.IsSeparator Then
                            textSize = g.MeasureString(currentTab.Text, Font, Width)

                            ' Calculate position of text
                            currentTab.Zone = New Rectangle(0,
                                                     locationY - CInt(_itemPadding.Top / 2),
                                                     Width,
                                                     CInt(textSize.Height + _itemPadding.Top))

                            ' Determine tab zone brush
                            If _selectedTab Is currentTab Then
                                tabZoneBrush = MetroBackend.ActiveTheme.Brushes.AccentLightLight
                                g.FillRectangle(tabZoneBrush, currentTab.Zone)
                            Else
                                If currentTab.IsHighlighted Then
                                    tabZoneBrush = MetroBackend.ActiveTheme.Brushes.AccentLight
                                    g.FillRectangle(tabZoneBrush, currentTab.Zone)
                                Else
                                    tabZoneBrush = CType(Brushes.Transparent, SolidBrush)
                                End If
                            End If


                            ' Draw Tab text
                            g.DrawString(currentTab.Text, Font, If(currentTab.IsEnabled, _foreBrush, SystemBrushes.GrayText), New Point(locationX, locationY), textStringFormat)
                        Else
                            textSize = g.MeasureString(currentTab.Text, Font, Width)

                            textSize = New Size(CInt(textSize.Width), CInt(textSize.Height \ 2))
                        End If

                        ' Increment locationY
                        locationY = CInt(locationY + (_itemPadding.Top + textSize.Height + _itemPadding.Bottom))
                    Next
                End If

                ' Gradient draws a 7-pixel band and Line a one-pixel line on the last column; None
                ' and GradientCentred draw nothing in this renderer.
                Select Case _tabberShadowStyle
                    Case TabberShadowStyles.Gradient
                        Dim shadowX As Integer = Width - 7

                        ' Draw the drop-shadow over the contained item
                        Using shadowBrush As New LinearGradientBrush(New Rectangle(shadowX, 1, 7, Height - 2), If(_tabberStyle = TabberStyles.Accented, ActiveTheme.Colors.Accent, Color.White), If(_tabberStyle = TabberStyles.Accented, ActiveTheme.Colors.AccentDarkDark, Color.Silver), LinearGradientMode.Horizontal)
                            g.FillRectangle(shadowBrush, shadowX, 1, 7, Height - 2)
                        End Using
                    Case TabberShadowStyles.Line
                        ' Draw a line
                        g.DrawLine(ActiveTheme.Pens.ControlDarkDark, bitmapWidth - 1, 0, bitmapWidth - 1, bitmapHeight - 1)
                End Select

            End Using
        End Sub

        ''' <summary>
        ''' BackColor background, lower-cased labels, and a bottom strip whose height, lineWidth,
        ''' depends on TabberShadowStyle and is kept out of every Zone.
        ''' </summary>
        Private Sub Recalculate_ZuneHorizontal()

            ' Strip height: 5 for either gradient style, 1 for Line, and it stays 0 for None.
            Dim lineWidth As Integer = 0

            Select Case _tabberShadowStyle
                Case TabberShadowStyles.Gradient, TabberShadowStyles.GradientCentred
                    lineWidth = 5
                Case TabberShadowStyles.Line
                    lineWidth = 1
            End Select


            Using g As Graphics = Graphics.FromImage(buffer)
                g.InterpolationMode = InterpolationMode.NearestNeighbor

                g.Clear(Me.BackColor)
                RedrawCaption(False)

                If _tabs.Count > 0 Then
                    Dim locationX As Integer = _itemPadding.Left
                    Dim locationY As Integer = _initialItemPadding
                    Dim tabZoneBrush As SolidBrush = Nothing

                    For Each currentTab In Tabs
                        If Not DesignMode AndAlso Not currentTab.IsVisible Then
                            Continue For
                        End If

                        ' Measure the Text string size
                        Dim textSize As SizeF

                        If Not currentTab.IsSeparator Then

                            ' Zones stop lineWidth rows above the bottom, and labels are placed so
                            ' they end at the top of that strip.
                            textSize = g.MeasureString(currentTab.Text, Font, Width)

                            ' Calculate position of text
                            currentTab.Zone = New Rectangle(locationX,
                                                     0,
                                                     CInt(textSize.Width + _itemPadding.Left),
                                                     Height - lineWidth)

                            ' Determine tab zone color
                            If _selectedTab Is currentTab Then
                                If _tabberStyle = TabberStyles.Accented Then
                                    tabZoneBrush = MetroBackend.ActiveTheme.Brushes.AccentLightest
                                    g.FillRectangle(tabZoneBrush, currentTab.Zone)
                                End If
                            Else
                                If currentTab.IsHighlighted Then
                                    tabZoneBrush = If(_tabberStyle = TabberStyles.Accented, MetroBackend.ActiveTheme.Brushes.AccentLight, MetroBackend.ActiveTheme.Brushes.AccentLightest)
                                    g.FillRectangle(tabZoneBrush, currentTab.Zone)
                                Else
                                    tabZoneBrush = CType(Brushes.Transparent, SolidBrush)
                                End If
                            End If


                            If _tabberStyle = TabberStyles.Accented Then
                                ' Draw Tab text
                                g.DrawString(currentTab.Text.ToLower(), Font, If(currentTab.IsEnabled, MetroBackend.ActiveTheme.Brushes.ControlText, MetroBackend.ActiveTheme.Brushes.ControlGreyText), New Point(currentTab.Zone.Width \ 2 - CInt(textSize.Width) \ 2 + locationX, CInt(Height - textSize.Height - lineWidth)), textStringFormat)
                            Else
                                ' Draw Tab text
                                Dim tabTextBrush = (If(currentTab.IsEnabled, If(_selectedTab Is currentTab, MetroBackend.ActiveTheme.Brushes.ControlText, MetroBackend.ActiveTheme.Brushes.ControlDarkDark), _
                                                                       MetroBackend.ActiveTheme.Brushes.ControlLightLight))

                                ' In the Zune style the label colour marks state: ControlText when
                                ' selected, ControlDarkDark for other enabled tabs,
                                ' ControlLightLight when disabled.
                                g.DrawString(currentTab.Text.ToLower(), Font, tabTextBrush, New Point(currentTab.Zone.Width \ 2 - CInt(textSize.Width) \ 2 + locationX, CInt(Height - textSize.Height - lineWidth)), textStringFormat)
                            End If

                        Else
                            textSize = g.MeasureString(currentTab.Text, Font, Width)
                            textSize = New Size(CInt(textSize.Width), CInt(textSize.Height \ 2))
                        End If


                        ' Increment locationX
                        locationX = CInt(locationX + (_itemPadding.Left + textSize.Width + _itemPadding.Right))
                    Next
                End If

                ' Line style draws one rule in the accent pen on the strip's only row, which with
                ' lineWidth 1 is the bottom row of the bitmap.
                Select Case _tabberShadowStyle
                    Case TabberShadowStyles.Line
                        ' Draw a line
                        g.DrawLine(MetroBackend.ActiveTheme.Pens.Accent, 0, bitmapHeight - lineWidth, bitmapWidth - 1, bitmapHeight - lineWidth)
                End Select

                ' Both gradient styles fill the 5-row strip from ControlDark at the top into
                ' BackColor at the bottom.
                If _tabberShadowStyle <> TabberShadowStyles.None AndAlso _tabberShadowStyle <> TabberShadowStyles.Line Then
                    Dim shadowY As Integer = Height - lineWidth

                    ' Draw the drop-shadow over the contained item
                    Using shadowBrush As New LinearGradientBrush(New Rectangle(0, shadowY, Width, lineWidth), MetroBackend.ActiveTheme.Colors.ControlDark, Me.BackColor, LinearGradientMode.Vertical)
                        g.FillRectangle(shadowBrush, 0, shadowY, Width, lineWidth)

                        ' GradientCentred then lays a horizontal white-to-transparent-to-white
                        ' blend over the strip, so the shadow shows fully only at the centre and
                        ' fades to white at both ends.
                        If _tabberShadowStyle = TabberShadowStyles.GradientCentred Then
                            Using centredShadowBrush As New LinearGradientBrush(New Rectangle(0, shadowY, Width, lineWidth), Color.White, Color.White, LinearGradientMode.Horizontal)
                                Dim blend As New ColorBlend With {.Colors = {Color.White, Color.Transparent, Color.White}, .Positions = {0.0F, 0.5F, 1.0F}}
                                centredShadowBrush.InterpolationColors = blend
                                g.FillRectangle(centredShadowBrush, 0, shadowY, Width, lineWidth)
                            End Using
                        End If
                    End Using
                End If

            End Using
        End Sub

        ''' <summary>
        ''' On a theme change both caption brushes are reloaded, the one matching the current hover
        ''' state is kept as current, and everything is re-rendered with the new colours.
        ''' </summary>
        Private Sub Subscription_PropertyChanged(ByVal e As MetroBackend.PropertyChangedEventArgs) Handles Subscription.PropertyChanged
            _textNormalBrush = ActiveTheme.Brushes.AccentLightLight
            _textHoverBrush = ActiveTheme.Brushes.AccentText
            _textCurrentBrush = If(captionHighlighted, _textHoverBrush, _textNormalBrush)

            Recalculate(True)
        End Sub
#End Region

#Region "Subclasses"
        ''' <summary>
        ''' Holds the settings for one tab; the public properties are set by code or the designer,
        ''' while Zone and IsHighlighted are written by Tabber during rendering and mouse tracking
        ''' and are kept out of designer and XML serialisation.
        ''' </summary>
        <Serializable()>
        Public Class Tab
            Private _watermarkImage As Image
            <Category("Appearance"),
             DefaultValue(GetType(System.Drawing.Image), Nothing),
             Description(""),
             Browsable(True)>
            Public Property WatermarkImage() As Image
                Get
                    Return _watermarkImage
                End Get
                Set(value As Image)
                    _watermarkImage = value
                End Set
            End Property


            Private _watermarkImageOffset As Point = Point.Empty
            <Category("Appearance"),
             DefaultValue(GetType(Point), "0,0"),
             Description(""),
             Browsable(True)>
            Public Property WatermarkImageOffset() As Point
                Get
                    Return _watermarkImageOffset
                End Get
                Set(value As Point)
                    _watermarkImageOffset = value
                End Set
            End Property

            Private _image As Image
            <Category("Appearance"),
             DefaultValue(GetType(Image), Nothing),
             Description(""),
             Browsable(True)>
            Public Property Image() As Image
                Get
                    Return _image
                End Get
                Set(value As Image)
                    _image = value
                End Set
            End Property

            Private _text As String = ""
            <Category("Appearance"),
             DefaultValue(""),
             Description(""),
             Browsable(True)>
            Public Property Text() As String
                Get
                    Return _text
                End Get
                Set(value As String)
                    _text = value
                End Set
            End Property

            ''' <summary>
            ''' Handed to MetroForm.ActivateControlByName when the tab is selected, and matched
            ''' case-insensitively by SelectTabByKey.
            ''' </summary>
            Private _panelName As String = ""
            <Category("Automation"),
             DefaultValue(""),
             Description("If this is the Name of an existing control, that control will automatically be activated."),
             Browsable(True)>
            Public Property PanelName() As String
                Get
                    Return _panelName
                End Get

                Set(value As String)
                    _panelName = value
                End Set
            End Property

            ''' <summary>
            ''' Picked first by SelectDefaultTab; if several tabs set it, the earliest visible,
            ''' enabled one in the collection wins.
            ''' </summary>
            Private _isDefault As Boolean
            <Category("Behavior"),
             DefaultValue(False),
             Description(""),
             Browsable(True)>
            Public Property IsDefault() As Boolean
                Get
                    Return _isDefault
                End Get

                Set(value As Boolean)
                    _isDefault = value
                End Set
            End Property

            ''' <summary>
            ''' Hidden tabs are skipped by the run-time layout, by every Select method and by hit
            ''' testing.
            ''' </summary>
            Private _isVisible As Boolean = True
            <Category("Behavior"),
             DefaultValue(True),
             Description(""),
             Browsable(True)>
            Public Property IsVisible() As Boolean
                Get
                    Return _isVisible
                End Get

                Set(value As Boolean)
                    _isVisible = value
                End Set
            End Property

            ''' <summary>
            ''' Disabled tabs are still drawn, in grey, but cannot be chosen by click, drag, keys or
            ''' the Select methods.
            ''' </summary>
            Private _isEnabled As Boolean = True
            <Category("Behavior"),
             DefaultValue(True),
             Description(""),
             Browsable(True)>
            Public Property IsEnabled() As Boolean
                Get
                    Return _isEnabled
                End Get

                Set(value As Boolean)
                    _isEnabled = value
                End Set
            End Property

            ''' <summary>
            ''' Separators are measured but get no Zone or fill; they add Top and Bottom plus half a
            ''' text line of space to the layout.
            ''' </summary>
            Private _isSeparator As Boolean
            <Category("Behavior"),
             Description(""),
             Browsable(True),
             DefaultValue(False)>
            Public Property IsSeparator() As Boolean
                Get
                    Return _isSeparator
                End Get

                Set(value As Boolean)
                    _isSeparator = value
                End Set
            End Property

            ''' <summary>
            ''' Hit rectangle in Tabber's client coordinates, rewritten each time the tab is laid
            ''' out.
            ''' </summary>
            <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
            <XmlIgnore()>
            Friend Property Zone() As Rectangle

            ''' <summary>
            ''' Set by Tabber's mouse handlers; a highlighted tab gets the hover fill when drawn.
            ''' </summary>
            <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
            <XmlIgnore()>
            Friend Property IsHighlighted() As Boolean

            ''' <summary>
            ''' text becomes the label and key becomes PanelName.
            ''' </summary>
            Sub New(ByVal text As String, ByVal key As String)
                _text = text
                _panelName = key
            End Sub

            Sub New(ByVal text As String)
                _text = text
            End Sub

            Sub New()
            End Sub

            Public Overrides Function ToString() As String
                ' Gives, for example, "Tab: {Home, ctrlName: <null>}" when PanelName is empty.
                Return "Tab: {" & _text & ", ctrlName: " & (If(_panelName IsNot Nothing AndAlso _panelName.Length > 0, _panelName, "<null>")) & "}"
            End Function
        End Class

        ''' <summary>
        ''' A specialized ObservableCollection for the Tab class used in the Tabber component
        ''' </summary>
        <Serializable()>
        Public Class TabCollection
            Inherits ObjectModel.ObservableCollection(Of Tab)

            Public Sub New()
                MyBase.New
            End Sub

        End Class

        ''' <summary>
        ''' Carries the tab whose highlight changed and its new state.
        ''' </summary>
        Public Class TabHoverEventArgs
            Inherits EventArgs

            Property Tab As Tab
            Property IsHighlighted As Boolean

            Public Sub New(ByVal tab As Tab, ByVal isHighlighted As Boolean)
                Me.Tab = tab
                Me.IsHighlighted = isHighlighted
            End Sub

            Public Overrides Function ToString() As String
                Return If(Tab IsNot Nothing, "Tab: " & Tab.Text & ", IsHighlighted: " & IsHighlighted.ToString(), "Tab: <null>")
            End Function
        End Class

        ''' <summary>
        ''' Tabber sets User for a left-click selection; Unknown is the resting value the setter
        ''' restores after each change.
        ''' </summary>
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Enum ChangeReasons
            Unknown
            User
            Application
        End Enum

        ''' <summary>
        ''' Handlers set Cancel to veto the change; the setter reads it right after the event
        ''' returns.
        ''' </summary>
        Public Class TabChangingEventArgs
            Inherits EventArgs

            Property OldTab As Tab
            Property NewTab As Tab
            Property Cancel As Boolean
            Property ChangeReason As ChangeReasons = ChangeReasons.Unknown

            Public Sub New(ByVal oldTab As Tab, ByVal newTab As Tab, ByVal changeReason As ChangeReasons)
                Me.OldTab = oldTab
                Me.NewTab = newTab
                Me.ChangeReason = changeReason
            End Sub

            Public Overrides Function ToString() As String
                Return If(Me.NewTab IsNot Nothing, "New: " & NewTab.Text & ", ", "New: <null>, ") & If(Me.OldTab IsNot Nothing, "Old: " & OldTab.Text, "Old: <null>")
            End Function
        End Class

        ''' <summary>
        ''' Sent after the selection, the re-render and any MetroForm updates are done.
        ''' </summary>
        Public Class TabChangedEventArgs
            Inherits EventArgs

            Property OldTab As Tab
            Property NewTab As Tab
            Property ChangeReason As ChangeReasons = ChangeReasons.Unknown

            Public Sub New(ByVal oldTab As Tab, ByVal newTab As Tab, ByVal changeReason As ChangeReasons)
                Me.OldTab = oldTab
                Me.NewTab = newTab
                Me.ChangeReason = changeReason
            End Sub

            Public Overrides Function ToString() As String
                Return If(Me.NewTab IsNot Nothing, "New: " & NewTab.Text & ", ", "New: <null>, ") & If(Me.OldTab IsNot Nothing, "Old: " & OldTab.Text, "Old: <null>")
            End Function
        End Class

        Public Class CaptionHoverEventArgs
            Inherits EventArgs

            Property IsHighlighted As Boolean

            Public Sub New(ByVal isHighlighted As Boolean)
                Me.IsHighlighted = isHighlighted
            End Sub

            Public Overrides Function ToString() As String
                Return "IsHighlighted: " + IsHighlighted.ToString()
            End Function
        End Class

#End Region

#Region "Delegates"
        ''' <summary>
        ''' Signatures for the five events; CaptionClick passes the original mouse arguments
        ''' straight through.
        ''' </summary>
        Public Delegate Sub CaptionHoverEventHandler(sender As Object, e As CaptionHoverEventArgs)
        Public Delegate Sub CaptionClickEventHandler(sender As Object, e As MouseEventArgs)
        Public Delegate Sub TabHoverEventHandler(sender As Object, e As TabHoverEventArgs)
        Public Delegate Sub TabChangingEventHandler(sender As Object, e As TabChangingEventArgs)
        Public Delegate Sub TabChangedEventHandler(sender As Object, e As TabChangedEventArgs)
#End Region

#Region "Enums"
        ''' <summary>
        ''' Vertical stacks tabs top to bottom with full-width Zones; Horizontal runs them left to
        ''' right with full-height Zones.
        ''' </summary>
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Enum TabberOrientations
            Vertical
            Horizontal
        End Enum

        ''' <summary>
        ''' Accented paints on the theme accent colour; Zune paints on BackColor and reads
        ''' TabberShadowStyle.
        ''' </summary>
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Enum TabberStyles
            Accented
            Zune
        End Enum

        ''' <summary>
        ''' Only the Zune renderers read this; GradientCentred differs from Gradient only in the
        ''' horizontal one.
        ''' </summary>
        Public Enum TabberShadowStyles
            None
            Gradient
            GradientCentred
            Line
        End Enum
#End Region

    End Class

End Namespace
