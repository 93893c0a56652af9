''' <summary>
''' Two assembly-wide string checks that treat Nothing and zero-length alike as empty, and
''' whitespace as not empty; each is the other's negation.
''' </summary>
Module ExtensionMethods

    Friend Function [IsEmpty](value As [String]) As Boolean
        Return (value Is Nothing) OrElse (value.Length = 0)
    End Function

    Friend Function [IsNotEmpty](value As [String]) As Boolean
        Return (value IsNot Nothing) AndAlso (value.Length > 0)
    End Function

End Module
