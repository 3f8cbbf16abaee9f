Namespace TorriTra.IXNOTRO.Core.Contacts

    ''' <summary>
    ''' How an affiliate's commission is worked out from CommissionAmount.
    ''' </summary>
    Public Enum AffiliateCommissionType
        ''' <summary>CommissionAmount is a percent of the referred orders' subtotals.</summary>
        PercentageOfSale = 0
        ''' <summary>CommissionAmount is paid for each referred order.</summary>
        AmountPerOrder = 1
    End Enum

    ''' <summary>
    ''' A site that sends shoppers to the store for a commission (bvc_Affiliate). Its referral link
    ''' carries its ID (ContactServices.Affiliates.GetDefaultLink).
    ''' </summary>
    <Serializable()> Public Class Affiliate
        Public Property ID As Integer
        Public Property DisplayName As String = ""
        Public Property CommissionAmount As Decimal
        Public Property CommissionType As AffiliateCommissionType = AffiliateCommissionType.PercentageOfSale
        ''' <summary>Days a referral counts towards an order.</summary>
        Public Property ReferralDays As Integer
        Public Property TaxID As String = ""
        Public Property DriversLicenseNumber As String = ""
        Public Property WebSiteURL As String = ""
        ''' <summary>The store theme's style sheet shown to the affiliate's visitors; "" for the store's own.</summary>
        Public Property StyleSheet As String = ""
        Public Property Address As New Address
    End Class

End Namespace
