Imports System.Security.Cryptography
Imports System.Text

Namespace TorriTra.Encryption

    ''' <summary>
    ''' Two-way encryption of short strings that the store passes in URLs (cart and user ids handed
    ''' to checkout): DES in CBC mode with a fixed key and IV, the result in Base64.
    ''' </summary>
    Public Class DesEncryption

        Private Const KeyText As String = "Tr1X0n8s"
        Private Const IVText As String = "5oLn0r0S"

        Private Function MakeProvider() As DESCryptoServiceProvider
            Dim des As New DESCryptoServiceProvider()
            des.Key = Encoding.ASCII.GetBytes(KeyText)
            des.IV = Encoding.ASCII.GetBytes(IVText)
            Return des
        End Function

        Public Function Encode(ByVal value As String) As String
            Using des As DESCryptoServiceProvider = MakeProvider()
                Dim data() As Byte = Encoding.UTF8.GetBytes(value & "")
                Return Convert.ToBase64String(des.CreateEncryptor().TransformFinalBlock(data, 0, data.Length))
            End Using
        End Function

        ''' <summary>
        ''' The reverse of Encode. Text that Encode did not produce throws (FormatException or
        ''' CryptographicException).
        ''' </summary>
        Public Function Decode(ByVal value As String) As String
            Using des As DESCryptoServiceProvider = MakeProvider()
                Dim data() As Byte = Convert.FromBase64String(value & "")
                Return Encoding.UTF8.GetString(des.CreateDecryptor().TransformFinalBlock(data, 0, data.Length))
            End Using
        End Function

    End Class

End Namespace
