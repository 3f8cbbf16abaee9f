Imports System.Security.Cryptography
Imports System.Text

Namespace TorriTra.Encryption

    ''' <summary>
    ''' One-way password hashing: Encode gives the MD5 hash of the UTF-8 bytes of password &amp; salt
    ''' as 32 lowercase hex digits. bvc_User.Password holds this value.
    ''' </summary>
    Public Class MD5Encryption

        Public Function Encode(ByVal password As String, ByVal salt As String) As String
            Using md5 As MD5 = MD5.Create()
                Dim hash() As Byte = md5.ComputeHash(Encoding.UTF8.GetBytes(password & salt))
                Dim sb As New StringBuilder(32)
                For Each b As Byte In hash
                    sb.Append(b.ToString("x2"))
                Next
                Return sb.ToString()
            End Using
        End Function

    End Class

End Namespace
