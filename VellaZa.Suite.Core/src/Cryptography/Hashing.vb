Option Compare Text

Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography

Namespace Cryptography

    ''' <summary>
    ''' Hash algorithms.
    ''' </summary>
    Public Class Hashing

        ''' <summary>
        ''' The MD5 digest of the file as lower-case hex.
        ''' </summary>
        Public Shared Function MD5Hash(fileName As String) As String
            Using algorithm As HashAlgorithm = MD5.Create()
                Return FileHash(algorithm, fileName)
            End Using
        End Function

        ''' <summary>
        ''' The SHA-256 digest of the file as lower-case hex.
        ''' </summary>
        Public Shared Function Sha256Hash(fileName As String) As String
            Using algorithm As HashAlgorithm = SHA256.Create()
                Return FileHash(algorithm, fileName)
            End Using
        End Function

        Private Shared Function FileHash(algorithm As HashAlgorithm, fileName As String) As String
            Using stream As New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
                Return BitConverter.ToString(algorithm.ComputeHash(stream)).Replace("-", "").ToLowerInvariant()
            End Using
        End Function

        ''' <summary>
        ''' The CRC32 object.
        ''' </summary>
        Public Class Crc32
            Inherits HashAlgorithm

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
            Protected Overrides Function HashFinal() As Byte()
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
            End Function

            ''' <summary>
            ''' ComputeHash calls Initialize after each hash, so reuse depends on state being reset
            ''' here.
            ''' </summary>
            Public Overrides Sub Initialize()
            End Sub

            ''' <summary>
            ''' Only array(ibStart) through array(ibStart + cbSize - 1) belongs to this call, which
            ''' may run several times per hash.
            ''' </summary>
            Protected Overrides Sub HashCore(ByVal array() As Byte, ByVal ibStart As Integer, ByVal cbSize As Integer)
            End Sub

        End Class

    End Class

End Namespace
