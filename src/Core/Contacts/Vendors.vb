Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.ContactServices

    ''' <summary>
    ''' The store's vendors (bvc_Vendor).
    ''' </summary>
    Public Class Vendors

        ''' <summary>
        ''' Every vendor, by name. Columns: ID, DisplayName, EmailAddress. The table belongs to a
        ''' DataSet.
        ''' </summary>
        Public Shared Function ListVendors() As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT ID, DisplayName, EmailAddress FROM bvc_Vendor ORDER BY DisplayName, ID"))
        End Function

        ''' <summary>
        ''' The vendors whose names fall in the range the letter links of the vendors page give: by
        ''' name, DisplayName from startCharacter on, up to the names beginning with endCharacter.
        ''' Columns: ID, DisplayName, EmailAddress. The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function ListVendorsAlphabetical(ByVal startCharacter As String, ByVal endCharacter As String) As DataTable
            Return ContactRecords.ListAlphabetical("bvc_Vendor", startCharacter, endCharacter)
        End Function

        ''' <summary>
        ''' How many vendors each letter link lists: 27 counts, 0 to 25 the names beginning with A
        ''' to Z, 26 those beginning with a digit.
        ''' </summary>
        Public Shared Function ListVendorsAlphabeticalCount() As Integer()
            Return ContactRecords.ListAlphabeticalCount("bvc_Vendor")
        End Function

        ''' <summary>
        ''' The vendor with the ID, its address included; Nothing when there is none.
        ''' </summary>
        Public Shared Function GetVendor(ByVal id As Integer) As Contacts.Vendor
            Dim r As DataRow = ContactRecords.GetRecord("bvc_Vendor", id)
            If r Is Nothing Then Return Nothing
            Return New Contacts.Vendor With {.ID = CInt(r("ID")), .DisplayName = CStr(r("DisplayName")), .EmailAddress = CStr(r("EmailAddress")), .Address = ContactRecords.ReadAddress(r)}
        End Function

        ''' <summary>
        ''' Stores a new vendor with its address and sets its ID (and its address's) to the new
        ''' row's. True when it was stored.
        ''' </summary>
        Public Shared Function CreateNew(ByRef item As Contacts.Vendor) As Boolean
            If item Is Nothing Then Return False
            item.ID = ContactRecords.Insert("bvc_Vendor", item.DisplayName, item.EmailAddress, item.Address)
            If item.Address Is Nothing Then item.Address = New Contacts.Address
            item.Address.ID = item.ID
            Return item.ID > 0
        End Function

        ''' <summary>
        ''' Saves the vendor's name, e-mail address and address over the stored ones. True when a
        ''' vendor with its ID exists.
        ''' </summary>
        Public Shared Function Update(ByRef item As Contacts.Vendor) As Boolean
            If item Is Nothing Then Return False
            Return ContactRecords.Update("bvc_Vendor", item.ID, item.DisplayName, item.EmailAddress, item.Address)
        End Function

        ''' <summary>
        ''' Deletes the vendor with the ID. True when there was one.
        ''' </summary>
        Public Shared Function Delete(ByVal id As Integer) As Boolean
            Return Db.Execute("DELETE FROM bvc_Vendor WHERE ID = @p0", id) > 0
        End Function

    End Class

End Namespace
