Namespace TorriTra.IXNOTRO.Core.Membership

    ''' <summary>
    ''' A store user (shopper or staff), one row of bvc_User. Password holds the MD5Encryption hash
    ''' of the password with this user's Salt, never the password itself.
    ''' </summary>
    <Serializable()> _
    Partial Public Class UserAccount
        Public Property ID As Integer = 0
        Public Property UserName As String = String.Empty
        Public Property Email As String = String.Empty
        Public Property FirstName As String = String.Empty
        Public Property LastName As String = String.Empty
        Public Property Password As String = String.Empty
        Public Property Salt As String = String.Empty
        Public Property TaxExempt As Boolean = False
        Public Property PricingLevel As Integer = 0
        Public Property CreationDate As DateTime = DateTime.Now
        Public Property LastLoginDate As DateTime = DateTime.MinValue
    End Class

End Namespace
