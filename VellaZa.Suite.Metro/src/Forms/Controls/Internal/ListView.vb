Imports System.ComponentModel
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports VellaZa.Suite.Metro.Drawing

Namespace Forms.Controls.Internal
''' <summary>
''' Represents a Windows list view control.
''' </summary>
Public Partial Class ListView
    Inherits System.Windows.Forms.ListView
#Region "Interop"
#Region "Messages"

    Private Const WM_MOUSEMOVE As Integer = &H200
    Private Const WM_LBUTTONCLK As Integer = &H202
    Private Const WM_LBUTTONDBLCLK As Integer = &H203
    Private Const WM_RBUTTONUP As Integer = &H205
    Private Const WM_RBUTTONCLK As Integer = &H204

    ''' <summary>
    ''' Message numbers for SendMessage are given as offsets from LVM_FIRST.
    ''' </summary>
    Private Const LVM_FIRST As Integer = &H1000
    Private Const LVM_SETGROUPINFO As Integer = LVM_FIRST + 147
    Private Const LVM_GETGROUPINFO As Integer = LVM_FIRST + 149
    Private Const LVM_SETICONSPACING As Integer = LVM_FIRST + 53
#End Region

#Region "Methods"
    ''' <summary>
    ''' This overload passes LVGROUP by reference so the control can fill it in on a query.
    ''' </summary>
    <DllImport("user32.dll")>
    Private Shared Function SendMessage(hWnd As IntPtr, msg As Integer, wParam As IntPtr, ByRef lParam As LVGROUP) As Integer
    End Function

    <DllImport("user32.dll")>
    Private Shared Function SendMessage(hWnd As IntPtr, msg As Integer, wParam As Integer, ByRef lParam As Integer) As Integer
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function SendMessage(hWnd As IntPtr, Msg As UInteger, wParam As IntPtr, lParam As IntPtr) As IntPtr
    End Function

    <DllImport("uxtheme.dll", ExactSpelling:=True, CharSet:=CharSet.Unicode)>
    Private Shared Function SetWindowTheme(hWnd As IntPtr, pszSubAppName As String, pszSubIdList As Integer) As Integer
    End Function

#End Region
#End Region

#Region "Temp"
    Private lastMousePos As New Point(-1, -1)
#End Region

#Region "Private Instance Members"
    Private HasSelectedIndexChanged As Boolean
    Private _isEditingLabel As Boolean

    Private _autoEnhance As Boolean = True
    Private _allowItemReorder As Boolean
    Private _allowItemReorderAcrossGroups As Boolean
    Private _checkedTotal As Integer
    Private _doubleBuffered As Boolean = True
    Private _doubleClickAction As DoubleClickActions = DoubleClickActions.ToggleCheckbox
    Private _singleClickAction As SingleClickActions = SingleClickActions.None
    Private _selectedIndexFix As Boolean = True
    Private _processKeyPresses As Boolean = True

    Private _itemHoverInterval As Integer
    Private _itemCheckColoring As Boolean = True
    Private _alternateLineColor As Color = Color.Empty
    Private lastItemHovered As ListViewItem
#End Region

#Region "Events"

    ''' <summary>
    ''' Occurs when the control is double-clicked.
    ''' </summary>
    Public Event DoubleClick(sender As Object, e As MouseEventArgs)
    ''' <summary>
    ''' Occurs when a single click is performed.
    ''' </summary>
    Public Event SingleClick(sender As Object, e As MouseEventArgs)
    ''' <summary>
    ''' Occurs when hovering the mouse over an item.
    ''' </summary>
    Public Event ItemHover(sender As Object, e As ItemHoverEventArgs)
#End Region

#Region "Constructor"
    Private WithEvents tmrSelectedIndexChanged As New Timer With {.Interval = 75, .Enabled = False}
    Public Sub New()
        Me.InitializeComponent()

        ' _doubleBuffered starts as True, so this always runs and goes through this class's
        ' DoubleBuffered setter.
        If _doubleBuffered Then Me.DoubleBuffered = True
    End Sub
#End Region

