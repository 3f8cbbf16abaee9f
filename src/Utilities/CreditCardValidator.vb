Namespace TorriTra.Utilities

    ''' <summary>
    ''' Checks a card number against a card type: the type's prefixes and lengths, then the Luhn
    ''' check digit. Card types are given by letter: A American Express, C Diners Club / Carte
    ''' Blanche, D Discover, J JCB, M MasterCard, V Visa. After a failed check ErrorMessage tells
    ''' why.
    ''' </summary>
    Public Class CreditCardValidator

        Private _ErrorMessage As String = ""

        ''' <summary>
        ''' Why the last ValidateCard failed; empty after one that passed.
        ''' </summary>
        Public ReadOnly Property ErrorMessage() As String
            Get
                Return _ErrorMessage
            End Get
        End Property

        ''' <summary>
        ''' The number with everything but its digits removed: "4111-1111 1111 1111" gives
        ''' "4111111111111111".
        ''' </summary>
        Public Function CleanCardNumber(ByVal cardNumber As String) As String
            Dim sb As New System.Text.StringBuilder
            For Each c As Char In cardNumber & ""
                If Char.IsDigit(c) Then sb.Append(c)
            Next
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' True when the number (digits only, see CleanCardNumber) has a prefix and length of the
        ''' card type and a right Luhn check digit.
        ''' </summary>
        Public Function ValidateCard(ByVal cardNumber As String, ByVal cardType As String) As Boolean
            _ErrorMessage = ""
            Dim number As String = cardNumber & ""
            If number.Length = 0 Then
                _ErrorMessage = "Please enter a card number."
                Return False
            End If
            For Each c As Char In number
                If Not Char.IsDigit(c) Then
                    _ErrorMessage = "The card number may hold digits only."
                    Return False
                End If
            Next
            If Not MatchesType(number, (cardType & "").ToUpperInvariant()) Then
                _ErrorMessage = "The card number does not match the card type selected."
                Return False
            End If
            If Not PassesLuhn(number) Then
                _ErrorMessage = "The card number is not valid. Please check the number."
                Return False
            End If
            Return True
        End Function

        Private Shared Function MatchesType(ByVal number As String, ByVal cardType As String) As Boolean
            Dim n As Integer = number.Length
            Select Case cardType
                Case "A"
                    Return n = 15 AndAlso HasPrefix(number, "34", "37")
                Case "C"
                    Return n = 14 AndAlso HasPrefix(number, "300", "301", "302", "303", "304", "305", "36", "38")
                Case "D"
                    Return n = 16 AndAlso (HasPrefix(number, "6011", "65") OrElse InRange(number, 3, 644, 649))
                Case "J"
                    Return (n = 16 AndAlso InRange(number, 4, 3528, 3589)) OrElse (n = 15 AndAlso HasPrefix(number, "2131", "1800"))
                Case "M"
                    Return n = 16 AndAlso (InRange(number, 2, 51, 55) OrElse InRange(number, 4, 2221, 2720))
                Case "V"
                    Return (n = 13 OrElse n = 16) AndAlso HasPrefix(number, "4")
            End Select
            Return False
        End Function

        Private Shared Function HasPrefix(ByVal number As String, ByVal ParamArray prefixes() As String) As Boolean
            For Each p As String In prefixes
                If number.StartsWith(p, StringComparison.Ordinal) Then Return True
            Next
            Return False
        End Function

        Private Shared Function InRange(ByVal number As String, ByVal digits As Integer, ByVal low As Integer, ByVal high As Integer) As Boolean
            If number.Length < digits Then Return False
            Dim head As Integer = Integer.Parse(number.Substring(0, digits))
            Return head >= low AndAlso head <= high
        End Function

        ''' <summary>
        ''' The Luhn check: from the right, every second digit is doubled (less 9 when over 9) and
        ''' the sum of all digits must end in 0.
        ''' </summary>
        Private Shared Function PassesLuhn(ByVal number As String) As Boolean
            Dim sum As Integer = 0
            Dim doubleIt As Boolean = False
            For i As Integer = number.Length - 1 To 0 Step -1
                Dim d As Integer = AscW(number(i)) - AscW("0"c)
                If doubleIt Then
                    d *= 2
                    If d > 9 Then d -= 9
                End If
                sum += d
                doubleIt = Not doubleIt
            Next
            Return sum Mod 10 = 0
        End Function

    End Class

End Namespace
