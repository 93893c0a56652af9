' Holds the downloaded update feed: news text, a notice with its link, and the update items, which
' start as an empty list.
Imports System.Xml.Serialization

Namespace Updates

<Serializable()> <XmlInclude(GetType(List(Of UpdateItem)))>
Public Class UpdateInformation

#Region "Public Properties"

	Public Property News As String
	Public Property Notice As String
	Public Property NoticeUrl As String
	Public Property Items As List(Of UpdateItem)

#End Region

	Public Sub New()
		Me.Items = New List(Of UpdateItem)
	End Sub

End Class


End Namespace
