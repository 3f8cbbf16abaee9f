Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.SecurityServices

    ''' <summary>
    ''' The fraud screening lists: blocked IP addresses (bvc_FraudIPAddress), domain names
    ''' (bvc_FraudDomainName) and email addresses (bvc_FraudEmailAddress). Entries are kept as given,
    ''' once each.
    ''' </summary>
    Public Class Fraud

        ''' <summary>
        ''' The entries of the three lists, each filtered by its value ("" for the whole list), in a
        ''' DataSet of three tables: 0 column IPAddress, 1 column DomainName, 2 column EmailAddress.
        ''' </summary>
        Public Shared Function Find(ByVal ipAddress As String, ByVal domainName As String, ByVal emailAddress As String) As DataSet
            Dim ds As New DataSet()
            ds.Tables.Add(FindIn("bvc_FraudIPAddress", "IPAddress", ipAddress))
            ds.Tables.Add(FindIn("bvc_FraudDomainName", "DomainName", domainName))
            ds.Tables.Add(FindIn("bvc_FraudEmailAddress", "EmailAddress", emailAddress))
            Return ds
        End Function

        Private Shared Function FindIn(ByVal table As String, ByVal column As String, ByVal value As String) As DataTable
            Dim dt As DataTable = Db.GetTable("SELECT " & column & " FROM " & table & " WHERE @p0 = '' OR " & column & " = @p0 ORDER BY " & column, value & "")
            dt.TableName = table
            Return dt
        End Function

        ''' <summary>
        ''' False when the address is on the list already.
        ''' </summary>
        Public Shared Function AddNewIPAddress(ByVal ipAddress As String) As Boolean
            Return Db.Execute("INSERT IGNORE INTO bvc_FraudIPAddress (IPAddress) VALUES (@p0)", ipAddress) > 0
        End Function

        ''' <summary>
        ''' False when the domain is on the list already.
        ''' </summary>
        Public Shared Function AddNewDomainName(ByVal domainName As String) As Boolean
            Return Db.Execute("INSERT IGNORE INTO bvc_FraudDomainName (DomainName) VALUES (@p0)", domainName) > 0
        End Function

        ''' <summary>
        ''' False when the address is on the list already.
        ''' </summary>
        Public Shared Function AddNewEmailAddress(ByVal emailAddress As String) As Boolean
            Return Db.Execute("INSERT IGNORE INTO bvc_FraudEmailAddress (EmailAddress) VALUES (@p0)", emailAddress) > 0
        End Function

        ''' <summary>
        ''' False when the address is not on the list.
        ''' </summary>
        Public Shared Function DeleteIPAddress(ByVal ipAddress As String) As Boolean
            Return Db.Execute("DELETE FROM bvc_FraudIPAddress WHERE IPAddress = @p0", ipAddress) > 0
        End Function

        ''' <summary>
        ''' False when the domain is not on the list.
        ''' </summary>
        Public Shared Function DeleteDomainName(ByVal domainName As String) As Boolean
            Return Db.Execute("DELETE FROM bvc_FraudDomainName WHERE DomainName = @p0", domainName) > 0
        End Function

        ''' <summary>
        ''' False when the address is not on the list.
        ''' </summary>
        Public Shared Function DeleteEmailAddress(ByVal emailAddress As String) As Boolean
            Return Db.Execute("DELETE FROM bvc_FraudEmailAddress WHERE EmailAddress = @p0", emailAddress) > 0
        End Function

    End Class

End Namespace