#Region "Overriden Methods"
    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = WM_LBUTTONCLK Then 'Click 
            MyBase.DefWndProc(m)
        End If

        ' The left double-click message never reaches the base WndProc. HandleDoubleClickAction
        ' takes its place and raises this class's own DoubleClick event.
        If m.Msg = WM_LBUTTONDBLCLK Then 'Double Click

            'THIS EVENT IS ONLY FIRED IF THE CONTROL ALLOWS IT
            'E.G. THERE MUST BE AT LEAST ONE SELECTED
            'DELEGATE THE RAISING OF THE EVENT
            Me.HandleDoubleClickAction(m)
        Else
            MyBase.WndProc(m)
        End If
    End Sub

    ''' <summary>
    ''' While a label is being edited, Up and Down move to the neighbouring item and start editing
    ''' it there. On the first or last item the key falls through to the base handling.
    ''' </summary>
    ''' <summary>
    ''' Mono's list view never passes WM_LBUTTONDBLCLK to WndProc; its double-click arrives here.
    ''' </summary>
    Protected Overrides Sub OnDoubleClick(e As EventArgs)
        MyBase.OnDoubleClick(e)
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then Me.HandleDoubleClickAction(Nothing)
    End Sub

    Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
        If Me.IsEditingLabel AndAlso Me.SelectedItems.Count > 0 Then
            Dim itemIndex = Me.SelectedItems(0).Index
            If keyData = Keys.Down Then
                If itemIndex + 1 < Me.Items.Count Then
                    Me.SelectItem(Me.Items(itemIndex + 1))
                    Me.Items(itemIndex + 1).BeginEdit()
                    Return True
                End If
            End If
            If keyData = Keys.Up Then
                If itemIndex - 1 >= 0 Then
                    Me.SelectItem(Me.Items(itemIndex - 1))
                    Me.Items(itemIndex - 1).BeginEdit()
                    Return True
                End If
            End If
        End If

        Return MyBase.IsInputKey(keyData)
    End Function

    ''' <summary>
    ''' Enhances the default functionality, providing timer workarounds.
    ''' </summary>
    Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
        ' With the fix on, the first time the selection becomes empty the notification is held
        ' back for 75 ms. Clicking from item A to item B first reports an empty selection and then
        ' B; the second call resets HasSelectedIndexChanged to False, so the timer tick finds
        ' nothing to announce and listeners only see B. If the selection is still empty when the
        ' timer fires, the tick calls back in with the flag still True, and the empty selection is
        ' passed on.
        If Me.SelectedIndexFix Then
            If Me.SelectedIndices.Count = 0 AndAlso Not Me.HasSelectedIndexChanged Then
                'TIMER WORKAROUND FOR CANCELING A SELECTION (NEED TO DEFER PROCESSING)
                Me.tmrSelectedIndexChanged.Enabled = True
                Me.HasSelectedIndexChanged = True
                Exit Sub
            End If
            Me.HasSelectedIndexChanged = False
        End If

        Me.HandleSingleClickAction()
        MyBase.OnSelectedIndexChanged(e)
    End Sub

    ''' <summary>
    ''' Enhances the default check item coloring.
    ''' </summary>
    Protected Overrides Sub OnItemChecked(e As ItemCheckedEventArgs)
        'OFFER AN OPTION FOR ITEM GREY CHECKBOX COLORING
        If Me._itemCheckColoring Then
            ' This overwrites any ForeColor set on the item. Checked items get WindowText and
            ' unchecked ones get GrayText.
            e.Item.ForeColor = If(e.Item.Checked, SystemColors.WindowText, SystemColors.GrayText)
        End If

        MyBase.OnItemChecked(e)
    End Sub

    ''' <summary>
    ''' Saves and sets the label edit state of the control.
    ''' </summary>
    Protected Overrides Sub OnBeforeLabelEdit(e As LabelEditEventArgs)
        Me._isEditingLabel = True
        MyBase.OnBeforeLabelEdit(e)
    End Sub

    ''' <summary>
    ''' Saves and sets the label edit state of the control.
    ''' </summary>
    Protected Overrides Sub OnAfterLabelEdit(e As LabelEditEventArgs)
        ' Set the flag to indicate that the user is no longer editing the label    
        Me._isEditingLabel = False
        MyBase.OnAfterLabelEdit(e)
    End Sub
#End Region

#Region "Event Handlers"
    Private Sub ListView_HandleCreated(sender As Object, e As EventArgs) Handles Me.HandleCreated
        ' The theme is applied every time the native handle is created. That is why the
        ' AutoEnhance and DoubleBuffered setters recreate the handle.
        If Me._autoEnhance AndAlso Me.IsWindowsVistaOrAbove() Then
            SetWindowTheme(Me.Handle, "explorer", 0)
            SendMessage(Me.Handle, _
                        &H1036UI,
                        New IntPtr(&H10000),
                        New IntPtr(&H10000))
        End If
    End Sub

    ''' <summary>
    ''' An interval of 0 turns hover tracking off, and 1 raises ItemHover right away when the item
    ''' under the cursor changes. Any other value goes through the hover timer.
    ''' </summary>
    Private Sub ListView_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        If Me._itemHoverInterval = 0 OrElse Me.DesignMode Then Exit Sub

        If Me._itemHoverInterval = 1 Then
            Dim item As ListViewItem = Me.GetItemAt(e.Location.X, e.Location.Y)
            If item IsNot Nothing Then
                If Me.lastItemHovered IsNot item Then
                    Me.lastItemHovered = item
                    Application.DoEvents()
                    RaiseEvent ItemHover(Me, New ItemHoverEventArgs(Me.lastItemHovered))
                End If
            Else
                Me.lastItemHovered = Nothing
            End If
        Else
            ' Switching the timer off and on restarts its countdown, so the tick only comes once
            ' the mouse has rested for the full interval.
            Me.lastMousePos = e.Location
            Me.tmrItemHover.Enabled = False
            Me.tmrItemHover.Enabled = True
        End If
    End Sub

    Private Sub ListView_MouseLeave(sender As Object, e As EventArgs) Handles _
        Me.MouseLeave
        ' Clearing this lets a re-entry onto the same item raise ItemHover again.
        Me.lastItemHovered = Nothing
    End Sub

    Private Sub ListView_KeyUp(sender As Object, e As KeyEventArgs) Handles _
        Me.KeyUp
        ' Shortcuts are handled on key up. Ctrl+A needs MultiSelect, and F2 edits the first
        ' selected item when LabelEdit is on and no edit is running.
        If Not Me._processKeyPresses Then Exit Sub

        Select Case e.KeyCode
            Case Keys.A
                If e.Control AndAlso Me.MultiSelect Then
                    Me.SelectAllItems(ItemSelections.All)
                End If

            Case Keys.F2
                'SEND USER TO PERFORM MULTIPLE LABEL EDITS WITH THE F2 KEY
                If Me.LabelEdit AndAlso
                    Not Me.IsEditingLabel AndAlso
                    Me.SelectedItems.Count > 0 Then

                    Me.SelectedItems(0).BeginEdit()
                End If

            Case Keys.F5
                Me.Refresh()

        End Select
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Gets a value that indicates if the user is editing an item label.
    ''' </summary>
    <Browsable(False)>
    Public ReadOnly Property IsEditingLabel As Boolean
        Get
            Return Me._isEditingLabel
        End Get
    End Property

    ''' <summary>
    ''' Determines if there is an item selected.
    ''' </summary>
    <Browsable(False),
     Category("Behavior"),
     DefaultValue(False),
     Description("")>
    Public ReadOnly Property IsItemSelected As Boolean
        Get
            Return Me.SelectedItems.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets a value that determines if the control uses the
    ''' explorer visual style.
    ''' </summary>
    <Browsable(True),
     Category("Behavior"),
     DefaultValue(True),
     Description("")> Public Property AutoEnhance() As Boolean
        Get
            Return Me._autoEnhance
        End Get
        Set(value As Boolean)
            Me._autoEnhance = value
            ' Recreating the handle reruns ListView_HandleCreated, so the new setting takes
            ' effect. When it is off, the new handle is created without the explorer theme.
            If Not Me.DesignMode Then Me.RecreateHandle()
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value that determines if the control can reorder items.
    ''' </summary>
    <Browsable(True),
     Category("Behavior"),
     DefaultValue(False),
     Description("")> Public Property AllowItemReorder() As Boolean
        Get
            Return Me._allowItemReorder
        End Get
        Set(value As Boolean)
            Me._allowItemReorder = value
            ' Turning this on also sets AllowDrop. Turning it off leaves AllowDrop as it is.
            If Me._allowItemReorder Then Me.AllowDrop = True
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value that determines if the control can reorder items
    ''' across different groups.
    ''' </summary>
    <Browsable(True),
     Category("Behavior"),
     DefaultValue(False),
     Description("")> Public Property AllowItemReorderAcrossGroups() As Boolean
        Get
            Return Me._allowItemReorderAcrossGroups
        End Get
        Set(value As Boolean)
            Me._allowItemReorderAcrossGroups = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value that determines the maximum amount of kept
    ''' Checked items.
    ''' </summary>
    <Browsable(True),
     Category("Behavior"),
     DefaultValue(0),
     Description("The total number of allowable checkmarked items, " &
                    "if CheckBoxes is True. 0 (zero) is unlimited).")>
    Public Property CheckedTotal() As Integer
        Get
            Return Me._checkedTotal
        End Get
        Set(value As Integer)
            Me._checkedTotal = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value that determines if the drawing of the control's
    ''' surface is double-buffered.
    ''' </summary>
    <Browsable(True),
     Category("Behavior"),
     DefaultValue(True),
     Description("")> Public Property DoubleBuffered() As Boolean
        Get
            Return Me._doubleBuffered
        End Get
        Set(value As Boolean)
            Me._doubleBuffered = value
            If Not Me.DesignMode Then
                Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or _
                            ControlStyles.OptimizedDoubleBuffer, _
                            Me._doubleBuffered)
                ' Rebuilds the native window so the changed paint styles apply.
                Me.RecreateHandle()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value that indicates what the control should do when
    ''' a double-click has been performed on the control.
    ''' </summary>
    <Browsable(True),
     Category("Behavior"),
     DefaultValue(GetType(DoubleClickActions), "ToggleCheckbox"),
     Description("")> Public Property DoubleClickAction() As DoubleClickActions
        Get
            Return Me._doubleClickAction
        End Get
        Set(value As DoubleClickActions)
            Me._doubleClickAction = value
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets a value that indicates what the control should do when
    ''' a single click has been performed on the control.
    ''' </summary>
    <Browsable(True),
     Category("Behavior"),
     DefaultValue(GetType(SingleClickActions), "None"),
     Description("")> Public Property SingleClickAction() As SingleClickActions
        Get
            Return Me._singleClickAction
        End Get
        Set(value As SingleClickActions)
            Me._singleClickAction = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value that determines if the click row select fix
    ''' is active or inactive.
    ''' </summary>
    <Browsable(True),
     Category("Behavior"),
     DefaultValue(True),
     Description("")> Public Property SelectedIndexFix() As Boolean
        Get
            Return Me._selectedIndexFix
        End Get
        Set(value As Boolean)
            Me._selectedIndexFix = value
            If Me.DesignMode AndAlso value Then
                Me.tmrSelectedIndexChanged.Enabled = True
            Else
                Me.tmrSelectedIndexChanged.Enabled = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value that determines if the ListView should auto-respond
    ''' to key-presses (eg. F2 will label-edit the active item if LabelEdit is
    ''' True, F5 refreshes the control, etc).
    ''' </summary>
    <Browsable(True),
     Category("Behavior"),
     DefaultValue(True),
     Description("Determines if the ListView should auto-respond to " &
                 "key-presses (eg. F2 will label-edit the active item " &
                 "if LabelEdit is True, F5 refreshes the control, etc).")>
    Public Property ProcessKeyPresses() As Boolean
        Get
            Return Me._processKeyPresses
        End Get
        Set(value As Boolean)
            Me._processKeyPresses = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value that indicates how often (in milliseconds) to 
    ''' listen for mouse hovering above a certain item.
    ''' When HoverInterval is 1, the ItemHover event is performed instantly.
    ''' </summary>
    <Browsable(True),
     Category("Behavior"),
     DefaultValue(0),
     Description("Set to 1 for instant hover events. Set to 0 to disable.")>
    Public Property ItemHoverInterval() As Integer
        Get
            Return Me._itemHoverInterval
        End Get
        Set(value As Integer)
            ' The timer interval changes only for positive values. With 0, the timer keeps its
            ' interval (400 ms from the designer), and hover tracking is off in MouseMove.
            Me._itemHoverInterval = value
            If Me._itemHoverInterval > 0 Then Me.tmrItemHover.Interval = Me._itemHoverInterval
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value that indicates if checked list items should
    ''' change ForeColor based on the Checked property.
    ''' </summary>
    <Browsable(True),
     Category("Appearance"),
     DefaultValue(True),
     Description("Change the ForeColor of a ListViewItem based on " &
                 "its Checked property.")>
    Public Property ItemCheckColoring() As Boolean
        Get
            Return Me._itemCheckColoring
        End Get
        Set(value As Boolean)
            Me._itemCheckColoring = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value that applies the specified color to the 
    ''' alternate list view row.
    ''' </summary>
    <Browsable(True),
     Category("Appearance"),
     DefaultValue(GetType(Color), "0,0,0,0"),
     Description("")> Public Property AlternateLineColor() As Color
        Get
            Return Me._alternateLineColor
        End Get
        Set(value As Color)
            Me._alternateLineColor = value

            'POPULATE VALUES
            If Me.VirtualMode Then Exit Property

            Dim itemCount = 1
            For Each item As ListViewItem In Me.Items
                If Me._alternateLineColor.Equals(Color.Empty) Then
                    item.BackColor = Me.BackColor
                Else
                    item.BackColor = If(itemCount Mod 2 = 0, Me._alternateLineColor, item.BackColor)
                    itemCount += 1
                End If
            Next
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Disabled first so the tick runs once per deferral. It re-raises only while
    ''' HasSelectedIndexChanged is still True, meaning no new selection has arrived since the empty
    ''' one.
    ''' </summary>
    Private Sub tmrSelectedIndexChanged_Tick(sender As Object, e As EventArgs) Handles _
        tmrSelectedIndexChanged.Tick

        'TURN OFF THE TIMER NOW THAT IT HAS TRIGGERED
        Me.tmrSelectedIndexChanged.Enabled = False

        'WERE THERE SELECTED ITEMS THAT WERE REMOVED?
        'ANNOUNCE THERE IS NO LONGER A SELECTION
        If Me.HasSelectedIndexChanged Then
            Me.OnSelectedIndexChanged(e)
        End If
    End Sub

    Public Function CheckedItemsCount() As Integer
        If Me.Items.Count = 0 Then Return 0

        Dim checkCount As Integer
        For Each item As ListViewItem In Me.Items
            If item.Checked Then checkCount += 1
        Next

        Return checkCount
    End Function

    ''' <summary>
    ''' Nothing or an empty array adds nothing and returns Nothing. The first string becomes the
    ''' item text and the rest become subitems in order. For example, ("a","b","c") gives text "a"
    ''' with subitems "b" and "c".
    ''' </summary>
    Public Function AddItem(tag As Object, ParamArray text As String()) As ListViewItem
        If text Is Nothing OrElse text.Length = 0 Then Return Nothing

        'ADD THE INITIAL ITEM - BASED ON THE FIRST VALUE
        Dim item = New ListViewItem(text(0)) With {.Tag = tag}

        'ADD ALL THE SUBITEMS, SKIPPING THE FIRST INDEX AS IT WAS ALREADY USED
        If text.Length > 1 Then
            For i = 1 To text.Length - 1
                item.SubItems.Add(text(i))
            Next
        End If

        Me.Items.Add(item)
        Return item
    End Function

    Public Sub AddItem(name As String, Optional subItemText As String = "", Optional tag As String = "")
        Dim obj As New ListViewItem
        obj.Text = name
        obj.Tag = tag
        If subItemText.Length > 0 Then
            obj.SubItems.Add(subItemText)
        End If
        Me.Items.Add(obj)
        obj = Nothing
    End Sub
    ''' <summary>
    ''' Adds a new item with subitem values to the list.
    ''' </summary>
    ''' <param name="tag">The tag to assign to the item.</param>
    ''' <param name="text">The first value.</param>
    ''' <param name="subItemText">The second value.</param>
    ''' <returns>The inserted item.</returns>
    Public Function AddItem(tag As Object,
                            text As String,
                            subItemText As String) As ListViewItem
        Dim item = New ListViewItem(text) With {.Tag = tag}

        item.SubItems.Add(subItemText)
        Me.Items.Add(item)

        Return item
    End Function

    ''' <summary>
    ''' Adds a new item with subitem values to the list.
    ''' </summary>
    ''' <param name="text">The first value.</param>
    ''' <param name="subItemText">The second value.</param>
    ''' <returns>The inserted item.</returns>
    Public Function AddItem(text As String, subItemText As String) As ListViewItem
        Dim item As New ListViewItem(text)

        item.SubItems.Add(subItemText)
        Me.Items.Add(item)

        Return item
    End Function

    Public Function AddAndSelectItem(text As String,
                                     checked As Boolean,
                                     tag As Object) As ListViewItem
        Dim item = New ListViewItem(text) With {.Checked = checked,
                                                .Tag = tag}
        Me.Items.Add(item)
        ' SelectItem clears any earlier selection, so only the new item stays selected.
        Me.SelectItem(item)
        Return item
    End Function

    Public Function AddAndSelectItem(text As String, tag As Object) As ListViewItem
        Dim item = New ListViewItem(text) With {.Tag = tag}
        Me.Items.Add(item)
        Me.SelectItem(item)
        Return item
    End Function

    ''' <summary>
    ''' Moves the specified item up one position.
    ''' </summary>
    Public Sub MoveItemUp(Optional ByRef item As ListViewItem = Nothing)
        'ADD ANY SELECTED ITEMS
        If item Is Nothing Then
            If Me.SelectedItems.Count = 0 Then Exit Sub
            item = Me.SelectedItems.Item(0)
        End If

        If Me.SelectedItems.Count <= 0 OrElse item.Index <= 0 Then Exit Sub

        Me.BeginUpdate()

        ' With groups shown, the item moves within its own group only. Its place in Items is left
        ' unchanged, and the selection is not set again in this branch.
        If Me.Groups.Count > 0 AndAlso Me.ShowGroups AndAlso item.Group IsNot Nothing Then
            Dim itmGroup As ListViewGroup = item.Group
            'MODIFY POSITION BASED ON INCREMENT
            Dim newIndex As Integer = Math.Max(0, item.Group.Items.IndexOf(item) - 1)

            'REMOVE AND RE-ADD THE ITEM
            itmGroup.Items.Remove(item)
            itmGroup.Items.Insert(newIndex, item)

            'ASSIGN ITEM GROUP (NOT SURE WHY BUT IT SEEMS TO BE NEEDED)
            item.Group = itmGroup
        Else

            'MODIFY POSITION BASED ON INCREMENT
            Dim newIndex As Integer = item.Index - 1

            'REMOVE AND RE-ADD THE ITEM
            Me.Items.RemoveAt(item.Index)
            ' The item lies after newIndex, so removing it does not shift newIndex. For example,
            ' an item at 3 is removed and inserted again at 2.
            Me.Items.Insert(newIndex, item)

            'RE-SELECT THE MOVED ITEM
            item.Selected = True
            item.Focused = True
            item.EnsureVisible()

        End If

        Me.EndUpdate()
    End Sub

    ''' <summary>
    ''' Moves the specified item down one position.
    ''' </summary>
    Public Sub MoveItemDown(Optional ByRef item As ListViewItem = Nothing)
        'ADD ANY SELECTED ITEMS
        If item Is Nothing Then
            If Me.SelectedItems.Count = 0 Then Exit Sub
            item = Me.SelectedItems.Item(0)
        End If
        If Me.SelectedItems.Count <= 0 OrElse item.Index >= Me.Items.Count - 1 Then Exit Sub

        'MODIFY POSITION BASED ON INCREMENT
        Dim newIndex As Integer = item.Index + 1
        Me.BeginUpdate()

        'REMOVE AND RE-ADD THE ITEM
        Me.Items.RemoveAt(item.Index)
        Me.Items.Insert(newIndex, item)

        'RE-SELECT THE MOVED ITEM
        item.Selected = True
        item.Focused = True
        item.EnsureVisible()

        Me.EndUpdate()
    End Sub

    ''' <summary>
    ''' Moves the specified item to the top of the list.
    ''' </summary>
    Public Sub MoveItemToTop(Optional ByRef item As ListViewItem = Nothing)
        'ADD ANY SELECTED ITEMS
        If item Is Nothing Then
            If Me.SelectedItems.Count = 0 Then Exit Sub
            item = Me.SelectedItems.Item(0)
        End If
        If Me.SelectedItems.Count <= 0 OrElse item.Index <= 0 Then Exit Sub

        Me.BeginUpdate()

        'REMOVE AND RE-ADD THE ITEM
        Me.Items.RemoveAt(item.Index)
        Me.Items.Insert(0, item)

        'RE-SELECT THE MOVED ITEM
        item.Selected = True
        item.Focused = True
        item.EnsureVisible()

        Me.EndUpdate()
    End Sub

    ''' <summary>
    ''' Moves the specified item to the bottom of the list.
    ''' </summary>
    Public Sub MoveItemToBottom(Optional ByRef item As ListViewItem = Nothing)
        'ADD ANY SELECTED ITEMS
        If item Is Nothing Then
            If Me.SelectedItems.Count = 0 Then Exit Sub
            item = Me.SelectedItems.Item(0)
        End If
        If Me.SelectedItems.Count <= 0 OrElse item.Index >= Me.Items.Count - 1 Then Exit Sub

        Me.BeginUpdate()

        'REMOVE AND RE-ADD THE ITEM
        Me.Items.RemoveAt(item.Index)
        ' After removal, inserting at Items.Count appends the item at the end.
        Me.Items.Insert(Me.Items.Count, item)

        'RE-SELECT THE MOVED ITEM
        item.Selected = True
        item.Focused = True
        item.EnsureVisible()

        Me.EndUpdate()
    End Sub

    ''' <summary>
    ''' The controls are late-bound Objects, so anything with an Enabled property works, and Nothing
    ''' arguments are skipped. State is read from the first selected item, and Enabled is written
    ''' only when its value changes.
    ''' </summary>
    Public Sub MoveItemArrowsUpdate(moveUpCtrl As Object,
                                    moveDownCtrl As Object,
                                    moveToTopCtrl As Object,
                                    moveToBottomCtrl As Object)
        If Me.Items.Count = 0 Or Me.SelectedItems.Count = 0 Then
            If moveUpCtrl IsNot Nothing AndAlso moveUpCtrl.Enabled Then moveUpCtrl.Enabled = False
            If moveDownCtrl IsNot Nothing AndAlso moveDownCtrl.Enabled Then moveDownCtrl.Enabled = False
            If moveToTopCtrl IsNot Nothing AndAlso moveToTopCtrl.Enabled Then moveToTopCtrl.Enabled = False
            If moveToBottomCtrl IsNot Nothing AndAlso moveToBottomCtrl.Enabled Then moveToBottomCtrl.Enabled = False
        Else
            Dim condition As Boolean = True

            If moveUpCtrl IsNot Nothing Then
                condition = Me.SelectedItems(0).Index > 0
                If Not moveUpCtrl.Enabled = condition Then moveUpCtrl.Enabled = condition
            End If
            If moveDownCtrl IsNot Nothing Then
                condition = Me.SelectedItems(0).Index < Me.Items.Count - 1
                If Not moveDownCtrl.Enabled = condition Then moveDownCtrl.Enabled = condition
            End If

            If moveToTopCtrl IsNot Nothing Then
                condition = Me.SelectedItems(0).Index > 0
                If Not moveToTopCtrl.Enabled = condition Then moveToTopCtrl.Enabled = condition
            End If
            If moveToBottomCtrl IsNot Nothing Then
                condition = Me.SelectedItems(0).Index < Me.Items.Count - 1
                If Not moveToBottomCtrl.Enabled = condition Then moveToBottomCtrl.Enabled = condition
            End If
        End If
    End Sub
    ''' <summary>
    ''' Removes all selected items from the list. Returns the remaining 
    ''' index (or -1 if there are no more remaining items).
    ''' </summary>
    Public Function RemoveSelected(selectionDirection As ItemDirection) As Integer
        If Me.Items.Count = 0 OrElse Me.SelectedItems.Count = 0 Then Return -1

        'REMOVE ALL ITEMS
        Dim refIndex = Me.SelectedItems(0).Index
        If refIndex > 0 Then refIndex -= 1

        Me.BeginUpdate()

        ' Walking backwards keeps removals from shifting indices not yet visited.
        For i As Integer = Me.Items.Count - 1 To 0 Step -1
            If Me.Items(i).Selected Then Me.Items(i).Remove()
        Next

        If Me.Items.Count > 0 Then
            If refIndex > Me.Items.Count - 1 Then refIndex = Me.Items.Count - 1
            Me.Items(refIndex).Selected = True
            Me.Items(refIndex).Focused = True
            Me.Items(refIndex).EnsureVisible()
        End If
        Me.EndUpdate()

        'RE-SELECT APPROPRIATE ITEM
        Return If(Me.SelectedItems.Count > 0, Me.SelectedItems(0).Index, -1)
    End Function

    Public Function RemoveSelected() As Integer
        Return Me.RemoveSelected(ItemDirection.Back)
    End Function

    Public Function RemoveChecked() As Integer
        'REMOVE ALL ITEMS
        Dim counter As Integer
        ' Goes backwards because each Remove shrinks CheckedItems. The result is the number of
        ' items removed, and 0 when none were checked.
        For i = Me.CheckedItems.Count - 1 To 0 Step -1
            Me.CheckedItems(i).Remove()
            counter += 1
        Next

        Return counter
    End Function

    ''' <summary>
    ''' Autosizes the last column to fit the entire width. An optional, 
    ''' negative padding may be specified to assign additional, 
    ''' extra space. To fill the exact width of the listview, set the padding 
    ''' to 0. Default padding is 0.
    ''' </summary>
    Public Sub AutoSizeLastColumn(negativePadding As Integer)

        'RETURN IF NO COLUMNS EXIST
        If Me.Columns.Count = 0 Then Exit Sub

        'AUTO-SIZE THE COLUMN WIDTH (BUG WORKAROUND)
        Me.BeginUpdate()
        ' A width of -2 makes the control size the last column to the remaining width. The padding
        ' is then taken off that width: a fill of 300 with padding 20 gives 280, and a negative
        ' padding widens the column.
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            Me.Columns(Me.Columns.Count - 1).Width = -2
        Else
            ' Mono sizes a -2 column to its header at once and fills the width only at layout.
            Me.Columns(Me.Columns.Count - 1).Width = Me.ClientSize.Width -
                Me.Columns.Cast(Of ColumnHeader)().Take(Me.Columns.Count - 1).Sum(Function(c) c.Width)
        End If

        'REDUCE SPACING FROM LAST COLUMN (PADDING)
        If negativePadding <> 0 Then
            Me.Columns(Me.Columns.Count - 1).Width -= negativePadding
        End If
        Me.EndUpdate()
    End Sub

    Public Sub AutoSizeLastColumn()
        Me.AutoSizeLastColumn(0)
    End Sub

    Public Function GetGroup(key As String) As ListViewGroup
        'RETURNS A GROUP BY THE KEY STRING

        'CHECK ARGUMENTS
        If key.IsEmpty() Then Throw New ArgumentNullException(
            "key", "key cannot be null (Nothing in Visual Basic).")

        'CHECK IF THE GROUP ALREADY EXISTS AND RETURN IT IF IT DOES
        For Each group As ListViewGroup In Me.Groups
            ' The match ignores case and returns the first hit. Nothing means no group has that
            ' name.
            If group.Name.ToLower = key.ToLower Then Return group
        Next

        Return Nothing 'GROUP DOES NOT EXIST
    End Function

    ''' <summary>
    ''' The key falls back to the label. Lookup compares Name in lower case, so "Work" and "WORK"
    ''' find the same group. A new group takes the key as Name and the label as header.
    ''' </summary>
    Public Function GetOrCreateGroup(groupLabel As String,
                                     groupKey As String,
                                     labelAlignment As HorizontalAlignment
                                     ) As ListViewGroup
        'RETURNS A GROUP IF IT EXISTS ELSE CREATES/ADDS/RETURNS A NEW GROUP

        'CHECK ARGUMENTS
        If groupLabel.IsEmpty() Then Throw New ArgumentNullException(
            "groupKey", "groupKey and groupLabel cannot both be " &
                        "null (Nothing in Visual Basic).")
        If groupKey.IsEmpty() Then groupKey = groupLabel

        'CHECK IF THE GROUP ALREADY EXISTS AND RETURN IT IF IT DOES
        For Each group As ListViewGroup In Me.Groups
            If group.Name.ToLower = groupKey.ToLower Then Return group
        Next

        'CREATE A NEW GROUP, ADD IT TO THE LIST AND RETURN IT
        Return Me.Groups(Me.Groups.Add(
                         New ListViewGroup(groupKey, groupLabel) With {
                             .HeaderAlignment = labelAlignment}))
    End Function

    Public Function GetOrCreateGroup(groupLabel As String,
                                     labelAlignment As HorizontalAlignment) _
                                     As ListViewGroup
        Return Me.GetOrCreateGroup(groupLabel, Nothing, labelAlignment)
    End Function

    Public Function GetOrCreateGroup(groupLabel As String,
                                     groupKey As String) As ListViewGroup
        Return Me.GetOrCreateGroup(
            groupLabel, groupKey, HorizontalAlignment.Left)
    End Function

    Public Function GetOrCreateGroup(groupLabel As String) As ListViewGroup
        Return Me.GetOrCreateGroup(
            groupLabel, Nothing, HorizontalAlignment.Left)
    End Function

    ''' <summary>
    ''' Returns an existing ListViewItem based on the tag.
    ''' </summary>
    Public Function FindItemByTag(tag As Object) As ListViewItem
        For Each item As ListViewItem In Me.Items
            ' Is compares references. A separately boxed value type, or an equal but distinct
            ' string, will not match.
            If item.Tag Is tag Then Return item
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first ListViewItem in the collection or nothing if 
    ''' there are no items within the collection.
    ''' </summary>
    Public Function GetFirstItem() As ListViewItem
        Return If(Me.Items.Count > 0, Me.Items.Item(0), Nothing)
    End Function

    ''' <summary>
    ''' Returns the first ListViewItem in the collection or nothing if 
    ''' there are no items within the collection.
    ''' </summary>
    Public Function GetFirstItem(Of T)() As T
        Return If(Me.Items.Count > 0, Me.Items.Item(0).Tag, Nothing)
    End Function

    ''' <summary>
    ''' Returns the last ListViewItem in the collection or nothing if 
    ''' there are no items within the collection.
    ''' </summary>
    Public Function GetLastItem() As ListViewItem
        Return If(Me.Items.Count > 0, Me.Items(Me.Items.Count - 1), Nothing)
    End Function

    ''' <summary>
    ''' Returns the last ListViewItem in the collection or nothing if 
    ''' there are no items within the collection.
    ''' </summary>
    Public Function GetLastItem(Of T)() As T
        Return If(Me.Items.Count > 0, Me.Items(Me.Items.Count - 1).Tag, Nothing)
    End Function

    ''' <summary>
    ''' Removes the first ListViewItem in the collection.
    ''' If ifTextEmpty is true, the item will only be removed
    ''' if the Text property of the ListViewItem is empty.
    ''' &lt;&lt; This is useful for RemoveEmptyLastItem &gt;&gt;
    ''' Returns true if an item was removed.
    ''' </summary>
    Public Function RemoveFirstItem(ifTextEmpty As Boolean,
                                    Optional columnIndex As Integer = 0) _
                                    As Boolean

        'CHECK IF THERE ARE NO ITEMS
        If Me.Items.Count = 0 Then Return False

        'CHECK IF THE TEXT IS EMPTY AND SHOULD NOT BE REMOVED
        If ifTextEmpty AndAlso Me.Items.Item(0) IsNot Nothing AndAlso
         Me.Items.Item(0).SubItems(columnIndex).Text.Length > 0 Then
            Return False
        End If

        Me.Items.Item(0).Remove()
        Return True
    End Function

    Public Function RemoveFirstItem(Optional columnIndex As Integer = 0) _
        As Boolean
        Return Me.RemoveFirstItem(False, columnIndex)
    End Function
    ''' <summary>
    ''' Removes the last ListViewItem in the collection.
    ''' If ifTextEmpty is true, the item will only be removed
    ''' if the Text property of the ListViewItem is empty.
    ''' &lt;&lt; This is useful for RemoveEmptyLastItem &gt;&gt;
    ''' Returns true if an item was removed.
    ''' </summary>
    Public Function RemoveLastItem(ifTextEmpty As Boolean,
                                   Optional columnIndex As Integer = 0) _
                                    As Boolean

        'CHECK IF THERE ARE NO ITEMS
        If Me.Items.Count = 0 Then Return False

        'CHECK IF THE TEXT IS EMPTY AND SHOULD NOT BE REMOVED
        If ifTextEmpty AndAlso Me.Items.Item(Me.Items.Count - 1) IsNot Nothing AndAlso
         Me.Items.Item(Me.Items.Count - 1) _
         .SubItems(columnIndex).Text.Length > 0 Then
            Return False
        End If

        Me.Items.Item(Me.Items.Count - 1).Remove()
        Return True
    End Function

    Public Function RemoveLastItem(Optional columnIndex As Integer = 0) _
        As Boolean
        Return Me.RemoveLastItem(False, columnIndex)
    End Function

    Public Sub DeselectItems()
        If Me.SelectedItems.Count > 0 Then Me.SelectNoItems()
    End Sub

    Public Sub SelectNoItems()
        If Me.SelectedItems.Count > 0 Then Me.SelectedItems.Clear()
    End Sub

    ''' <summary>
    ''' Throws for Nothing or for an item not yet in a list. The selection cleared is that of the
    ''' item's own ListView, and the item is then selected, focused and scrolled into view.
    ''' </summary>
    Public Sub SelectItem(item As ListViewItem)
        If item Is Nothing Then _
            Throw New ArgumentNullException(
            "item", "Item cannot be null (Nothing in Visual Basic).")
        If item.ListView Is Nothing Then Throw New InvalidOperationException(
        "Add Item to a listview before calling SelectItem.")
        If item.ListView.SelectedItems.Count > 0 Then _
                                item.ListView.SelectedItems.Clear()
        item.Selected = True
        item.Focused = True
        item.EnsureVisible()
    End Sub

    ''' <summary>
    ''' Except for Inverse, the current selection is cleared before the loop. Note that ItemSelections and
    ''' ItemSelectionModes use different numeric values for All and Inverse, so the two cannot be
    ''' swapped by casting.
    ''' </summary>
    Public Sub SelectItems(mode As ItemSelections)
        If Me.Items.Count = 0 Then Exit Sub
        If Me.SelectedItems.Count > 0 AndAlso mode <> ItemSelections.Inverse Then Me.SelectedItems.Clear()

        Me.BeginUpdate()
        For i = 0 To Me.Items.Count - 1
            If mode = ItemSelections.All Then
                Me.Items.Item(i).Selected = True
            ElseIf mode = ItemSelections.Inverse Then
                Me.Items.Item(i).Selected = Not Me.Items.Item(i).Selected
            ElseIf mode = ItemSelections.None Then
                Me.Items.Item(i).Selected = False
            End If
        Next
        Me.EndUpdate()
    End Sub

    Public Function SelectFirstItem() As ListViewItem
        ' Returns Nothing on an empty list.
        If Me.Items.Count = 0 Then Exit Function

        'SELECT THE FIRST ITEM
        Me.SelectedItems.Clear()
        Me.Items(0).Selected = True
        Me.Items(0).Focused = True
        Me.Items(0).EnsureVisible()

        Return Me.Items(0)
    End Function

    Public Function SelectLastItem() As ListViewItem
        ' Returns Nothing on an empty list.
        If Me.Items.Count = 0 Then Exit Function

        'SELECT THE LAST ITEM
        Me.SelectedItems.Clear()
        Me.Items(Me.Items.Count - 1).Selected = True
        Me.Items(Me.Items.Count - 1).Focused = True
        Me.Items(Me.Items.Count - 1).EnsureVisible()

        Return Me.Items(Me.Items.Count - 1)
    End Function


    Private Delegate Sub SelectPreviousItemCallback()
    Public Sub SelectPreviousItem()
        ' Off the UI thread, the call is queued with BeginInvoke and returns before the selection
        ' changes.
        If Me.InvokeRequired Then
            Dim d As New SelectPreviousItemCallback(AddressOf SelectPreviousItem)
            Me.BeginInvoke(d)

        Else 'THREAD-SAFE

            If Me.Items.Count > 0 AndAlso Me.SelectedItems.Count > 0 AndAlso Me.SelectedItems(0).Index > 0 Then
                Dim selIndex = Me.SelectedItems(0).Index - 1
                Me.SelectedItems.Clear()
                Me.Items(selIndex).Selected = True
                Me.Items(selIndex).Focused = True
                Me.Items(selIndex).EnsureVisible()
            End If
        End If
    End Sub

    Private Delegate Sub SelectNextItemCallback()
    Public Sub SelectNextItem()
        ' Off the UI thread, the call is queued with BeginInvoke and returns before the selection
        ' changes.
        If Me.InvokeRequired Then
            Dim d As New SelectNextItemCallback(AddressOf SelectNextItem)
            Me.BeginInvoke(d)

        Else 'THREAD-SAFE

            ' The last item's Index is Items.Count - 1, so this only requires that a later item
            ' exists.
            If Me.Items.Count > 0 AndAlso Me.SelectedItems.Count > 0 AndAlso Me.SelectedItems(0).Index < Me.Items(Me.Items.Count - 1).Index Then
                Dim selIndex = Me.SelectedItems(0).Index + 1
                Me.SelectedItems.Clear()
                Me.Items(selIndex).Selected = True
                Me.Items(selIndex).Focused = True
                Me.Items(selIndex).EnsureVisible()
            End If
        End If
    End Sub

    Public Sub SelectAllItems(mode As ItemSelections)
        Me.SelectItems(mode)
    End Sub

    ''' <summary>
    ''' Causes the item to become momentarily deselected to invoke events, and then re-selects.
    ''' This is useful for re-running events - such as ListView events.
    ''' </summary>
    Public Sub ReselectItem()
        If Me.SelectedItems.Count = 0 Then Exit Sub
        Dim item As ListViewItem = Me.SelectedItems(0)

        Me.SelectNoItems()

        'RE-RUN DESELECT EVENT, IF FIX IS ENABLED
        If Me._selectedIndexFix Then tmrSelectedIndexChanged_Tick(Me, EventArgs.Empty)

        'RE-SELECT
        Me.SelectItem(item)
    End Sub

    ''' <summary>
    ''' The result counts only items whose state actually changed, except Inverse, which counts
    ''' every item. Each change raises ItemChecked and so recolours the item.
    ''' </summary>
    Public Function CheckmarkItems(mode As ItemSelectionModes) As Integer
        'SET ITEM MODE
        Dim counter As Integer
        For Each item As ListViewItem In Me.Items
            Select Case mode
                Case ItemSelectionModes.None
                    If item.Checked Then
                        item.Checked = False
                        counter += 1
                    End If

                Case ItemSelectionModes.All
                    If Not item.Checked Then
                        item.Checked = True
                        counter += 1
                    End If

                Case ItemSelectionModes.Inverse
                    item.Checked = Not item.Checked
                    counter += 1
            End Select
        Next

        Return counter 'TOTAL COUNT OF UPDATED ITEMS
    End Function

    ''' <summary>
    ''' Sets the backcolor for all of the subitems belonging
    ''' to the specified ListViewItem.
    ''' </summary>
    Public Sub SetItemBackColor(item As ListViewItem, backColor As Color)
        If item Is Nothing Then
            Throw New ArgumentNullException(
                "item", "The item parameter cannot be null (Nothing in Visual Basic).")
        End If

        If item.SubItems.Count = 0 Then Exit Sub
        ' Colours on subitems after the first only show when the item's UseItemStyleForSubItems is
        ' False.
        For i As Integer = 0 To item.SubItems.Count - 1
            item.SubItems(i).BackColor = backColor
        Next
    End Sub

    ''' <summary>
    ''' Sets the forecolor for all of the subitems belonging
    ''' to the specified ListViewItem.
    ''' </summary>
    Public Sub SetItemForeColor(item As ListViewItem, foreColor As Color)
        If item Is Nothing Then
            Throw New ArgumentNullException(
                "item", "The item parameter cannot be null (Nothing in Visual Basic).")
        End If

        If item.SubItems.Count = 0 Then Exit Sub
        ' Colours on subitems after the first only show when the item's UseItemStyleForSubItems is
        ' False.
        For i As Integer = 0 To item.SubItems.Count - 1
            item.SubItems(i).ForeColor = foreColor
        Next
    End Sub

    Public Sub UpdateLineColors()
        Me.BeginUpdate()
        Dim itemCount = 0
        For Each item As ListViewItem In Me.Items
            ' Even rows (0, 2, 4, ...) get the control's BackColor and odd rows get the alternate
            ' colour.
            item.BackColor = If(itemCount Mod 2 = 0, Me.BackColor, Me._alternateLineColor)
            itemCount += 1
        Next
        Me.EndUpdate()
    End Sub

    ''' <summary>
    ''' Calling this again replaces a trailing count instead of adding another one. For example,
    ''' "Files (3)" becomes "Files (5)". Counts use N0, so the current culture's group separator
    ''' appears, as in "1,234".
    ''' </summary>
    Public Sub ShowGroupItemCounts()
        'ADJUST GROUP HEADER TO INCLUDE ITEM COUNTS
        For Each group As ListViewGroup In Me.Groups
            If group.Header.LastIndexOf("("c) > 0 AndAlso
             group.Header.IndexOf(")"c) > 0 Then
                group.Header = group.Header.Substring(
                    0, group.Header.LastIndexOf("("c) - 1).TrimEnd +
                    " (" & group.Items.Count.ToString("N0") & ")"
            Else
                group.Header += " (" & group.Items.Count.ToString("N0") & ")"
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns true if the given itemText does not exist in the Text property of
    ''' items belonging to the active ListView.
    ''' </summary>
    Public Function IsUniqueByText(itemText As String) As Boolean
        For Each item As ListViewItem In Me.Items
            If item.Text = itemText Then Return False
        Next
        Return True
    End Function
#End Region

#Region "Private Code"
    ''' <summary>
    ''' The check and label actions need at least one selected item. The DoubleClick event itself is
    ''' raised in every case.
    ''' </summary>
    Private Sub HandleDoubleClickAction(m As Message)
        'HANDLE ITEM ACTIVATION
        If Me.SelectedIndices.Count > 0 Then
            If Me._doubleClickAction = DoubleClickActions.LabelEdit AndAlso Me.LabelEdit Then
                Me.SelectedItems(0).BeginEdit()
            End If
            If Me._doubleClickAction = DoubleClickActions.ToggleCheckbox AndAlso
             Me.CheckBoxes AndAlso Not Me.VirtualMode Then
                For Each item As ListViewItem In Me.SelectedItems
                    item.Checked = Not item.Checked
                Next
            End If
        End If

        'RAISE SYSTEM EVENT TO MATCH TRADITIONAL DOUBLE-CLICK ACTIONS
        RaiseEvent DoubleClick(
            Me, New MouseEventArgs(Windows.Forms.MouseButtons.Left,
                2,
                Control.MousePosition.X,
                Control.MousePosition.Y,
                1))
    End Sub

    ''' <summary>
    ''' This runs from OnSelectedIndexChanged, so it fires on every selection change, including
    ''' keyboard and code-driven ones, not only on mouse clicks. With ToggleCheckbox set, every
    ''' selected item flips on each change.
    ''' </summary>
    Private Sub HandleSingleClickAction()
        'HANDLE ITEM ACTIVATION
        If Me.SelectedIndices.Count > 0 Then
            If Me._singleClickAction = SingleClickActions.LabelEdit AndAlso Me.LabelEdit Then
                Me.SelectedItems(0).BeginEdit()
            End If
            If Me._singleClickAction = SingleClickActions.ToggleCheckbox AndAlso
             Me.CheckBoxes AndAlso Not Me.VirtualMode Then
                For Each item As ListViewItem In Me.SelectedItems
                    item.Checked = Not item.Checked
                Next
            End If
        End If

        'RAISE SYSTEM EVENT TO MATCH TRADITIONAL SINGLE-CLICK ACTIONS
        RaiseEvent SingleClick(
            Me, New MouseEventArgs(Windows.Forms.MouseButtons.Left,
                2,
                Control.MousePosition.X,
                Control.MousePosition.Y,
                1))
    End Sub

    ''' <summary>
    ''' Each item of the group, in the new order, is removed and appended to the end of Items, with
    ''' its group set again. The group must belong to a list, and indexWithinGroup must be between 0
    ''' and the group's item count minus one.
    ''' </summary>
    Private Sub MoveItemToGroup(item As ListViewItem,
                                group As ListViewGroup,
                                indexWithinGroup As Integer)

        group.ListView.BeginUpdate()

        Dim groupItems As New List(Of ListViewItem)
        For Each itemInGroup As ListViewItem In group.Items
            groupItems.Add(itemInGroup)
        Next

        groupItems.Remove(item)
        groupItems.Insert(indexWithinGroup, item)

        For Each singleGroupItem As ListViewItem In groupItems
            singleGroupItem.Remove()

            group.ListView.Items.Add(singleGroupItem)
            singleGroupItem.Group = group
        Next

        group.ListView.EndUpdate()

    End Sub

    Private Sub tmrItemHover_Tick(sender As Object, e As EventArgs) Handles _
        tmrItemHover.Tick
        ' The timer is one-shot: each tick switches it off, and it only runs again after the next
        ' MouseMove.
        If Me.tmrItemHover.Enabled Then Me.tmrItemHover.Enabled = False
        ' If the cursor has moved since the last MouseMove, the tick is dropped; the newer move
        ' has already restarted the timer.
        If Not Me.PointToClient(Control.MousePosition).Equals(Me.lastMousePos) Then Return
        Dim item As ListViewItem = Me.GetItemAt(Me.lastMousePos.X, Me.lastMousePos.Y)


        ' ItemHover is raised only when the hovered item changes. Hovering on the same item again
        ' does nothing until the cursor leaves it.
        If item IsNot Nothing Then
            If Me.lastItemHovered IsNot item Then
                Me.lastItemHovered = item
                RaiseEvent ItemHover(Me, New ItemHoverEventArgs(Me.lastItemHovered))
            End If
        Else
            Me.lastItemHovered = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Reads the non-public "ID" property of ListViewGroup through reflection. The result is
    ''' Nothing when the property is not found or has no value, and callers then fall back to the
    ''' group's index in Groups.
    ''' </summary>
    Private Function GetGroupID(listviewGroup As ListViewGroup) As Integer?
        Dim _ID As Integer?

        'GET THE GROUP INFO TYPE
        Dim propertyItemInfo As Type = listviewGroup.GetType()
        If propertyItemInfo IsNot Nothing Then

            'GET THE ID PROPERTY
            Dim infoProperty As PropertyInfo = propertyItemInfo.GetProperty("ID", 
                                                                            BindingFlags.Instance Or BindingFlags.NonPublic)
            If infoProperty IsNot Nothing Then
                'GET THE PROPERTIES VALUE
                Dim propertyValue = infoProperty.GetValue(listviewGroup, Nothing)

                'ASSIGN THE ID VALUE IF ONE WAS RETURNED
                If propertyValue IsNot Nothing Then _ID = DirectCast(propertyValue, Integer)
            End If
        End If

        Return _ID
    End Function

    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum ItemSelectionModes
        None = 0
        All = 1
        Inverse = 2
    End Enum

    ''' <summary>
    ''' Before Windows Vista (major version below 6), or for a group not attached to a list, this
    ''' returns Normal without querying. The stateMask limits the query to the Collapsed bit.
    ''' </summary>
    Public Function GetGroupState(group As ListViewGroup) As ListViewGroupState
        If Not Me.IsWindowsVistaOrAbove Then Return ListViewGroupState.Normal
        If group Is Nothing OrElse group.ListView Is Nothing Then Return ListViewGroupState.Normal

        'GET THE GROUP IDENTIFICATION
        Dim _ID = Me.GetGroupID(group)
        Dim groupIndex = group.ListView.Groups.IndexOf(group)

        'CREATE GROUP STRUCT
        Dim lvg As New LVGROUP With {.cbSize = Marshal.SizeOf(GetType(LVGROUP)),
            .iGroupId = If(_ID.HasValue, _ID.Value, groupIndex),
            .mask = ListViewGroupMask.State,
            .stateMask = CInt(ListViewGroupState.Collapsed)
        }

        'GET COLLAPSED STATE
        'http://msdn.microsoft.com/en-us/library/bb774938(v=vs.85).aspx
        'LVM_GETGROUPINFO
        If SendMessage(group.ListView.Handle, LVM_GETGROUPINFO,
                       New IntPtr(lvg.iGroupId), lvg) = -1 Then Return ListViewGroupState.Normal

        Return lvg.state
    End Function

    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum ScrollBar
        Horizontal = 0
        Vertical = 1
    End Enum


    ''' <summary>
    ''' Invoke runs this on the UI thread and waits for it, so the caller gets the result back. The
    ''' method returns False when the OS is older than Vista, the group is detached, or the
    ''' structure size cannot be taken.
    ''' </summary>
    Public Function SetGroupState(
                            listviewGroup As ListViewGroup,
                            state As ListViewGroupState) As Boolean
        If Not Me.IsWindowsVistaOrAbove Then Return False
        If listviewGroup Is Nothing OrElse listviewGroup.ListView Is Nothing Then Return False

        'ALLOW FOR CROSS-THREADING
        If listviewGroup.ListView.InvokeRequired Then
            Dim d As New SetGroupStateCallBack(AddressOf SetGroupState)
            Return CBool(listviewGroup.ListView.Invoke(d, New Object() {listviewGroup, state}))

        Else

            'GET THE GROUP IDENTIFICATION
            Dim _ID = Me.GetGroupID(listviewGroup)
            Dim groupIndex = listviewGroup.ListView.Groups.IndexOf(listviewGroup)

            'CREATE GROUP STRUCT
            Dim lvg As New LVGROUP
            Try
                lvg.cbSize = Marshal.SizeOf(lvg)
            Catch ex As Exception
                Return False
            End Try
            lvg.state = state
            lvg.stateMask = CInt(state Or ListViewGroupState.Collapsed)
            lvg.mask = ListViewGroupMask.State

            ' The native group id is used when reflection found one; otherwise the group's
            ' position in Groups stands in for it.
            If _ID.HasValue Then
                'SET USING GROUP ID
                lvg.iGroupId = _ID.Value
                SendMessage(listviewGroup.ListView.Handle,
                            LVM_SETGROUPINFO, New IntPtr(_ID.Value), lvg)
            Else
                'SET USING GROUP INDEX
                lvg.iGroupId = groupIndex
                SendMessage(listviewGroup.ListView.Handle,
                            LVM_SETGROUPINFO, New IntPtr(groupIndex), lvg)
            End If

            listviewGroup.ListView.Refresh()

            Return True
        End If

    End Function

    ''' <summary>
    ''' Before Vista this reports success without doing anything. Any exception stops the loop and
    ''' returns False, and groups already handled keep their new state.
    ''' </summary>
    Public Function SetGroupState(state As ListViewGroupState) As Boolean
        If Not Me.IsWindowsVistaOrAbove Then Return True

        'COLLAPSE EACH OF THE GROUPS, IF THEY EXIST
        Dim isSuccess As Boolean = True
        For Each listViewGroup As ListViewGroup In Me.Groups

            Try
                If Not Me.SetGroupState(listViewGroup, state) Then _
                       isSuccess = False

            Catch ex As Exception
                Return False

            End Try
        Next

        Return isSuccess
    End Function

    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum HeaderFooterAlign As UInt32
        Left = &H8
        Center = &H10
        Right = &H20
    End Enum

    Private Delegate Sub SetGroupHeaderOrFooterCallBack(listviewGroup As ListViewGroup,
                                                        mask As ListViewGroupMask,
                                                        text As String,
                                                        align As HeaderFooterAlign)

    Private Delegate Function SetGroupStateCallBack(group As ListViewGroup,
                                        state As ListViewGroupState) As Boolean
    Private Delegate Sub SetGroupStringCallBack(group As ListViewGroup,
                                                mask As ListViewGroupMask,
                                                value As String)

    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum SingleClickActions
        None
        ToggleCheckbox
        LabelEdit
    End Enum
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum DoubleClickActions
        None
        ToggleCheckbox
        LabelEdit
    End Enum

    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum ItemDirection
        Back
    End Enum
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum ItemSelections
        None
        Inverse
        All
    End Enum

#End Region

#Region "Sub-Classes"
#Region "ItemHoverEventArgs"
    Public Class ItemHoverEventArgs
        Inherits EventArgs

        Private _item As ListViewItem

        Public Sub New(item As ListViewItem)
            Me._item = item
        End Sub

        Public ReadOnly Property Item As ListViewItem
            Get
                Return Me._item
            End Get
        End Property
    End Class
#End Region

#Region "ColumnsData"
    Public Class ColumnsData
        Public Property ListView As System.Windows.Forms.ListView
        Public Property List As List(Of Column)

        Public Sub New(listView As System.Windows.Forms.ListView)
            Me.ListView = listView
        End Sub

        Public Sub Load()
        End Sub

        Public Sub Save()
        End Sub

        Public Class Column
            Public Property Name As String
            Public Property Text As String
            Public Property Index As Integer
            Public Property Width As Integer
            Public Property Visible As Boolean

            Public Sub New()
            End Sub
        End Class
    End Class
#End Region

#Region "ItemComparer"
    Public Class ListViewItemComparer
        Implements IComparer
        Private _listView As System.Windows.Forms.ListView
        Private _sortColumn As Integer
        Private _dateColumn As Integer = -1
        Private _sortOrder As SortOrder = SortOrder.Ascending

        Public Property ListView As System.Windows.Forms.ListView
            Get
                Return Me._listView
            End Get
            Set(value As System.Windows.Forms.ListView)
                Me._listView = value
            End Set
        End Property
        Public Property SortColumn As Integer
            Get
                Return Me._sortColumn
            End Get
            Set(value As Integer)
                Me._sortColumn = value
            End Set
        End Property

        Public Property DateColumn As Integer
            Get
                Return Me._dateColumn
            End Get
            Set(value As Integer)
                Me._dateColumn = value
            End Set
        End Property
        Public Property SortOrder As SortOrder
            Get
                Return Me._sortOrder
            End Get
            Set(value As SortOrder)
                Me._sortOrder = value
            End Set
        End Property

        Public Sub New()
        End Sub

        Public Sub New(listView As System.Windows.Forms.ListView)
            Me._listView = listView
            Me._listView.ListViewItemSorter = Me
        End Sub

        Public Sub ColumnClicked(e As ColumnClickEventArgs)
            If Me._listView Is Nothing Then Throw New Exception("The .ListView properly is null (Nothing in VB); please specify a listview to attach this sorter to in the constructor.")

            'CHECK IF CUR CLICK COL CUR SORT COL, 
            '  THAT SORT ORDER HAS SWITCHED,
            '  OTHERWISE, THIS IS A NEW COLUMN TO SORT.
            If e.Column = Me.SortColumn Then

                'SWITCH SORT ORDER
                If Me._sortOrder = Windows.Forms.SortOrder.Ascending Then
                    Me._sortOrder = Windows.Forms.SortOrder.Descending
                Else
                    Me._sortOrder = Windows.Forms.SortOrder.Ascending
                End If

            Else
                'NEW COLUMN, CHANGE SORT COL
                Me._sortColumn = e.Column

                'SET SORT ORDER TO DEFAULT
                Me._sortOrder = Windows.Forms.SortOrder.Ascending
            End If

            ' Perform the sort With these new sort options.
            Me._listView.Sort()
        End Sub

        Private result As Integer

        Public Function Compare(x As Object, y As Object) As Integer _
            Implements System.Collections.IComparer.Compare

            ' Get the ListViewSubItem texts
            Dim s1 = CType(x, ListViewItem).SubItems(Me._sortColumn).Text
            Dim s2 = CType(y, ListViewItem).SubItems(Me._sortColumn).Text

            ' Compare the two items
            If Me._sortColumn <> _dateColumn Then
                result = String.Compare(s1, s2, StringComparison.CurrentCulture)
            Else
                If _dateColumn > -1 Then

                    'DATE SORT HANDLING

                    Dim s1_date As Date
                    Dim s2_date As Date
                    Date.TryParse(s1, s1_date)
                    Date.TryParse(s2, s2_date)
                    result = Date.Compare(s1_date, s2_date)

                End If
            End If

            ' Return the correct result depending upon the sort order
            If Me.SortOrder = Windows.Forms.SortOrder.Ascending Then
                Return result
            ElseIf Me.SortOrder = Windows.Forms.SortOrder.Descending Then
                Return 0 - result
            Else
                ' With SortOrder None, all items compare as equal.
                Return 0
            End If
        End Function

    End Class

#End Region
#End Region

#Region "Groups"
    ''' <summary>
    ''' This structure is passed by reference to SendMessage and marshalled field by field. Field
    ''' order and types must stay as they are, and cbSize is set from Marshal.SizeOf before each
    ''' use.
    ''' </summary>
    Friend Structure LVGROUP
        Friend cbSize As Integer
        Friend mask As ListViewGroupMask
        <MarshalAs(UnmanagedType.LPWStr)>
        Friend pszHeader As String
        Friend cchHeader As Integer
        <MarshalAs(UnmanagedType.LPWStr)>
        Friend pszFooter As String
        Friend cchFooter As Integer
        Friend iGroupId As Integer
        Friend stateMask As Integer
        Friend state As ListViewGroupState
        Friend uAlign As UInt32
        <MarshalAs(UnmanagedType.LPWStr)>
        Friend pszSubtitle As String
        Friend cchSubtitle As UInt32
        <MarshalAs(UnmanagedType.LPWStr)>
        Friend pszTask As String
        Friend cchTask As UInt32
        <MarshalAs(UnmanagedType.LPWStr)>
        Friend pszDescriptionTop As String
        Friend cchDescriptionTop As UInt32
        <MarshalAs(UnmanagedType.LPWStr)>
        Friend pszDescriptionBottom As String
        Friend cchDescriptionBottom As UInt32
        Friend iTitleImage As Integer
        Friend iExtendedImage As Integer
        Friend iFirstItem As Integer
        Friend cItems As IntPtr
        <MarshalAs(UnmanagedType.LPWStr)>
        Friend pszSubsetTitle As String
        Friend cchSubsetTitle As UInt32
    End Structure

    ''' <summary>
    ''' These are bit flags and may be combined; for example, Collapsed Or Collapsible is &amp;H9.
    ''' </summary>
    <FlagsAttribute(), EditorBrowsable(EditorBrowsableState.Advanced)> Public Enum ListViewGroupState As Integer
        Normal = &H0
        Collapsed = &H1
        Hidden = &H2
        NoHeader = &H4
        Collapsible = &H8
        CollapsibleOpen = Collapsible
        Focused = &H10
        Selected = &H20
        SubSeted = &H40
        SubSetLinkFocused = &H80
    End Enum
    ''' <summary>
    ''' Selects which LVGROUP fields the control reads or writes. Only the fields named in the mask
    ''' are taken into account.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum ListViewGroupMask
        None = 0
        Header = 1 << 0
        Footer = 1 << 1
        State = 1 << 2
        Align = 1 << 3
        GroupId = 1 << 4
        SubTitle = 1 << 8
        Task = 1 << 9
        DescriptionTop = 1 << 10
        DescriptionBottom = 1 << 11
        TitleImage = 1 << 12
        ExtendedImage = 1 << 13
        Items = 1 << 14
        Subset = 1 << 15
        SubsetItems = 1 << 16
    End Enum

    Public Sub SetGroupTitleImage(group As ListViewGroup, imageIndex As Integer)
        Me.SetGroupItem(group, ListViewGroupMask.TitleImage, imageIndex.ToString)
    End Sub
    Public Sub SetGroupExtendedImage(group As ListViewGroup, imageIndex As Integer)
        Me.SetGroupItem(group, ListViewGroupMask.ExtendedImage, imageIndex.ToString)
    End Sub
    Public Sub SetGroupTask(group As ListViewGroup, text As String)
        Me.SetGroupItem(group, ListViewGroupMask.Task, text)
    End Sub
    Public Sub SetGroupSubtitle(group As ListViewGroup, text As String)
        Me.SetGroupItem(group, ListViewGroupMask.SubTitle, text)
    End Sub
    Public Sub SetGroupFooter(group As ListViewGroup, text As String, align As HeaderFooterAlign)
        Me.SetGroupHeaderOrFooter(group, ListViewGroupMask.Footer, text, align)
    End Sub

    ''' <summary>
    ''' Image indices arrive as text and are parsed back with CInt, so text must be numeric for the
    ''' image masks. A mask not listed in the Select sets no field.
    ''' </summary>
    Private Sub SetGroupItem(listviewGroup As ListViewGroup,
                                 mask As ListViewGroupMask,
                                 text As String)
        If Not Me.IsWindowsVistaOrAbove Then Exit Sub
        If listviewGroup Is Nothing OrElse listviewGroup.ListView Is Nothing Then Exit Sub

        'ALLOW FOR CROSS-THREADING
        If listviewGroup.ListView.InvokeRequired Then
            Dim d As New SetGroupStringCallBack(AddressOf SetGroupItem)
            ' Invoke blocks until the UI thread has applied the change.
            listviewGroup.ListView.Invoke(d, New Object() {listviewGroup, mask, text})
        Else
            'GET THE GROUP IDENTIFICATION
            Dim _ID = Me.GetGroupID(listviewGroup)
            Dim groupIndex = listviewGroup.ListView.Groups.IndexOf(listviewGroup)

            'CREATE GROUP STRUCT
            Dim lvg As New LVGROUP With {.cbSize = Marshal.SizeOf(lvg),
                                         .mask = mask}
            Select Case mask
                Case ListViewGroupMask.Footer
                    lvg.pszFooter = text
                Case ListViewGroupMask.Task
                    lvg.pszTask = text
                Case ListViewGroupMask.SubTitle
                    lvg.pszSubtitle = text
                Case ListViewGroupMask.Header
                    lvg.pszHeader = text
                Case ListViewGroupMask.TitleImage
                    lvg.iTitleImage = CInt(text)
                Case ListViewGroupMask.ExtendedImage
                    lvg.iExtendedImage = CInt(text)
            End Select

            'SET PROPERTY - GROUP ID AVAILABLE:
            'LVM_SETGROUPINFO
            If _ID.HasValue Then

                lvg.iGroupId = _ID.Value
                SendMessage(listviewGroup.ListView.Handle,
                            LVM_SETGROUPINFO, New IntPtr(_ID.Value), lvg)

            Else 'SET USING GROUP INDEX
                lvg.iGroupId = groupIndex
                SendMessage(listviewGroup.ListView.Handle,
                            LVM_SETGROUPINFO, New IntPtr(groupIndex), lvg)
            End If

            'REDRAW LISTVIEW
            listviewGroup.ListView.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Same flow as SetGroupItem, but it also sends the alignment in uAlign. Only the Footer and
    ''' Header masks fill in text.
    ''' </summary>
    Private Sub SetGroupHeaderOrFooter(listviewGroup As ListViewGroup,
                                 mask As ListViewGroupMask,
                                 text As String,
                                 align As HeaderFooterAlign)
        If Not Me.IsWindowsVistaOrAbove Then Exit Sub
        If listviewGroup Is Nothing OrElse listviewGroup.ListView Is Nothing Then Exit Sub

        'ALLOW FOR CROSS-THREADING
        If listviewGroup.ListView.InvokeRequired Then
            Dim d As New SetGroupHeaderOrFooterCallBack(AddressOf SetGroupHeaderOrFooter)
            listviewGroup.ListView.Invoke(d, New Object() {listviewGroup, mask, text, align})
        Else
            'GET THE GROUP IDENTIFICATION
            Dim _ID = Me.GetGroupID(listviewGroup)
            Dim groupIndex = listviewGroup.ListView.Groups.IndexOf(listviewGroup)

            'CREATE GROUP STRUCT
            Dim lvg As New LVGROUP With {.cbSize = Marshal.SizeOf(lvg),
                                         .mask = mask,
                                         .uAlign = align}
            Select Case mask
                Case ListViewGroupMask.Footer
                    lvg.pszFooter = text
                Case ListViewGroupMask.Header
                    lvg.pszHeader = text
            End Select

            'SET PROPERTY - GROUP ID AVAILABLE:
            'LVM_SETGROUPINFO
            If _ID.HasValue Then

                lvg.iGroupId = _ID.Value
                SendMessage(listviewGroup.ListView.Handle,
                            LVM_SETGROUPINFO, New IntPtr(_ID.Value), lvg)

            Else 'SET USING GROUP INDEX
                lvg.iGroupId = groupIndex
                SendMessage(listviewGroup.ListView.Handle,
                            LVM_SETGROUPINFO, New IntPtr(groupIndex), lvg)
            End If

            'REDRAW LISTVIEW
            listviewGroup.ListView.Refresh()
        End If

    End Sub

    Public Sub SetIconSpacing(width As Integer, height As Integer)
        SendMessage(Me.Handle, CUInt(LVM_SETICONSPACING), IntPtr.Zero,
                    New IntPtr(((height And &HFFFF) << 16) Or (width And &HFFFF)))
    End Sub
#End Region


    ''' <summary>
    ''' Gets the height in pixels of the first item within the list.  
    ''' Useful for auto-sizing.
    ''' </summary>
    ''' <returns>A value indicating the height in pixels.</returns>
    ''' <exception cref="InvalidOperationException">ListView needs to have at least one item within its Items collection.</exception>
    Public Function GetItemHeight() As Integer
        ' Only item 0 is measured, so this assumes all rows share one height.
        If Me.Items.Count = 0 Then _
            Throw New InvalidOperationException("ListView needs to have at least one item within its Items collection.")

        Return Me.GetItemRect(0, ItemBoundsPortion.Entire).Height
    End Function

    Private _isWindowsVistaOrAbove As Boolean?
    ''' <summary>
    ''' The version is checked once per instance and cached. Major version 6 and above counts as
    ''' Vista or later.
    ''' </summary>
    Private Function IsWindowsVistaOrAbove() As Boolean
        If Not Me._isWindowsVistaOrAbove.HasValue Then _
            Me._isWindowsVistaOrAbove = (Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major >= 6)

        Return Me._isWindowsVistaOrAbove.Value
    End Function

End Class
End Namespace
