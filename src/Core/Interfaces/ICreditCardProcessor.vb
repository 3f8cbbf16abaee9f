Namespace TorriTra.IXNOTRO.Interfaces

    ''' <summary>
    ''' A card processor plug-in (in plugins\payment\CCProcessors\, selected by
    ''' WebAppSettings.CCProcessorID): the card operations that Payment.CreditCardTerminal hands to
    ''' it. Each operation gets the terminal, with the card, the addresses, the amount and the
    ''' original transaction, and answers True when the processor approved it; the processor's
    ''' answer is then in ResponseCode, ResponseMessage and TransactionID.
    ''' </summary>
    Public Interface ICreditCardProcessor

        ''' <summary>
        ''' Charges the terminal's amount to the card (authorize and capture at once).
        ''' </summary>
        Function Charge(ByVal terminal As TorriTra.IXNOTRO.Core.Payment.CreditCardTerminal) As Boolean

        ''' <summary>
        ''' Authorizes the terminal's amount on the card without capturing it.
        ''' </summary>
        Function Authorize(ByVal terminal As TorriTra.IXNOTRO.Core.Payment.CreditCardTerminal) As Boolean

        ''' <summary>
        ''' Captures the terminal's amount of the earlier authorization named by its
        ''' OriginalTransactionID.
        ''' </summary>
        Function PostAuthorize(ByVal terminal As TorriTra.IXNOTRO.Core.Payment.CreditCardTerminal) As Boolean

        ''' <summary>
        ''' Voids the transaction named by the terminal's OriginalTransactionID.
        ''' </summary>
        Function Void(ByVal terminal As TorriTra.IXNOTRO.Core.Payment.CreditCardTerminal) As Boolean

        ''' <summary>
        ''' Refunds the terminal's amount of the transaction named by its OriginalTransactionID.
        ''' </summary>
        Function Refund(ByVal terminal As TorriTra.IXNOTRO.Core.Payment.CreditCardTerminal) As Boolean

        ''' <summary>
        ''' The code of the last answer.
        ''' </summary>
        ReadOnly Property ResponseCode() As String

        ''' <summary>
        ''' The message of the last answer.
        ''' </summary>
        ReadOnly Property ResponseMessage() As String

        ''' <summary>
        ''' The processor's ID of the last approved transaction; "" when it was declined.
        ''' </summary>
        ReadOnly Property TransactionID() As String

    End Interface

End Namespace
