Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.ContactServices

    ''' <summary>
    ''' The manufacturers of the store's products (bvc_Manufacturer).
    ''' </summary>
    Public Class Manufacturers

        ''' <summary>
        ''' Every manufacturer, by name. Columns: ID, DisplayName, EmailAddress. The table belongs
        ''' to a DataSet.
        ''' </summary>
        Public Shared Function ListManufacturers() As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT ID, DisplayName, EmailAddress FROM bvc_Manufacturer ORDER BY DisplayName, ID"))
        End Function

        ''' <summary>
        ''' The manufacturers whose names fall in the range the letter links of the manufacturers page give: by
        ''' name, DisplayName from startCharacter on, up to the names beginning with endCharacter.
        ''' Columns: ID, DisplayName, EmailAddress. The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function ListManufacturersAlphabetical(ByVal startCharacter As String, ByVal endCharacter As String) As DataTable
            Return ContactRecords.ListAlphabetical("bvc_Manufacturer", startCharacter, endCharacter)
        End Function

        ''' <summary>
        ''' How many manufacturers each letter link lists: 27 counts, 0 to 25 the names beginning with A
        ''' to Z, 26 those beginning with a digit.
        ''' </summary>
        Public Shared Function ListManufacturersAlphabeticalCount() As Integer()
            Return ContactRecords.ListAlphabeticalCount("bvc_Manufacturer")
        End Function

        ''' <summary>
        ''' The manufacturer with the ID, its address included; Nothing when there is none.
        ''' </summary>
        Public Shared Function GetManufacturer(ByVal id As Integer) As Contacts.Manufacturer
            Dim r As DataRow = Db.GetRow("SELECT ID, DisplayName, EmailAddress, " & ContactRecords.AddressColumns & " FROM bvc_Manufacturer WHERE ID = @p0", id)
            If r Is Nothing Then Return Nothing
            Dim result As New Contacts.Manufacturer
            result.ID = CInt(r("ID"))
            result.DisplayName = CStr(r("DisplayName"))
            result.EmailAddress = CStr(r("EmailAddress"))
            result.Address = ContactRecords.ReadAddress(r)
            Return result
        End Function

        ''' <summary>
        ''' Stores a new manufacturer with its address and sets its ID (and its address's) to the new
        ''' row's. True when it was stored.
        ''' </summary>
        Public Shared Function CreateNew(ByRef item As Contacts.Manufacturer) As Boolean
            If item Is Nothing Then Return False
            Dim args As New ArrayList
            args.Add(item.DisplayName & "")
            args.Add(item.EmailAddress & "")
            args.AddRange(ContactRecords.AddressValues(item.Address))
            item.ID = Db.Insert("INSERT INTO bvc_Manufacturer (DisplayName, EmailAddress, " & ContactRecords.AddressColumns & ") " & _
                "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16)", args.ToArray)
            If item.Address Is Nothing Then item.Address = New Contacts.Address
            item.Address.ID = item.ID
            Return item.ID > 0
        End Function

        ''' <summary>
        ''' Saves the manufacturer's name, e-mail address and address over the stored ones. True when a
        ''' manufacturer with its ID exists.
        ''' </summary>
        Public Shared Function Update(ByRef item As Contacts.Manufacturer) As Boolean
            If item Is Nothing Then Return False
            Dim args As New ArrayList
            args.Add(item.DisplayName & "")
            args.Add(item.EmailAddress & "")
            args.AddRange(ContactRecords.AddressValues(item.Address))
            args.Add(item.ID)
            Return Db.Execute("UPDATE bvc_Manufacturer SET DisplayName = @p0, EmailAddress = @p1, FirstName = @p2, MiddleInitial = @p3, LastName = @p4, " & _
                "CompanyName = @p5, StreetLine1 = @p6, StreetLine2 = @p7, City = @p8, StateName = @p9, StateCode = @p10, PostalCode = @p11, " & _
                "CountryName = @p12, CountryCode = @p13, PhoneNumber = @p14, FaxNumber = @p15, WebSiteURL = @p16 WHERE ID = @p17", args.ToArray) > 0
        End Function

        ''' <summary>
        ''' Deletes the manufacturer with the ID. True when there was one.
        ''' </summary>
        Public Shared Function Delete(ByVal id As Integer) As Boolean
            Return Db.Execute("DELETE FROM bvc_Manufacturer WHERE ID = @p0", id) > 0
        End Function


    End Class

End Namespace
