Imports System.Runtime.CompilerServices

Namespace ExtensionMethodsStringEmpty

    ''' <summary>
    ''' Emptiness tests on strings: Nothing and "" both count as empty.
    ''' </summary>
    Public Module StringEmptyExtensions

        <Extension()>
        Public Function IsEmpty(value As String) As Boolean
            Return Metro.ExtensionMethods.IsEmpty(value, False)
        End Function

        <Extension()>
        Public Function IsNotEmpty(value As String) As Boolean
            Return Metro.ExtensionMethods.IsNotEmpty(value, False)
        End Function

    End Module

End Namespace
