Namespace TorriTra.IXNOTRO.Core.Content

    ''' <summary>
    ''' Kinds of store text kept in bvc_Policy (column PolicyType). Where the code names one kind
    ''' several ways, each name has the same value.
    ''' </summary>
    Public Enum PolicyTypes
        Privacy = 1
        PrivacyPolicy = 1
        ''' <summary>The terms the shopper agrees to (edited on the admin terms page).</summary>
        TermsAndConditions = 9
        TermsAgreement = 9
        Sales = 9
        Shipping = 3
        Returns = 4
        ReturnPolicy = 4
        DefaultReturnPolicy = 4
        ''' <summary>The affiliate program's introduction.</summary>
        Affiliate = 5
        AffiliateTerms = 6
        ''' <summary>The text above the return form.</summary>
        DefaultReturn = 7
        ReturnFormIntroDescription = 7
        ''' <summary>The text shown once a return form is sent.</summary>
        DefaultReturnForm = 8
        ReturnFormSuccessDescription = 8
        HelpDoc = 2
        OtherContactInfo = 10
        ForgotPassword = 11
        OrderUpdateEmailMessage = 12
        OrderUpdateEmailMessage_ItemsSection = 13
        OrderUpdateEmailMessage_DownloadableItemSection = 14
        AdminOrderReceiptMessage = 15
        AdminOrderItemList = 16
        AdminOrderDownloadList = 17
    End Enum

End Namespace
