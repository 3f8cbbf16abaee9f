Namespace TorriTra.IXNOTRO.Core.Contacts

    ''' <summary>
    ''' A postal address; StateCode is the id of the region, CountryCode the code of the country
    ''' (a culture code such as "en-US").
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
        Public Property CountryCode As String = ""
        Public Property PhoneNumber As String = ""
        Public Property FaxNumber As String = ""
        Public Property WebSiteURL As String = ""
    End Class

End Namespace
