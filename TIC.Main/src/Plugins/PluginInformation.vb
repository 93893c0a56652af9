' Describes a plugin for display and lookup: its name, identifier, logos, type, rating, premium
' status, service addresses and an author record. Each PluginInformation owns its
' PluginInformationAuthor and disposes it along with itself, so one author object should not be
' shared between descriptions. Disposal here only drops or clears references: logos are set to
' Nothing rather than disposed, and strings are emptied to Nothing.
Namespace Plugins

    Public Class PluginInformation
        Implements IDisposable

        Public Sub New()
            Me.Author = New PluginInformationAuthor()
        End Sub

        ''' <summary>
        ''' The single logo argument fills Logo16 only, so Logo32 stays Nothing; Type, ItemsType and
        ''' IsPremium keep their declared defaults.
        ''' </summary>
        Public Sub New(name As String, logo As Image, guid As String, rating As Rating, serviceUrl As String, authorName As String, authorEmail As String, authorWebsite As String)
            Me.Name = name
            Me.Logo16 = logo
            Me.Guid = guid
            Me.Rating = rating
            Me.ServiceUrl = serviceUrl

            ' This constructor does not chain to New(), so Author is still Nothing here and the
            ' check always creates the record that the With block fills.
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
        Public Property IsPremium As Boolean
        Public Property PremiumPack As String
        Public Property ServiceWebsite As String
        Public Property ServiceUrl As String
        Public Property Author As PluginInformationAuthor

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' A second call skips all clearing because disposedValue is already True from the
            ' first.
            If Not disposedValue Then

                ' Only the managed path drops the logos and disposes the author; the string fields
                ' below are cleared on either path.
                If disposing Then
                    Logo16 = Nothing
                    Logo32 = Nothing

                    If Author IsNot Nothing Then
                        Author.Dispose()
                    End If
                End If

                ' Name and Guid are cleared through their backing fields and the other strings
                ' through their setters; for these auto-properties the effect is the same.
                _Name = Nothing
                _Guid = Nothing
                PremiumPack = Nothing
                ServiceWebsite = Nothing
                ServiceUrl = Nothing
            End If
            ' Set outside the If, so repeat calls write True again with no other effect.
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

    ''' <summary>
    ''' Contact details for a plugin's author; its disposal only sets the three strings to Nothing.
    ''' </summary>
    Public Class PluginInformationAuthor
        Implements IDisposable

        Public Sub New(name As String, email As String, website As String)
            Me.Name = name
            Me.Email = email
            Me.Website = website
        End Sub

        Public Sub New()
        End Sub

        Public Property Name As String
        Public Property Email As String
        Public Property Website As String

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Unlike PluginInformation, the disposing argument is not checked, so the strings are
            ' cleared on both paths.
            If Not disposedValue Then
                Name = Nothing
                Email = Nothing
                Website = Nothing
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
