Namespace Plugins

    ''' <summary>
    ''' What a pack reports about itself (IPack.Information). It has PluginInformation's shape:
    ''' Name, Guid, Logo16, IsPremium and PremiumPack are the pack-level members.
    ''' </summary>
    Public Class PackInformation
        Inherits PluginInformation

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(name As String, logo As Image, guid As String, rating As Rating, serviceUrl As String, authorName As String, authorEmail As String, authorWebsite As String)
            MyBase.New(name, logo, guid, rating, serviceUrl, authorName, authorEmail, authorWebsite)
        End Sub

    End Class

End Namespace
