' Collects image addresses from the fixed Flickr page named as the service URL and returns them to
' the host as items. Backend_GetItems loads that page, reads each img element's data-defer-src
' attribute, drops addresses that IsIgnoredItem matches against IgnoreList, and builds an Item for
' each remaining address. This class offers no sub-page menu, so every call scrapes the same
' address.
Option Explicit On
Option Strict On
Option Infer Off

Imports HtmlAgilityPack
Imports TIC.Main.Plugins
Imports TIC.Main.Types
Imports TicHelper = Pack.Baseline.Services.IPack.TicSystem

Public Class Flickr
	Implements IService

#Region "Internal Type"

#End Region

	Private _serviceInformation As ServiceInformation

	Private _supportedFeatures As ServiceFeatures

	Private _serviceOptions As List(Of ToolStripItem)

	''' <summary>
	''' Each data-defer-src value is checked against these fragments through
	''' TicHelper.Utility.IsIgnoredItem.
	''' </summary>
	Private Shared IgnoreList() As String = {"spaceball.gif"}

	Public Sub New()
		_serviceInformation = New ServiceInformation("Flickr",
													 My.Resources.ServiceLogo_Flickr,
													 "DA500557-B61B-4660-BCC8-FF2D59D94C3F",
													 Rating.Safe,
													 "http://www.flickr.com/explore",
													 "Sam Writer",
													 "tic@plugin-author.example",
													 "http://www.plugin-author.example/")
		_serviceInformation.ServiceWebsite = "http://www.flickr.com/"
		_supportedFeatures = New ServiceFeatures(True, False,False)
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

	Public Sub Initialize(hostSystem As TicSystem, ticSettings As Settings) Implements IService.Initialize
	End Sub

	Public Sub Dispose() Implements IService.Dispose
	End Sub

	Public Function GetItem(item As Item) As Item Implements IService.GetItem
		Return Nothing
	End Function

	Public Function GetItems() As List(Of Item) Implements IService.GetItems
		Return Backend_GetItems()
	End Function

	Friend Function Backend_GetItems() As List(Of Item)
		Dim web As New HtmlWeb
		web.UseCookies = True
		Dim doc As HtmlDocument
		Try
			' The address is read from the information object built in the constructor, so it does
			' not change between calls.
			doc = web.Load(_serviceInformation.ServiceUrl)

		Catch ex As Exception
			' On a load failure the user sees the exception message and the method returns
			' Nothing, unlike the empty list returned when the page holds no images.
			MessageBox.Show("There was a problem contacting the " & _serviceInformation.Name & " server." & vbCrLf & vbTab & ex.Message,
						"Error",
						MessageBoxButtons.OK,
						MessageBoxIcon.Error)
			Return Nothing
		End Try

		Dim _Items As New List(Of Item)

		Dim ImgNodes As HtmlNodeCollection = doc.DocumentNode.SelectNodes("//img")
		If ImgNodes Is Nothing OrElse ImgNodes.Count <= 0 Then
			' Nothing to do.
		Else
			For Each nodeImg As HtmlNode In ImgNodes
				' The address is taken from data-defer-src, not src, so an img that only has a
				' plain src is skipped.
				Dim AttrImgSrc As HtmlAttribute = nodeImg.Attributes("data-defer-src")
				If AttrImgSrc Is Nothing OrElse TicHelper.Utility.IsIgnoredItem(AttrImgSrc.Value, IgnoreList) Then
					' Ignore
				Else
					' The second value replaces every ".jpg" in the address with "_b.jpg", e.g.
					' ".../123_abc.jpg" becomes ".../123_abc_b.jpg". Any other extension passes
					' through unchanged.
					_Items.Add(New Item(AttrImgSrc.Value, AttrImgSrc.Value.Replace(".jpg", "_b.jpg"), _serviceInformation.Guid))
				End If
			Next
		End If
		Return _Items
	End Function

End Class
