' Describes a service for display and lookup, with the same fields as PluginInformation except the
' premium ones, plus an author record it owns. Disposing drops the logos, disposes the author and
' clears the strings, once only.
Namespace Plugins

    Public Class ServiceInformation
        Implements IDisposable

        Public Sub New()
            Me.Author = New PluginInformationAuthor()
        End Sub

        ''' <summary>
        ''' The single logo argument fills Logo16 only; Logo32 stays Nothing and Type and ItemsType
        ''' keep their defaults.
        ''' </summary>
        Public Sub New(name As String, logo As Image, guid As String, rating As Rating, serviceUrl As String, authorName As String, authorEmail As String, authorWebsite As String)
            Me.Name = name
            Me.Logo16 = logo
            Me.Guid = guid
            Me.Rating = rating
            Me.ServiceUrl = serviceUrl

            ' This constructor does not chain to New(), so Author is Nothing here and the check
            ' always creates the record filled below.
            If Author Is Nothing Then Author = New PluginInformationAuthor
            With Author
                .Name = authorName
                .Email = authorEmail
                .Website = authorWebsite
            End With
        End Sub

        Public Property Name As String
        Public Property Guid As String
        Public Property Logo16 As Image
        Public Property Logo32 As Image
        Public Property Type As PluginType = PluginType.Service
        Public Property Rating As Rating = Rating.NA
        Public Property ItemsType As Item.ItemsListTypeFlag = Item.ItemsListTypeFlag.Normal
        Public Property ServiceWebsite As String
        Public Property ServiceUrl As String
        Public Property Author As PluginInformationAuthor

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not disposedValue Then

                ' Only the managed path drops the logos and disposes the author; the strings below
                ' are cleared on either path.
                If disposing Then
                    Logo16 = Nothing
                    Logo32 = Nothing

                    If Author IsNot Nothing Then
                        Author.Dispose()
                    End If
                End If

                ' Name and Guid are cleared through backing fields, the rest through setters, with
                ' the same effect for auto-properties.
                _Name = Nothing
                _Guid = Nothing
                ServiceWebsite = Nothing
                ServiceUrl = Nothing
            End If
            disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Namespace
