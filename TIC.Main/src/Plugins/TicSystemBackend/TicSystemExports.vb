' Exposes the host application's state to plugins and defines the settings types it saves. Items
' and Services wrap the main form's list views and the Core selection state. They carry events
' that plugins can subscribe to, while only code in this assembly can raise them through the
' Friend RaiseEvent_ methods. Services keeps its own registration list and a map from each
' registered service to the pack that registered it, which IsActive reads. The NameValuePairs and
' SettingsClasses types are plain property bags. Their field initializers and DefaultValue
' attributes together define the values used when nothing is stored.
Imports System.Windows.Forms
Imports TIC.Main.Plugins

Namespace Plugins.TicSystemBackend

    ''' <summary>
    ''' The explicit XML type name keeps this class apart from the settings class that has the same
    ''' simple name, Items, when both reach an XmlSerializer.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlType("Plugins.TicSystemBackend.Items")>
    Public Class Items

        ''' <summary>
        ''' VB allows RaiseEvent only inside the declaring class, so host code raises these events
        ''' through the Friend raisers below, while plugins can only subscribe.
        ''' </summary>
        Public Event ItemSelected(ByVal listViewItem As ListViewItem, ByVal item As Item)
        Public Event ItemDownloadStarting(ByVal bot As Core.Bot)
        ''' <summary>
        ''' The counts and the percent are passed through exactly as the caller supplies them; this
        ''' class neither computes nor checks them against each other.
        ''' </summary>
        Public Event ItemDownloading(ByVal bot As Core.Bot, ByVal current As Int64, ByVal total As Int64, ByVal percent As Integer)
        Public Event ItemDownloadComplete(ByVal bot As Core.Bot, ByVal isCategoryDownload As Boolean)

        ''' <summary>
        ''' Reads Core.Items.SelectedItem on every call, so it reflects the current selection rather
        ''' than a value cached here.
        ''' </summary>
        Public ReadOnly Property Active As Item
            Get
                Return Core.Items.SelectedItem
            End Get
        End Property

        ''' <summary>
        ''' With no subscribers, RaiseEvent does nothing, so calling these raisers is harmless when
        ''' no plugin is listening.
        ''' </summary>
        Friend Sub RaiseEvent_ItemSelected(ByVal lvItem As ListViewItem, ByVal item As Item)
            ' Raise the event
            RaiseEvent ItemSelected(lvItem, item)
        End Sub

        Friend Sub RaiseEvent_ItemDownloadStarting(ByVal bot As Core.Bot)
            ' Raise the event
            RaiseEvent ItemDownloadStarting(bot)
        End Sub
        ''' <summary>
        ''' Arguments are forwarded unchanged: a caller that reports current 50, total 200 and
        ''' percent 25 delivers exactly those three values to every handler.
        ''' </summary>
        Friend Sub RaiseEvent_ItemDownloading(ByVal bot As Core.Bot, ByVal current As Int64, ByVal total As Int64, ByVal percent As Integer)
            ' Raise the event
            RaiseEvent ItemDownloading(bot, current, total, percent)
        End Sub
        ''' <summary>
        ''' The flag is passed through so handlers can tell a category-wide download from a single
        ''' one without querying any other state.
        ''' </summary>
        Friend Sub RaiseEvent_ItemDownloadComplete(ByVal bot As Core.Bot, ByVal isCategoryDownload As Boolean)
            ' Raise the event
            RaiseEvent ItemDownloadComplete(bot, isCategoryDownload)
        End Sub

        ''' <summary>
        ''' Builds a fresh snapshot list in the list view's display order, pairing each row's Tag,
        ''' cast to Item, with the row itself. It returns Nothing, not an empty list, when the view
        ''' has no rows, so callers must test for Nothing before iterating.
        ''' </summary>
        Public Function GetItemsFromList() As List(Of ListItem)

            ' Are there any items?
            If Common.Forms.Main.lvwItems.Items.Count = 0 Then Return Nothing

            ' Instantiate a new list
            Dim list As New List(Of ListItem)

            ' Reads the main form's control directly, so this throws if Common.Forms.Main is
            ' Nothing. DirectCast throws InvalidCastException for any row whose Tag holds
            ' something other than an Item, while a Tag of Nothing passes through as Nothing.
            With Common.Forms.Main.lvwItems

                ' Iterate items in the list
                For Each item As ListViewItem In .Items

                    ' Add to the list
                    list.Add(New ListItem(DirectCast(item.Tag, Item), item))

                Next

            End With

            ' Return the items
            Return list

        End Function

    End Class

    ''' <summary>
    ''' Holds the registered plugin services and the pack each one came from; the active service
    ''' itself lives in Core.Services and is only read here.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlType("Plugins.TicSystemBackend.Services")>
    Public Class Services

        ''' <summary>
        ''' Raised only by RaiseEvent_ItemSelected below, whose name differs from this event's.
        ''' </summary>
        Public Event ServiceSelected(ByVal listViewItem As ListViewItem, ByVal service As IService)

        ''' <summary>
        ''' Keeps registration order; Register prevents duplicates with a Contains check, which
        ''' relies on the service's Equals.
        ''' </summary>
        Private _list As New List(Of IService)
        ''' <summary>
        ''' The pack that registered each service.
        ''' </summary>
        Private _packs As New Dictionary(Of IService, IPack)
        ''' <summary>
        ''' Returns the live list itself, so callers that add or remove entries bypass Register and
        ''' Unregister and change what Register's duplicate check sees.
        ''' </summary>
        Public ReadOnly Property List As List(Of IService)
            Get
                Return _list
            End Get
        End Property

        ''' <summary>
        ''' Reads Core.Services.Active on each call; nothing in this class requires that service to
        ''' be one passed to Register.
        ''' </summary>
        Public ReadOnly Property Active As IService
            Get
                Return Core.Services.Active
            End Get
        End Property

        ''' <summary>
        ''' Returns True and records the pack only the first time a given service is added. A second
        ''' call with the same service returns False and leaves the original pack mapping untouched,
        ''' because the early return happens before the dictionary write.
        ''' </summary>
        Public Function Register(ByVal iPack As IPack, ByVal iService As IService) As Boolean

            ' Check if list contains item
            If _list.Contains(iService) Then Return False

            ' Add service to collection
            _list.Add(iService)
            ' Indexer assignment adds the key or overwrites an existing entry, so it cannot throw
            ' on a repeated key the way Dictionary.Add would; IsActive(IPack) reads this map.
            _packs(iService) = iPack

            ' Return positive result
            Return True

        End Function

        ''' <summary>
        ''' Does nothing when the service is not in the list; otherwise Remove takes out the first
        ''' entry equal to it.
        ''' </summary>
        Public Sub Unregister(ByVal iService As IService)

            ' Check if already on list
            If _list.Contains(iService) Then _list.Remove(iService)

        End Sub

        ''' <summary>
        ''' Forwards its arguments unchanged to ServiceSelected handlers.
        ''' </summary>
        Friend Sub RaiseEvent_ItemSelected(ByVal lvItem As ListViewItem, ByVal service As IService)
            ' Raise the event
            RaiseEvent ServiceSelected(lvItem, service)
        End Sub

        ''' <summary>
        ''' Answers whether the active service was registered by this exact pack instance. It
        ''' returns False for a Nothing pack, when no service is active, or when the active service
        ''' has no recorded pack. Otherwise it compares with Is, so an equal but distinct pack
        ''' object does not match. Example: pack A registers service S and S is active, so
        ''' IsActive(A) is True and IsActive(B) is False.
        ''' </summary>
        Public Function IsActive(ByVal plugin As IPack) As Boolean

            ' Abort if null or not active
            If plugin Is Nothing OrElse Core.Services.Active Is Nothing Then Return False

            ' Return result
            Return _packs.ContainsKey(Core.Services.Active) AndAlso _packs(Core.Services.Active) Is plugin

        End Function

        ''' <summary>
        ''' Matches on the active service's Information.Guid text using VB's = string comparison, so
        ''' it needs no pack object and ignores whether the active service was registered here. A
        ''' Nothing guid, or no active service, yields False before Information is touched.
        ''' </summary>
        Public Function IsActive(ByVal guid As String) As Boolean

            ' Abort if null or not active
            If guid Is Nothing OrElse Core.Services.Active Is Nothing Then Return False

            ' Return result
            Return guid = Core.Services.Active.Information.Guid

        End Function

        ''' <summary>
        ''' Simulates a click on the main form's download toolbar button, so the download runs
        ''' through whatever Click handler the form wires to that button rather than through any
        ''' logic in this class.
        ''' </summary>
        Public Sub Download()
            Common.Forms.Main.tbrService_Download.PerformClick()
        End Sub

    End Class

    ''' <summary>
    ''' Holds application-wide state that plugins can query.
    ''' </summary>
    Public Class System

        ''' <summary>
        ''' The field is Friend so host code in this assembly can set it directly; the public
        ''' property below has no setter, which leaves plugins read-only access.
        ''' </summary>
        Friend _isShuttingDown As Boolean
        Public ReadOnly Property IsShuttingDown As Boolean
            Get
                Return _isShuttingDown
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Gives plugins access to the host's viewer form.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlType("Plugins.TicSystemBackend.Viewer")>
    Public Class Viewer

        ''' <summary>
        ''' Returns Common.Forms.Viewer as it stands, which can be Nothing, the case Clear guards
        ''' against.
        ''' </summary>
        Public ReadOnly Property Form As Forms.Viewer
            Get
                Return Common.Forms.Viewer
            End Get
        End Property

        ''' <summary>
        ''' Removes accumulated Viewer content
        ''' </summary>
        Public Sub Clear()
            ' Does nothing when no viewer form exists, so plugins may call it at any time without
            ' checking Form first.
            If Common.Forms.Viewer IsNot Nothing Then Common.Forms.Viewer.Clear()
        End Sub

    End Class

