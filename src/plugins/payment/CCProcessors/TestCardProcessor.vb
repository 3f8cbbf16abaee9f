' STAND-IN: a test credit-card processor plug-in, not a real payment gateway. It contacts no one
' and charges nothing: every transaction (charge, authorize, capture, void, refund) is declined (the
' order stays unpaid) unless a test, in its own process, sets TestCardProcessor.ApproveCharges to
' True. No page, start script or default sets it. The plug-in loader finds it through
' TestCardProcessor.plugin in this folder; its settings editor is TestCardProcessorEditor.ascx.

Namespace TorriTra.IXNOTRO.Plugins.CCProcessors

    ''' <summary>
    ''' Stand-in card processor: declines every charge, and every other card operation, unless a
    ''' test has set ApproveCharges.
    ''' </summary>
    Public Class TestCardProcessor
        Inherits TorriTra.IXNOTRO.Interfaces.TorriTraPlugin
        Implements TorriTra.IXNOTRO.Interfaces.ICreditCardProcessor

        Private Shared _ApproveCharges As Boolean = False
        Private _ResponseCode As String = ""
        Private _ResponseMessage As String = ""
        Private _TransactionID As String = ""

        ''' <summary>
        ''' Set only by tests in their own process: True makes the processor approve charges and
        ''' the other card operations. False (declined) otherwise.
        ''' </summary>
        Public Shared Property ApproveCharges() As Boolean
            Get
                Return _ApproveCharges
            End Get
            Set(ByVal value As Boolean)
                _ApproveCharges = value
            End Set
        End Property

        Public Overrides ReadOnly Property ComponentID() As String
            Get
                Return "TestCardProcessor"
            End Get
        End Property

        Public Overrides ReadOnly Property DisplayName() As String
            Get
                Return "Test Card Processor (declines all charges)"
            End Get
        End Property

        Public Overrides ReadOnly Property Author() As String
            Get
                Return "Store stand-in"
            End Get
        End Property

        ''' <summary>
        ''' Keeps the page and the settings store; True, as the processor has an editor.
        ''' </summary>
        Public Overrides Function Configure(ByVal page As System.Web.UI.Page, ByVal config As TorriTra.IXNOTRO.Core.ComponentConfigurationProvider) As Boolean
            MyBase.Configure(page, config)
            Return True
        End Function

        ''' <summary>
        ''' The settings editor, TestCardProcessorEditor.ascx, loaded on the page given by
        ''' Configure.
        ''' </summary>
        Public Overrides ReadOnly Property Editor() As System.Web.UI.Control
            Get
                Dim ed As TestCardProcessorEditor = CType(Page.LoadControl("~/plugins/payment/CCProcessors/TestCardProcessorEditor.ascx"), TestCardProcessorEditor)
                ed.ID = "TestCardProcessorEditor"
                ed.Processor = Me
                Return ed
            End Get
        End Property

        ''' <summary>
        ''' The message a declined charge answers with (setting DeclineMessage).
        ''' </summary>
        Public ReadOnly Property DeclineMessage() As String
            Get
                Dim m As String = GetSetting("DeclineMessage")
                If m.Length = 0 Then m = "Declined by the test card processor."
                Return m
            End Get
        End Property

        ''' <summary>
        ''' Answers a charge of the amount: False (declined, code "D") unless a test has set
        ''' ApproveCharges, then True (approved, code "A"). Nothing is charged either way.
        ''' </summary>
        Public Function Charge(ByVal amount As Decimal) As Boolean
            Return Answer()
        End Function

        ''' <summary>
        ''' Answers the terminal's charge as Charge(amount) does.
        ''' </summary>
        Public Function Charge(ByVal terminal As TorriTra.IXNOTRO.Core.Payment.CreditCardTerminal) As Boolean Implements TorriTra.IXNOTRO.Interfaces.ICreditCardProcessor.Charge
            Return Charge(terminal.Amount)
        End Function

        ''' <summary>
        ''' Answers an authorization: declined unless a test has set ApproveCharges.
        ''' </summary>
        Public Function Authorize(ByVal terminal As TorriTra.IXNOTRO.Core.Payment.CreditCardTerminal) As Boolean Implements TorriTra.IXNOTRO.Interfaces.ICreditCardProcessor.Authorize
            Return Answer()
        End Function

        ''' <summary>
        ''' Answers a capture of an authorization: declined unless a test has set ApproveCharges.
        ''' </summary>
        Public Function PostAuthorize(ByVal terminal As TorriTra.IXNOTRO.Core.Payment.CreditCardTerminal) As Boolean Implements TorriTra.IXNOTRO.Interfaces.ICreditCardProcessor.PostAuthorize
            Return Answer()
        End Function

        ''' <summary>
        ''' Answers a void: declined unless a test has set ApproveCharges.
        ''' </summary>
        Public Function Void(ByVal terminal As TorriTra.IXNOTRO.Core.Payment.CreditCardTerminal) As Boolean Implements TorriTra.IXNOTRO.Interfaces.ICreditCardProcessor.Void
            Return Answer()
        End Function

        ''' <summary>
        ''' Answers a refund: declined unless a test has set ApproveCharges.
        ''' </summary>
        Public Function Refund(ByVal terminal As TorriTra.IXNOTRO.Core.Payment.CreditCardTerminal) As Boolean Implements TorriTra.IXNOTRO.Interfaces.ICreditCardProcessor.Refund
            Return Answer()
        End Function

        ''' <summary>
        ''' The one answer of every operation: approved (code "A", a new transaction ID) when a test
        ''' has set ApproveCharges, declined (code "D", DeclineMessage, no transaction ID)
        ''' otherwise.
        ''' </summary>
        Private Function Answer() As Boolean
            If ApproveCharges Then
                _ResponseCode = "A"
                _ResponseMessage = "Approved by the test card processor."
                _TransactionID = Guid.NewGuid().ToString("N")
                Return True
            End If
            _ResponseCode = "D"
            _ResponseMessage = DeclineMessage
            _TransactionID = ""
            Return False
        End Function

        ''' <summary>
        ''' The code of the last answer: "A" approved, "D" declined.
        ''' </summary>
        Public ReadOnly Property ResponseCode() As String Implements TorriTra.IXNOTRO.Interfaces.ICreditCardProcessor.ResponseCode
            Get
                Return _ResponseCode
            End Get
        End Property

        ''' <summary>
        ''' The message of the last answer.
        ''' </summary>
        Public ReadOnly Property ResponseMessage() As String Implements TorriTra.IXNOTRO.Interfaces.ICreditCardProcessor.ResponseMessage
            Get
                Return _ResponseMessage
            End Get
        End Property

        ''' <summary>
        ''' The ID the last approved answer gave its transaction; "" after a decline.
        ''' </summary>
        Public ReadOnly Property TransactionID() As String Implements TorriTra.IXNOTRO.Interfaces.ICreditCardProcessor.TransactionID
            Get
                Return _TransactionID
            End Get
        End Property

    End Class

End Namespace
