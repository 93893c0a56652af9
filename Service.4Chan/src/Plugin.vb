' Registers the board-scraping service with the host. Initialize builds the board menu and stores
' the host system and settings in shared fields, which Core later reads to report status and to
' update menu checks. The host then queries Information, SupportedFeatures and Options, and calls
' GetItems, which hands off to Core's scraping of whichever board is currently checked. Dispose
' detaches the click handlers and empties the shared menu list, so Initialize must run before any
' menu click reaches Core.
Imports TIC.Main.Plugins
Imports TIC.Main
Imports System.Windows.Forms

Public Class Plugin : Implements IPlugin

    ''' <summary>
    ''' Shared so that Core can walk these same items when moving the check mark; it stays Nothing
    ''' until Initialize runs.
    ''' </summary>
    Public Shared _options As List(Of ToolStripItem)

    ''' <summary>
    ''' Built once and returned unchanged by every Information call; ServiceWebsite is filled in
    ''' through the object initializer after construction.
    ''' </summary>
    Public Shared _pluginInfo As New PluginInformation("4Chan", My.Resources.ServiceLogo, "78F5BE87-93B0-4C1D-A6F4-7AC1262E62F9", TIC.Main.Plugins.Rating.Eight, "http://boards.4chan.org/s/", "Sam Sample", "tic@maker.example", "http://www.maker.example/") With _
    {
        .ServiceWebsite = "http://boards.4chan.org/"
    }

    ''' <summary>
    ''' Core reaches the host GUI through this field to post the board-change message, so a menu
    ''' click before Initialize would find it unset.
    ''' </summary>
    Public Shared _ticSystem As TicSystem
    Public Shared _ticSettings As TIC.Main.Types.Settings
    Public Shared _supportedFeatures As New PluginFeatures(True, False, False)

    ''' <summary>
    ''' Creates a fresh list on each call, so a second Initialize replaces the menu rather than
    ''' appending duplicate items to it.
    ''' </summary>
    Public Sub Initialize(system As TicSystem, settings As TIC.Main.Types.Settings) Implements IPlugin.Initialize
        _options = New List(Of ToolStripItem)

        ' Each item's Tag carries the board page URL that Core switches to, and the first item is
        ' pre-checked to match Core's starting location. A doubled ampersand shows one literal
        ' ampersand in the menu text instead of marking a mnemonic key.
        _options.AddRange(New ToolStripItem() _
            {
                New ToolStripMenuItem("Anime && Manga", Nothing, New EventHandler(AddressOf Core.ctxContext_ItemSelected)) With {.Tag = "http://boards.4chan.org/a/", .Checked = True},
                New ToolStripMenuItem("Anime Wallpapers", Nothing, New EventHandler(AddressOf Core.ctxContext_ItemSelected)) With {.Tag = "http://boards.4chan.org/w/"},
                New ToolStripMenuItem("Artwork", Nothing, New EventHandler(AddressOf Core.ctxContext_ItemSelected)) With {.Tag = "http://boards.4chan.org/ic/"},
                New ToolStripMenuItem("Comics && Cartoons", Nothing, New EventHandler(AddressOf Core.ctxContext_ItemSelected)) With {.Tag = "http://boards.4chan.org/co/"},
                New ToolStripMenuItem("Cosplay", Nothing, New EventHandler(AddressOf Core.ctxContext_ItemSelected)) With {.Tag = "http://boards.4chan.org/cgl/"},
                New ToolStripMenuItem("Food && Cooking", My.Resources.lemon, New EventHandler(AddressOf Core.ctxContext_ItemSelected)) With {.Tag = "http://boards.4chan.org/ck/"},
                New ToolStripMenuItem("International", My.Resources.flag_generic, New EventHandler(AddressOf Core.ctxContext_ItemSelected)) With {.Tag = "http://boards.4chan.org/int/"},
                New ToolStripMenuItem("Mecha", Nothing, New EventHandler(AddressOf Core.ctxContext_ItemSelected)) With {.Tag = "http://boards.4chan.org/m/"},
                New ToolStripMenuItem("Music", My.Resources.music_yellow, New EventHandler(AddressOf Core.ctxContext_ItemSelected)) With {.Tag = "http://boards.4chan.org/mu/"},
                New ToolStripMenuItem("Otaku Culture", Nothing, New EventHandler(AddressOf Core.ctxContext_ItemSelected)) With {.Tag = "http://boards.4chan.org/jp/"},
                New ToolStripMenuItem("Photography", My.Resources.camera2, New EventHandler(AddressOf Core.ctxContext_ItemSelected)) With {.Tag = "http://boards.4chan.org/p/"},
                New ToolStripMenuItem("Sports", My.Resources.soccer_ball, New EventHandler(AddressOf Core.ctxContext_ItemSelected)) With {.Tag = "http://boards.4chan.org/sp/"},
                New ToolStripMenuItem("Technology", Nothing, New EventHandler(AddressOf Core.ctxContext_ItemSelected)) With {.Tag = "http://boards.4chan.org/g/"},
                New ToolStripMenuItem("Television && Film", My.Resources.plasma_tv, New EventHandler(AddressOf Core.ctxContext_ItemSelected)) With {.Tag = "http://boards.4chan.org/tv/"},
                New ToolStripMenuItem("Video Games", My.Resources.joypad, New EventHandler(AddressOf Core.ctxContext_ItemSelected)) With {.Tag = "http://boards.4chan.org/v/"},
                New ToolStripMenuItem("Wallpaper/General", Nothing, New EventHandler(AddressOf Core.ctxContext_ItemSelected)) With {.Tag = "http://boards.4chan.org/wg/"},
                New ToolStripMenuItem("Weapons", My.Resources.gun, New EventHandler(AddressOf Core.ctxContext_ItemSelected)) With {.Tag = "http://boards.4chan.org/k/"}
            })

            _ticSystem = system
            _ticSettings = settings
    End Sub

    Public Sub Dispose() Implements IPlugin.Dispose
        ' Guards against Dispose being called before Initialize, when the list was never created.
        If _options Is Nothing Then Return

        For Each menuItem As ToolStripItem In _options
            If TypeOf menuItem Is ToolStripMenuItem Then
                ' Detaches the handler that the menu item constructor attached, so discarded items
                ' no longer call into Core.
                RemoveHandler menuItem.Click, AddressOf Core.ctxContext_ItemSelected
            End If
        Next

        ' Options hands out this same list object, so clearing it also empties any reference the
        ' host kept and what Core iterates.
        _options.Clear()
    End Sub

    Public Function Information() As PluginInformation Implements IPlugin.Information
        Return _pluginInfo
    End Function

    Public Function SupportedFeatures() As PluginFeatures Implements IPlugin.SupportedFeatures
        Return _supportedFeatures
    End Function

    ''' <summary>
    ''' Returns the live shared list, not a copy.
    ''' </summary>
    Public Function Options() As List(Of ToolStripItem) Implements IPlugin.Options
        Return _options
    End Function

    Public Function Settings() As PluginSettings Implements IPlugin.Settings
        Return Nothing
    End Function

    ''' <summary>
    ''' Every call fetches the page afresh from the currently checked board, so the result reflects
    ''' the latest menu selection.
    ''' </summary>
    Public Function GetItems() As List(Of Item) Implements IPlugin.GetItems
        Return Core.GetItems
    End Function

    Public Function GetItem(item As Item) As Item Implements IPlugin.GetItem
        Return Nothing
    End Function

End Class
