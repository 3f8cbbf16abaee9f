Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Contacts

Namespace TorriTra.IXNOTRO.Core.ContactServices

    ''' <summary>
    ''' What vendors and manufacturers share: the address held in their own row, and the lists of
    ''' them by the first characters of their DisplayName.
    ''' </summary>
    Friend Class ContactRecords

        ''' <summary>
        ''' The address columns of bvc_Vendor and bvc_Manufacturer, in the order AddressValues gives.
        ''' </summary>
        Friend Const AddressColumns As String = "FirstName, MiddleInitial, LastName, CompanyName, StreetLine1, StreetLine2, City, StateName, StateCode, PostalCode, CountryName, CountryCode, PhoneNumber, FaxNumber, WebSiteURL"

        ''' <summary>
        ''' The address fields in the order of AddressColumns.
        ''' </summary>
        Friend Shared Function AddressValues(ByVal a As Address) As Object()
            If a Is Nothing Then a = New Address
            Return New Object() {a.FirstName & "", a.MiddleInitial & "", a.LastName & "", a.CompanyName & "", a.StreetLine1 & "", a.StreetLine2 & "", a.City & "", a.StateName & "", a.StateCode, a.PostalCode & "", a.CountryName & "", a.CountryCode & "", a.PhoneNumber & "", a.FaxNumber & "", a.WebSiteURL & ""}
        End Function

        ''' <summary>
        ''' The address held in the row; its ID is the row's ID.
        ''' </summary>
        Friend Shared Function ReadAddress(ByVal r As DataRow) As Address
            Dim a As New Address
            a.ID = CInt(r("ID"))
            a.FirstName = CStr(r("FirstName"))
            a.MiddleInitial = CStr(r("MiddleInitial"))
            a.LastName = CStr(r("LastName"))
            a.CompanyName = CStr(r("CompanyName"))
            a.StreetLine1 = CStr(r("StreetLine1"))
            a.StreetLine2 = CStr(r("StreetLine2"))
            a.City = CStr(r("City"))
            a.StateName = CStr(r("StateName"))
            a.StateCode = CInt(r("StateCode"))
            a.PostalCode = CStr(r("PostalCode"))
            a.CountryName = CStr(r("CountryName"))
            a.CountryCode = CStr(r("CountryCode"))
            a.PhoneNumber = CStr(r("PhoneNumber"))
            a.FaxNumber = CStr(r("FaxNumber"))
            a.WebSiteURL = CStr(r("WebSiteURL"))
            Return a
        End Function

        ''' <summary>
        ''' The table's row with the ID (ID, DisplayName, EmailAddress and the address columns), or
        ''' Nothing.
        ''' </summary>
        Friend Shared Function GetRecord(ByVal table As String, ByVal id As Integer) As DataRow
            Return Db.GetRow("SELECT ID, DisplayName, EmailAddress, " & AddressColumns & " FROM " & table & " WHERE ID = @p0", id)
        End Function

        ''' <summary>
        ''' Stores a new row with the name, e-mail address and address; the new row's ID.
        ''' </summary>
        Friend Shared Function Insert(ByVal table As String, ByVal displayName As String, ByVal emailAddress As String, ByVal a As Address) As Integer
            Dim args As New ArrayList
            args.Add(displayName & "")
            args.Add(emailAddress & "")
            args.AddRange(AddressValues(a))
            Return Db.Insert("INSERT INTO " & table & " (DisplayName, EmailAddress, " & AddressColumns & ") " & _
                "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16)", args.ToArray)
        End Function

        ''' <summary>
        ''' Saves the name, e-mail address and address over the row with the ID; False when there is
        ''' no such row.
        ''' </summary>
        Friend Shared Function Update(ByVal table As String, ByVal id As Integer, ByVal displayName As String, ByVal emailAddress As String, ByVal a As Address) As Boolean
            Dim args As New ArrayList
            args.Add(displayName & "")
            args.Add(emailAddress & "")
            args.AddRange(AddressValues(a))
            args.Add(id)
            Return Db.Execute("UPDATE " & table & " SET DisplayName = @p0, EmailAddress = @p1, FirstName = @p2, MiddleInitial = @p3, LastName = @p4, " & _
                "CompanyName = @p5, StreetLine1 = @p6, StreetLine2 = @p7, City = @p8, StateName = @p9, StateCode = @p10, PostalCode = @p11, " & _
                "CountryName = @p12, CountryCode = @p13, PhoneNumber = @p14, FaxNumber = @p15, WebSiteURL = @p16 WHERE ID = @p17", args.ToArray) > 0
        End Function

        ''' <summary>
        ''' The rows of the table (ID, DisplayName, EmailAddress) by name whose DisplayName comes at
        ''' or after startCharacter and whose first characters, as many as endCharacter has, come
        ''' at or before it; letters compare without regard to case. "B" to "B" gives the names
        ''' beginning with B, "A" to "ZZZZZZZZ" every name beginning with a letter. The table
        ''' belongs to a DataSet.
        ''' </summary>
        Friend Shared Function ListAlphabetical(ByVal table As String, ByVal startCharacter As String, ByVal endCharacter As String) As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT ID, DisplayName, EmailAddress FROM " & table & _
                " WHERE DisplayName >= @p0 AND LEFT(DisplayName, CHAR_LENGTH(@p1)) <= @p1 ORDER BY DisplayName, ID", startCharacter & "", endCharacter & ""))
        End Function

        ''' <summary>
        ''' 27 counts of the table's rows by the first character of DisplayName: 0 to 25 those
        ''' beginning with A to Z (either case), 26 those beginning with a digit.
        ''' </summary>
        Friend Shared Function ListAlphabeticalCount(ByVal table As String) As Integer()
            Dim counts(26) As Integer
            For Each r As DataRow In Db.GetTable("SELECT DisplayName FROM " & table).Rows
                Dim name As String = CStr(r("DisplayName"))
                If name.Length = 0 Then Continue For
                Dim c As Char = Char.ToUpperInvariant(name(0))
                If c >= "A"c AndAlso c <= "Z"c Then
                    counts(AscW(c) - AscW("A"c)) += 1
                ElseIf c >= "0"c AndAlso c <= "9"c Then
                    counts(26) += 1
                End If
            Next
            Return counts
        End Function

    End Class

End Namespace
