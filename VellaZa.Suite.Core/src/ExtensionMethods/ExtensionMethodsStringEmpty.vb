Imports System.Runtime.CompilerServices

Namespace ExtensionMethodsStringEmpty

    Public Module StringEmpty

        ''' <summary>
        ''' True for Nothing or "".
        ''' </summary>
        <Extension>
        Public Function IsEmpty(value As String) As Boolean
            Return String.IsNullOrEmpty(value)
        End Function

        <Extension>
        Public Function IsNotEmpty(value As String) As Boolean
            Return Not String.IsNullOrEmpty(value)
        End Function

        ''' <summary>
        ''' "" for Nothing, otherwise the string itself.
        ''' </summary>
        <Extension>
        Public Function GetStringOrEmpty(value As String) As String
            Return If(value, "")
        End Function

    End Module

End Namespace
