Namespace TorriTra.IXNOTRO.Interfaces

    ''' <summary>
    ''' Card types. The code spells some cards several ways; each spelling is here with the card's
    ''' one value (the code column of bvc_PaymentCard).
    ''' </summary>
    Public Enum CreditCardType
        ''' <summary>No card: the type of a payment made another way (stored as 0).</summary>
        None = 0
        Visa = 1
        MasterCard = 2
        Discover = 3
        Discover_Card = 3
        Amex = 4
        AmericanExpress = 4
        American_Express = 4
        AmericanExp = 4
        DinersClub = 5
        Diners = 5
        DinersClub_CarteBlanche = 5
        JCB = 6
    End Enum

End Namespace
