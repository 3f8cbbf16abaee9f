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
            Dim r As DataRow = ContactRecords.GetRecord("bvc_Manufacturer", id)
            If r Is Nothing Then Return Nothing
            Return New Contacts.Manufacturer With {.ID = CInt(r("ID")), .DisplayName = CStr(r("DisplayName")), .EmailAddress = CStr(r("EmailAddress")), .Address = ContactRecords.ReadAddress(r)}
        End Function

        ''' <summary>
        ''' Stores a new manufacturer with its address and sets its ID (and its address's) to the new
        ''' row's. True when it was stored.
        ''' </summary>
        Public Shared Function CreateNew(ByRef item As Contacts.Manufacturer) As Boolean
            If item Is Nothing Then Return False
            item.ID = ContactRecords.Insert("bvc_Manufacturer", item.DisplayName, item.EmailAddress, item.Address)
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
            Return ContactRecords.Update("bvc_Manufacturer", item.ID, item.DisplayName, item.EmailAddress, item.Address)
        End Function

        ''' <summary>
        ''' Deletes the manufacturer with the ID. True when there was one.
        ''' </summary>
        Public Shared Function Delete(ByVal id As Integer) As Boolean
            Return Db.Execute("DELETE FROM bvc_Manufacturer WHERE ID = @p0", id) > 0
        End Function

    End Class

End Namespace
