''' <summary>
''' The command-line arguments: switches such as "nomutex" and values such as "delay=500".
''' Names are compared without case; a leading "-" or "/" is ignored.
''' </summary>
Public Class Parameters

    Private ReadOnly _items As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(args As String())
        If args Is Nothing Then Return
        For Each arg In args
            If String.IsNullOrWhiteSpace(arg) Then Continue For
            Dim item As String = arg.Trim().TrimStart("-"c, "/"c)
            Dim separator As Integer = item.IndexOf("="c)
            If separator < 0 Then
                _items(item) = Nothing
            Else
                _items(item.Substring(0, separator)) = item.Substring(separator + 1)
            End If
        Next
    End Sub

    Public Function Contains(name As String) As Boolean
        Return _items.ContainsKey(name)
    End Function

    Public Function DoesNotContain(name As String) As Boolean
        Return Not Contains(name)
    End Function

    ''' <summary>
    ''' True when none of the names is present.
    ''' </summary>
    Public Function DoesNotContain(names As String()) As Boolean
        For Each name In names
            If Contains(name) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' The value given as name=value; defaultValue when the name is missing or has no value.
    ''' </summary>
    Public Function GetValue(name As String, defaultValue As String) As String
        Dim value As String = Nothing
        If _items.TryGetValue(name, value) AndAlso value IsNot Nothing Then Return value
        Return defaultValue
    End Function

End Class
