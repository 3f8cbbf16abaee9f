Namespace TorriTra.IXNOTRO.Core.Contacts

    ''' <summary>
    ''' A postal address; StateCode and CountryCode are the ids of the region and country.
    ''' </summary>
    <Serializable()> Public Class Address
        Public Property ID As Integer
        Public Property FirstName As String = ""
        Public Property MiddleInitial As String = ""
        Public Property LastName As String = ""
        Public Property CompanyName As String = ""
        Public Property StreetLine1 As String = ""
        Public Property StreetLine2 As String = ""
        Public Property City As String = ""
        Public Property StateName As String = ""
        Public Property StateCode As Integer
        Public Property PostalCode As String = ""
        Public Property CountryName As String = ""
        Public Property CountryCode As Integer
        Public Property PhoneNumber As String = ""
        Public Property FaxNumber As String = ""
        Public Property WebSiteURL As String = ""
    End Class

End Namespace
