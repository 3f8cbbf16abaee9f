Imports System.Security.Cryptography

Namespace TorriTra.Utilities

    ''' <summary>
    ''' Random passwords of letters and digits (no look-alikes such as 0/O or 1/l), drawn from a
    ''' cryptographic random source.
    ''' </summary>
    Public Class PasswordGenerator

        Private Const Alphabet As String = "abcdefghjkmnpqrstuvwxyzABCDEFGHJKLMNPQRSTUVWXYZ23456789"

        Public Shared Function GeneratePassword(Optional ByVal length As Integer = 12) As String
            Dim bytes(Math.Max(length, 0) - 1) As Byte
            Using rng As New RNGCryptoServiceProvider()
                rng.GetBytes(bytes)
            End Using
            Dim sb As New System.Text.StringBuilder(length)
            For Each b As Byte In bytes
                sb.Append(Alphabet(b Mod Alphabet.Length))
            Next
            Return sb.ToString()
        End Function

    End Class

End Namespace
