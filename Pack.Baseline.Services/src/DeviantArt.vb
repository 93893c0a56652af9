' Scrapes image addresses from a deviantART page and hands them to the host as items, with a menu
' that chooses which page gets scraped. Initialize builds the menu items and wires each one to
' ctxContext_ItemSelected. That handler writes the chosen item's Tag into the shared
' CurrentLocation, which the next Backend_GetItems call loads. Backend_GetItems pulls every img
' src from the page, drops those that IsIgnoredItem matches against IgnoreList, and wraps the rest
' in Item objects. Dispose unhooks the same handler and clears the menu, so it expects Initialize
' to have run first.
Option Explicit On
Option Strict On
Option Infer Off

Imports HtmlAgilityPack
Imports TIC.Main.Plugins
Imports TIC.Main.Types
Imports TicHelper = Pack.Baseline.Services.IPack.TicSystem

Public Class DeviantArt
	Implements IService

	Private _serviceInformation As ServiceInformation

	Private _supportedFeatures As ServiceFeatures

	Private _serviceOptions As List(Of ToolStripItem)

	''' <summary>
	''' Every img src is checked against these fragments through TicHelper.Utility.IsIgnoredItem,
	''' and a src it flags is not turned into an item.
	''' </summary>
	Private Shared Property IgnoreList() As String() = {
		"logo.png", "footer_", "radmad", "radright", "daloves",
		"random_deviant", "avatars/", "quantserve", "scorecardresearch",
		"null", "premmbr", "deviantwear", "heart.gif", "top.png",
		"bulletyellow.gif"
	}

	''' <summary>
	''' This is shared, so every instance of the class reads and writes the same page address. It
	''' starts equal to the Tag of the "Most Recent" menu item, which Initialize marks as checked,
	''' so the menu and the loaded page agree before any click.
	''' </summary>
	Private Shared Property CurrentLocation() As String = "http://www.deviantart.com/"

	Public Sub New()
		_serviceInformation = New ServiceInformation("deviantART",
													 My.Resources.ServiceLogo_DeviantArt,
													 "E7DD5EBA-1621-4A04-8D8C-D1245882F92B",
													 Rating.Lewd,
													 "http://www.deviantart.com/",
													 "Sam Writer",
													 "tic@plugin-author.example",
													 "http://www.plugin-author.example/")
		_serviceInformation.ServiceWebsite = "http://www.deviantart.com/"
		_supportedFeatures = New ServiceFeatures(True, False, False)
	End Sub

	Public Function Information() As ServiceInformation Implements IService.Information
		Return _serviceInformation
	End Function

	Public Function SupportedFeatures() As ServiceFeatures Implements IService.SupportedFeatures
		Return _supportedFeatures
	End Function

	Public Function Options() As List(Of ToolStripItem) Implements IService.Options
		Return _serviceOptions
	End Function

	Public Function Settings() As PluginSettings Implements IService.Settings
		Return Nothing
	End Function


	''' <summary>
	''' Each menu item keeps its page address in Tag, and all items share one click handler, which
	''' reads that Tag back; a new category needs only a Tag holding its address.
	''' </summary>
	Public Sub Initialize(hostSystem As TicSystem, ticSettings As Settings) Implements IService.Initialize
		_serviceOptions = New List(Of ToolStripItem)
		' In ToolStrip text a doubled ampersand is shown as a single literal ampersand instead of
		' marking a mnemonic key.
		_serviceOptions.AddRange(New ToolStripItem() {New ToolStripMenuItem("Most Recent", Nothing, AddressOf ctxContext_ItemSelected) With {.Tag = "http://www.deviantart.com/", .Checked = True},
													New ToolStripSeparator(),
													New ToolStripMenuItem("Anthro", My.Resources.horse, AddressOf ctxContext_ItemSelected) With {.Tag = "http://browse.deviantart.com/anthro/"},
													New ToolStripMenuItem("Digital Art", Nothing, AddressOf ctxContext_ItemSelected) With {.Tag = "http://browse.deviantart.com/digitalart/"},
													New ToolStripMenuItem("Photography", My.Resources.camera2, AddressOf ctxContext_ItemSelected) With {.Tag = "http://browse.deviantart.com/photography/"},
													New ToolStripMenuItem("Traditional Arts", Nothing, AddressOf ctxContext_ItemSelected) With {.Tag = "http://browse.deviantart.com/traditional/"},
													New ToolStripMenuItem("Artisan Crafts", Nothing, AddressOf ctxContext_ItemSelected) With {.Tag = "http://browse.deviantart.com/artisan/"},
													New ToolStripMenuItem("Game Development Art", My.Resources.joypad, AddressOf ctxContext_ItemSelected) With {.Tag = "http://browse.deviantart.com/gameart/"},
													New ToolStripMenuItem("Designs && Interfaces", My.Resources.desktop, AddressOf ctxContext_ItemSelected) With {.Tag = "http://browse.deviantart.com/designs/"},
													New ToolStripMenuItem("Cartoons && Comics", Nothing, AddressOf ctxContext_ItemSelected) With {.Tag = "http://browse.deviantart.com/cartoons/"},
													New ToolStripMenuItem("Customisation", Nothing, AddressOf ctxContext_ItemSelected) With {.Tag = "http://browse.deviantart.com/customization/"},
													New ToolStripMenuItem("Fractal Art", Nothing, AddressOf ctxContext_ItemSelected) With {.Tag = "http://browse.deviantart.com/fractals/"},
													New ToolStripMenuItem("Film && Animation", My.Resources.film, AddressOf ctxContext_ItemSelected) With {.Tag = "http://browse.deviantart.com/film/"},
													New ToolStripMenuItem("Manga && Anime", Nothing, AddressOf ctxContext_ItemSelected) With {.Tag = "http://browse.deviantart.com/manga/"},
													New ToolStripMenuItem("Resources && Stock Images", My.Resources.photo_landscape2, AddressOf ctxContext_ItemSelected) With {.Tag = "http://browse.deviantart.com/resources/"},
													New ToolStripMenuItem("Fan Art", Nothing, AddressOf ctxContext_ItemSelected) With {.Tag = "http://browse.deviantart.com/fanart/"},
													New ToolStripMenuItem("Scraps", Nothing, AddressOf ctxContext_ItemSelected) With {.Tag = "http://browse.deviantart.com/scraps/"},
													New ToolStripMenuItem("Contests", Nothing, AddressOf ctxContext_ItemSelected) With {.Tag = "http://browse.deviantart.com/contests/"},
													New ToolStripMenuItem("deviantArt Related", Nothing, AddressOf ctxContext_ItemSelected) With {.Tag = "http://browse.deviantart.com/darelated/"}})
	End Sub

	Public Sub Dispose() Implements IService.Dispose
		' The same AddressOf target is used as in Initialize, so RemoveHandler matches the
		' delegate that was added. The separator is skipped because it has no handler.
		For Each objTmp As ToolStripItem In _serviceOptions
			If TypeOf objTmp Is ToolStripMenuItem Then RemoveHandler objTmp.Click, AddressOf ctxContext_ItemSelected
		Next

		_serviceOptions.Clear()
		_serviceInformation.Dispose()
	End Sub

	Public Function GetItem(item As Item) As Item Implements IService.GetItem
		Return Nothing
	End Function

	Public Function GetItems() As List(Of Item) Implements IService.GetItems
		Return Backend_GetItems()
	End Function

	''' <summary>
	''' A failure to load the page returns Nothing after a message box is shown, while a page with
	''' no usable images returns an empty list, so callers can tell the two cases apart.
	''' </summary>
	Friend Function Backend_GetItems() As List(Of Item)
		Dim web As New HtmlWeb
		web.UseCookies = True
		Dim doc As HtmlDocument
		Try
			' The page comes from CurrentLocation at call time, so a menu click changes only the
			' page loaded by the next call.
			doc = web.Load(CurrentLocation)

		Catch ex As Exception
			MessageBox.Show("There was a problem contacting the " & _serviceInformation.Name & " server." & vbCrLf & vbTab & ex.Message,
						"Error",
						MessageBoxButtons.OK,
						MessageBoxIcon.Error)
			Return Nothing
		End Try

		Dim _Items As New List(Of Item)

		' HtmlAgilityPack's SelectNodes returns Nothing rather than an empty collection when no
		' node matches, hence the check below.
		Dim ImgNodes As HtmlNodeCollection = doc.DocumentNode.SelectNodes("//img")
		If ImgNodes Is Nothing Then Return _Items

		For Each NodeImg As HtmlNode In ImgNodes
			Dim AttrImgSrc As HtmlAttribute = NodeImg.Attributes("src")
			' An img with no src attribute is skipped without any record.
			If AttrImgSrc Is Nothing Then
				' prob need some better logging here.....
			Else
				If TicHelper.Utility.IsIgnoredItem(AttrImgSrc.Value, IgnoreList) Then
					' ignore
				Else
					' The first value is the src as found, and the second has every "150/"
					' removed, e.g. ".../150/a/b.jpg" becomes ".../a/b.jpg". The service Guid ties
					' each item back to this service.
					_Items.Add(New Item(AttrImgSrc.Value, AttrImgSrc.Value.Replace("150/", ""), _serviceInformation.Guid))
				End If
			End If
		Next

		Return _Items
	End Function

	''' <summary>
	''' Runs for any of the menu items. The sender must be a ToolStripMenuItem, because it is cast
	''' without a check.
	''' </summary>
	Friend Sub ctxContext_ItemSelected(ByVal sender As Object, e As EventArgs)
		UncheckMenuItems(CType(sender, ToolStripMenuItem))
		' Tag is set to a string in Initialize, so CStr just returns that address.
		CurrentLocation = CStr(CType(sender, ToolStripMenuItem).Tag)
		TicHelper.Gui.Status("The active sub-service is now " & CType(sender, ToolStripMenuItem).Text & ".")
	End Sub

	''' <summary>
	''' Makes the menu behave like a radio group: the clicked item is checked and every other menu
	''' item is unchecked, and the separator is passed over by the type test.
	''' </summary>
	Private Sub UncheckMenuItems(ByVal selectedItem As ToolStripItem)
		For Each objTmp As ToolStripItem In _serviceOptions
			If TypeOf objTmp Is ToolStripMenuItem Then DirectCast(objTmp, ToolStripMenuItem).Checked = (objTmp Is selectedItem)
		Next
	End Sub

End Class
