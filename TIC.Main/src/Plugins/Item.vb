Namespace Plugins

    ''' <summary>
    ''' One image offered by a service: its thumbnail and full addresses, and what the host has
    ''' downloaded for it. Two items are equal when both addresses match, so the download queue and
    ''' the services' duplicate checks see the same picture once.
    ''' </summary>
    Public Class Item

        Public Enum ItemAction
            None = 0
            Preview
            DownloadToCategory
            OpenInBrowser
        End Enum

        Public Enum ItemsListTypeFlag
            Normal = 0
            Custom
        End Enum

        Public Sub New()
        End Sub

        ''' <summary>
        ''' ownerPluginGuid is the Guid of the service that built the item.
        ''' </summary>
        Public Sub New(thumbUrl As String, fullUrl As String, ownerPluginGuid As String)
            Me.ThumbUrl = thumbUrl
            Me.FullUrl = fullUrl
            Me.OwnerPluginGuid = ownerPluginGuid
        End Sub

        Public Property ThumbUrl As String
        Public Property FullUrl As String
        Public Property OwnerPluginGuid As String
        Public Property ThumbnailImage As Image
        Public Property FullImage As Image
        Public Property DownloadFullImage As Boolean
        Public Property DownloadCategory As Category
        Public Property LocalFileName As String
        Public Property ItemText As String
        Public Property ItemGroup As String
        Public Property ItemsListType As ItemsListTypeFlag = ItemsListTypeFlag.Normal
        Public Property ProcessedViaServiceGetItem As Boolean

        Public Sub OpenFullUrlInBrowser()
            VellaZa.Suite.FileSystem.Shell.LaunchBrowser(FullUrl)
        End Sub

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim other = TryCast(obj, Item)
            If other Is Nothing Then Return False
            Return String.Equals(ThumbUrl, other.ThumbUrl) AndAlso String.Equals(FullUrl, other.FullUrl)
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return If(ThumbUrl, "").GetHashCode() Xor If(FullUrl, "").GetHashCode()
        End Function

    End Class

End Namespace
