Imports System.Runtime.InteropServices

Namespace ExtensionMethods

    Public Module SecureString

        ''' <summary>
        ''' Converts a secure string to a plain string.
        ''' </summary>
        ''' <param name="secureString">The secure string to convert.</param>
        ''' <returns>The plain string, or Nothing if no secure string was given.</returns>
        Public Function ToUnsecureString(ByVal secureString As Global.System.Security.SecureString) As String
            ' A missing secure string gives Nothing, not an empty string.
            If secureString Is Nothing Then
                Return Nothing
            End If

            Dim unsecureString As String
            ' This starts at IntPtr.Zero so the Finally block has a defined value if the
            ' conversion throws.
            Dim unmanagedString As IntPtr = IntPtr.Zero
            Try
                unmanagedString = Marshal.SecureStringToGlobalAllocUnicode(secureString)
                unsecureString = Marshal.PtrToStringUni(unmanagedString)
            Finally
                ' This zeroes the unmanaged copy before freeing it. The returned managed string
                ' still holds the plain text.
                Marshal.ZeroFreeGlobalAllocUnicode(unmanagedString)
            End Try
            Return unsecureString
        End Function

    End Module

End Namespace