End Namespace

#Region "NameValuePairs"

Namespace Types.NameValuePairs

    ''' <summary>
    ''' A named on/off value for lists and property grids. The parameterless constructor is what
    ''' XmlSerializer and designers use to create an instance before setting its properties.
    ''' </summary>
    Public Class NameBooleanPair

        ''' <summary>
        ''' Stores both values as given, without checks; the name may be Nothing.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal value As Boolean)
            Me._name = name
            Me._value = value
        End Sub

        Public Sub New()
            ' EMPTY
        End Sub

        ''' <summary>
        ''' The XmlAttribute mark serializes Name as an attribute of the pair's element, while
        ''' Value, which lacks such a mark, is written as a child element.
        ''' </summary>
        Private _name As String
        <System.ComponentModel.Category("")>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        <System.Xml.Serialization.XmlAttribute()>
        Public Property Name As String
            Get
                Return Me._name
            End Get
            Set(value As String)
                Me._name = value
            End Set
        End Property

        Private _value As Boolean
        <System.ComponentModel.Category("")>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property Value As Boolean
            Get
                Return Me._value
            End Get
            Set(value As Boolean)
                Me._value = value
            End Set
        End Property

        ''' <summary>
        ''' Returning the name makes controls that display objects through ToString show it. A pair
        ''' built with the empty constructor returns Nothing until Name is set.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return _name
        End Function

    End Class

    ''' <summary>
    ''' Same shape as NameBooleanPair but with an Integer value, which starts at 0 when the
    ''' parameterless constructor is used.
    ''' </summary>
    Public Class NameIntegerPair

        Public Sub New(ByVal name As String, ByVal value As Integer)
            Me._name = name
            Me._value = value
        End Sub

        Public Sub New()
            ' EMPTY
        End Sub

        ''' <summary>
        ''' Serialized as an XML attribute, as in NameBooleanPair; Value below becomes a child
        ''' element.
        ''' </summary>
        Private _name As String
        <System.ComponentModel.Category("")>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        <System.Xml.Serialization.XmlAttribute()>
        Public Property Name As String
            Get
                Return Me._name
            End Get
            Set(value As String)
                Me._name = value
            End Set
        End Property

        Private _value As Integer
        <System.ComponentModel.Category("")>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property Value As Integer
            Get
                Return Me._value
            End Get
            Set(value As Integer)
                Me._value = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the name only, so two pairs with the same name and different values display
        ''' identically.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return _name
        End Function

    End Class

End Namespace

#End Region

#Region "TIC Settings Types"

Namespace Types.SettingsClasses

    ''' <summary>
    ''' Saved settings for category list mouse actions and item counts. The XmlInclude entries tell
    ''' XmlSerializer about the Category and CategoryAction types when it builds a serializer for
    ''' this class.
    ''' </summary>
    <Serializable()>
    <System.Xml.Serialization.XmlInclude(GetType(TIC.Main.Plugins.Category.CategoryAction))>
    <System.Xml.Serialization.XmlInclude(GetType(TIC.Main.Plugins.Category))>
    Public Class Categories

        ''' <summary>
        ''' The initializer and the DefaultValue attribute name the same action. XmlSerializer skips
        ''' writing a value equal to DefaultValue, and on load the field keeps its initializer, so
        ''' the two must agree for a saved choice to survive a round trip.
        ''' </summary>
        Private _categoryMouseDoubleClickLeftAction As TIC.Main.Plugins.Category.CategoryAction = TIC.Main.Plugins.Category.CategoryAction.OpenCategoryFolder
        ''' <summary>
        ''' The string form is converted to the enum through its type converter, so it has to match
        ''' a member name exactly.
        ''' </summary>
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(GetType(TIC.Main.Plugins.Category.CategoryAction), "OpenCategoryFolder")>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property CategoryMouseDoubleClickAction As Main.Plugins.Category.CategoryAction
            Get
                Return Me._categoryMouseDoubleClickLeftAction
            End Get
            Set(value As Main.Plugins.Category.CategoryAction)
                Me._categoryMouseDoubleClickLeftAction = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to EditCategory in both the initializer and the DefaultValue attribute, which
        ''' keeps the serializer's omission rule consistent.
        ''' </summary>
        Private _categoryMouseClickMiddleAction As TIC.Main.Plugins.Category.CategoryAction = TIC.Main.Plugins.Category.CategoryAction.EditCategory
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(GetType(TIC.Main.Plugins.Category.CategoryAction), "EditCategory")>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property CategoryMouseClickMiddleAction As Main.Plugins.Category.CategoryAction
            Get
                Return Me._categoryMouseClickMiddleAction
            End Get
            Set(value As Main.Plugins.Category.CategoryAction)
                Me._categoryMouseClickMiddleAction = value
            End Set
        End Property

        ''' <summary>
        ''' Both extra mouse buttons default to None for categories.
        ''' </summary>
        Private _categoryMouseClickXButton1Action As TIC.Main.Plugins.Category.CategoryAction = TIC.Main.Plugins.Category.CategoryAction.None
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(GetType(TIC.Main.Plugins.Category.CategoryAction), "None")>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property CategoryMouseClickXButton1Action As Main.Plugins.Category.CategoryAction
            Get
                Return Me._categoryMouseClickXButton1Action
            End Get
            Set(value As Main.Plugins.Category.CategoryAction)
                Me._categoryMouseClickXButton1Action = value
            End Set
        End Property

        Private _categoryMouseClickXButton2Action As TIC.Main.Plugins.Category.CategoryAction = TIC.Main.Plugins.Category.CategoryAction.None
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(GetType(TIC.Main.Plugins.Category.CategoryAction), "None")>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property CategoryMouseClickXButton2Action As Main.Plugins.Category.CategoryAction
            Get
                Return Me._categoryMouseClickXButton2Action
            End Get
            Set(value As Main.Plugins.Category.CategoryAction)
                Me._categoryMouseClickXButton2Action = value
            End Set
        End Property

        ''' <summary>
        ''' Default True: a True value is left out of the saved XML and restored by this initializer
        ''' on load.
        ''' </summary>
        Private _showItemCounts As Boolean = True
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(True)>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property ShowItemCounts As Boolean
            Get
                Return Me._showItemCounts
            End Get
            Set(value As Boolean)
                Me._showItemCounts = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Saved appearance and behaviour flags for the main window. The XmlInclude for
    ''' ToolStripRenderMode makes the serializer aware of the enum type used by ToolstripRenderMode.
    ''' </summary>
    <Serializable()>
    <System.Xml.Serialization.XmlType("Types.SettingsClasses.Gui")>
    <System.Xml.Serialization.XmlInclude(GetType(System.Windows.Forms.ToolStripRenderMode))>
    Public Class Gui

        ''' <summary>
        ''' Starts True, matching DefaultValue(True), so only a False choice is written out.
        ''' </summary>
        Private _displaySystemTrayIcon As Boolean = True
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(True)>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property DisplaySystemTrayIcon As Boolean
            Get
                Return Me._displaySystemTrayIcon
            End Get
            Set(value As Boolean)
                Me._displaySystemTrayIcon = value
            End Set
        End Property

        ''' <summary>
        ''' Has no initializer, so it starts False, which agrees with DefaultValue(False).
        ''' </summary>
        Private _alwaysOnTop As Boolean
        ''' <summary>
        ''' Gets or sets a value indicating whether the main form should always be on top.
        ''' </summary>
        ''' <value>True or false</value>
        ''' <returns>Boolean</returns>
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(False)>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property AlwaysOnTop As Boolean
            Get
                Return Me._alwaysOnTop
            End Get
            Set(value As Boolean)
                Me._alwaysOnTop = value
            End Set
        End Property

        Private _autoFocusUiElements As Boolean = True
        ''' <summary>
        ''' Gets or sets a value indicating if keyboard focus should jump to items, tags and viewpane when finished loading.
        ''' </summary>
        ''' <value>True or false</value>
        ''' <returns>Boolean</returns>
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(True)>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property AutoFocusUiElements As Boolean
            Get
                Return Me._autoFocusUiElements
            End Get
            Set(value As Boolean)
                Me._autoFocusUiElements = value
            End Set
        End Property

        ''' <summary>
        ''' Its attributes are listed in a different order from its neighbours, which has no effect
        ''' because attributes are unordered metadata.
        ''' </summary>
        Private _closeOnCtrlW As Boolean = True
        <System.ComponentModel.Category("")>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        <System.ComponentModel.DefaultValue(True)>
        Public Property CloseOnCtrlW As Boolean
            Get
                Return Me._closeOnCtrlW
            End Get
            Set(value As Boolean)
                Me._closeOnCtrlW = value
            End Set
        End Property

        ''' <summary>
        ''' The getter and setter use the field without Me., which behaves the same as the other
        ''' properties.
        ''' </summary>
        Private _showViewerOnMainFocus As Boolean
        ''' <summary>
        ''' Gets or sets a value indicating whether to show Viewer form upon Main form activation.
        ''' </summary>
        ''' <value>True or false</value>
        ''' <returns>Boolean</returns>
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(False)>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property ShowViewerOnMainFocus As Boolean
            Get
                Return _showViewerOnMainFocus
            End Get
            Set(value As Boolean)
                _showViewerOnMainFocus = value
            End Set
        End Property

        Private _showCategoriesList As Boolean = True
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(True)>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property ShowCategoriesList As Boolean
            Get
                Return Me._showCategoriesList
            End Get
            Set(value As Boolean)
                Me._showCategoriesList = value
            End Set
        End Property

        ''' <summary>
        ''' Starts False like the other uninitialized Boolean fields here, matching
        ''' DefaultValue(False).
        ''' </summary>
        Private _showBossButton As Boolean
        ''' <summary>
        ''' Gets or sets a value indicating whether to display the Boss UI trigger button.
        ''' </summary>
        ''' <value>True or false</value>
        ''' <returns>Boolean</returns>
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(False)>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property ShowBossButton As Boolean
            Get
                Return Me._showBossButton
            End Get
            Set(value As Boolean)
                Me._showBossButton = value
            End Set
        End Property

        ''' <summary>
        ''' Starts True, while ShowBossButton above starts False; each initializer matches its own
        ''' DefaultValue.
        ''' </summary>
        Private _showHideButton As Boolean = True
        ''' <summary>
        ''' Gets or sets a value indicating whether to display the Hide Boss Button Sidekick.
        ''' </summary>
        ''' <value>True or false</value>
        ''' <returns>Boolean</returns>
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(True)>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property ShowHideButton As Boolean
            Get
                Return Me._showHideButton
            End Get
            Set(value As Boolean)
                Me._showHideButton = value
            End Set
        End Property

        ''' <summary>
        ''' Default True, so a saved file that lacks this element loads with the setting on.
        ''' </summary>
        Private _autoDownloadUponSubCategorySelection As Boolean = True
        ''' <summary>
        ''' Gets or sets a value indicating whether to immediately download when selecting a category in the dropdown list, or requring a button to be pushed.
        ''' </summary>
        ''' <value>True or false</value>
        ''' <returns>Boolean</returns>
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(True)>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property AutoDownloadUponSubCategorySelection As Boolean
            Get
                Return Me._autoDownloadUponSubCategorySelection
            End Get
            Set(value As Boolean)
                Me._autoDownloadUponSubCategorySelection = value
            End Set
        End Property

        Private _hidePremiumPackLink As Boolean
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(False)>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property HidePremiumPackLink As Boolean
            Get
                Return Me._hidePremiumPackLink
            End Get
            Set(value As Boolean)
                Me._hidePremiumPackLink = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to Professional; the DefaultValue string is converted to the enum by member
        ''' name.
        ''' </summary>
        Private _toolstripRenderMode As System.Windows.Forms.ToolStripRenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        ''' <summary>
        ''' Gets or sets a value indicating the rendering style of the toolstrip.
        ''' </summary>
        ''' <value>Professional or System</value>
        ''' <returns>Windows.Forms.ToolStripRenderMode</returns>
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(GetType(System.Windows.Forms.ToolStripRenderMode), "Professional")>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property ToolstripRenderMode As System.Windows.Forms.ToolStripRenderMode
            Get
                Return Me._toolstripRenderMode
            End Get
            Set(value As System.Windows.Forms.ToolStripRenderMode)
                Me._toolstripRenderMode = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as Nothing, and DefaultValue(GetType(String), Nothing) declares that as the
        ''' default, so absent news text is not written out.
        ''' </summary>
        Private _latestNews As String
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(GetType(String), Nothing)>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property LatestNews As String
            Get
                Return Me._latestNews
            End Get
            Set(value As String)
                Me._latestNews = value
            End Set
        End Property

        ''' <summary>
        ''' Starts True, so with no stored news nothing is flagged as unread.
        ''' </summary>
        Private _latestNewsHasBeenRead As Boolean = True
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(True)>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property LatestNewsHasBeenRead As Boolean
            Get
                Return Me._latestNewsHasBeenRead
            End Get
            Set(value As Boolean)
                Me._latestNewsHasBeenRead = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Item list settings. The XmlInclude makes the serializer aware of the ItemAction enum used by
    ''' the four mouse action properties.
    ''' </summary>
    <Serializable()>
    <System.Xml.Serialization.XmlInclude(GetType(TIC.Main.Plugins.Item.ItemAction))>
    Public Class Items

        ''' <summary>
        ''' View is the WinForms ListView display mode, and Tile is the default in both the
        ''' initializer and the DefaultValue attribute.
        ''' </summary>
        Private _viewMode As System.Windows.Forms.View = System.Windows.Forms.View.Tile
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(GetType(System.Windows.Forms.View), "Tile")>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property ViewMode As System.Windows.Forms.View
            Get
                Return Me._viewMode
            End Get
            Set(value As System.Windows.Forms.View)
                Me._viewMode = value
            End Set
        End Property

        Private _groupByFormat As Boolean = True
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(True)>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property GroupByFormat As Boolean
            Get
                Return Me._groupByFormat
            End Get
            Set(value As Boolean)
                Me._groupByFormat = value
            End Set
        End Property

        Private _showTooltips As Boolean = True
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(True)>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property ShowTooltips As Boolean
            Get
                Return Me._showTooltips
            End Get
            Set(value As Boolean)
                Me._showTooltips = value
            End Set
        End Property

        Private _playSoundOnDownload As Boolean
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(False)>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property PlaySoundOnDownload As Boolean
            Get
                Return Me._playSoundOnDownload
            End Get
            Set(value As Boolean)
                Me._playSoundOnDownload = value
            End Set
        End Property

        ''' <summary>
        ''' The four mouse buttons default to Preview, DownloadToCategory, OpenInBrowser and None,
        ''' and each DefaultValue string repeats its initializer.
        ''' </summary>
        Private _itemMouseClickLeftAction As TIC.Main.Plugins.Item.ItemAction = TIC.Main.Plugins.Item.ItemAction.Preview
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(GetType(TIC.Main.Plugins.Item.ItemAction), "Preview")>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property ItemMouseClickLeftAction As Main.Plugins.Item.ItemAction
            Get
                Return Me._itemMouseClickLeftAction
            End Get
            Set(value As Main.Plugins.Item.ItemAction)
                Me._itemMouseClickLeftAction = value
            End Set
        End Property

        Private _itemMouseClickMiddleAction As TIC.Main.Plugins.Item.ItemAction = TIC.Main.Plugins.Item.ItemAction.DownloadToCategory
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(GetType(TIC.Main.Plugins.Item.ItemAction), "DownloadToCategory")>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property ItemMouseClickMiddleAction As Main.Plugins.Item.ItemAction
            Get
                Return Me._itemMouseClickMiddleAction
            End Get
            Set(value As Main.Plugins.Item.ItemAction)
                Me._itemMouseClickMiddleAction = value
            End Set
        End Property

        Private _itemMouseClickXButton1Action As TIC.Main.Plugins.Item.ItemAction = TIC.Main.Plugins.Item.ItemAction.OpenInBrowser
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(GetType(TIC.Main.Plugins.Item.ItemAction), "OpenInBrowser")>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property ItemMouseClickXButton1Action As Main.Plugins.Item.ItemAction
            Get
                Return Me._itemMouseClickXButton1Action
            End Get
            Set(value As Main.Plugins.Item.ItemAction)
                Me._itemMouseClickXButton1Action = value
            End Set
        End Property

        Private _itemMouseClickXButton2Action As TIC.Main.Plugins.Item.ItemAction = TIC.Main.Plugins.Item.ItemAction.None
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(GetType(TIC.Main.Plugins.Item.ItemAction), "None")>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property ItemMouseClickXButton2Action As Main.Plugins.Item.ItemAction
            Get
                Return Me._itemMouseClickXButton2Action
            End Get
            Set(value As Main.Plugins.Item.ItemAction)
                Me._itemMouseClickXButton2Action = value
            End Set
        End Property

        ''' <summary>
        ''' Size is a structure, so the getter returns a copy. A changed Width on that copy is not
        ''' stored, so the whole Size has to be assigned through the setter.
        ''' </summary>
        Private _itemListThumbnailSize As System.Drawing.Size = New System.Drawing.Size(100, 100)
        ''' <summary>
        ''' Size's type converter parses the string "100,100" into a width of 100 and a height of
        ''' 100.
        ''' </summary>
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(GetType(System.Drawing.Size), "100,100")>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property ItemListThumbnailSize As System.Drawing.Size
            Get
                Return Me._itemListThumbnailSize
            End Get
            Set(value As System.Drawing.Size)
                Me._itemListThumbnailSize = value
            End Set
        End Property

        ''' <summary>
        ''' Depth32Bit is a WinForms ColorDepth value, the type ImageList uses for its images.
        ''' </summary>
        Private _itemListThumbnailDepth As System.Windows.Forms.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(GetType(System.Windows.Forms.ColorDepth), "Depth32Bit")>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property ItemListThumbnailDepth As System.Windows.Forms.ColorDepth
            Get
                Return Me._itemListThumbnailDepth
            End Get
            Set(value As System.Windows.Forms.ColorDepth)
                Me._itemListThumbnailDepth = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to 106 by 106, which is 6 pixels wider and taller than the default thumbnail
        ''' size above.
        ''' </summary>
        Private _itemListTileSize As System.Drawing.Size = New System.Drawing.Size(106, 106)
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(GetType(System.Drawing.Size), "106,106")>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property ItemListTileSize As System.Drawing.Size
            Get
                Return Me._itemListTileSize
            End Get
            Set(value As System.Drawing.Size)
                Me._itemListTileSize = value
            End Set
        End Property

        Private _itemListDrawBorder As Boolean = True
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(True)>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property ItemListDrawBorder As Boolean
            Get
                Return Me._itemListDrawBorder
            End Get
            Set(value As Boolean)
                Me._itemListDrawBorder = value
            End Set
        End Property

        ''' <summary>
        ''' Starts True, matching the attribute, so only a False choice appears in saved XML.
        ''' </summary>
        Private _itemListDisplayFileFormatOverlay As Boolean = True
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(True)>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property ItemListDisplayFileFormatOverlay As Boolean
            Get
                Return Me._itemListDisplayFileFormatOverlay
            End Get
            Set(value As Boolean)
                Me._itemListDisplayFileFormatOverlay = value
            End Set
        End Property

        ''' <summary>
        ''' The initializer and DefaultValue give the same text, so the setting is left out of saved
        ''' XML until it is changed to something else.
        ''' </summary>
        Private _webmViewer As String = ""
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue("")>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property WebmViewer As String
            Get
                Return Me._webmViewer
            End Get
            Set(value As String)
                Me._webmViewer = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Saved notification state, holding a single flag.
    ''' </summary>
    <Serializable()>
    Public Class Notifications

        ''' <summary>
        ''' Starts False, matching DefaultValue(False), so only a True value is written to the saved
        ''' XML.
        ''' </summary>
        Private _firstTimeUpdateCheck As Boolean
        <System.ComponentModel.Category("")>
        <System.ComponentModel.DefaultValue(False)>
        <System.ComponentModel.Description("")>
        <System.ComponentModel.Browsable(True)>
        Public Property FirstTimeUpdateCheck As Boolean
            Get
                Return Me._firstTimeUpdateCheck
            End Get
            Set(value As Boolean)
                Me._firstTimeUpdateCheck = value
            End Set
        End Property

    End Class

End Namespace

#End Region
