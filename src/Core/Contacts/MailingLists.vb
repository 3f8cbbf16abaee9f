Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.ContactServices

    ''' <summary>
    ''' Mailing lists (bvc_MailingList: ID, Name, Private) and the email addresses on them
    ''' (bvc_MailingListMember: ListID, EmailAddress).
    ''' </summary>
    Public Class MailingLists

        ''' <summary>
        ''' Puts the address on the list. True when the list exists (an address already on it stays
        ''' once); False when there is no list with that ID.
        ''' </summary>
        Public Shared Function AddMember(ByVal listID As Integer, ByVal emailAddress As String) As Boolean
            If Db.Scalar("SELECT ID FROM bvc_MailingList WHERE ID = @p0", listID) Is Nothing Then Return False
            Db.Execute("INSERT IGNORE INTO bvc_MailingListMember (ListID, EmailAddress) VALUES (@p0, @p1)", listID, emailAddress.Trim)
            Return True
        End Function

        ''' <summary>
        ''' Every mailing list by name. Columns: ID, Name, Private (1 private, 0 public). The table
        ''' belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetLists() As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT ID, Name, Private FROM bvc_MailingList ORDER BY Name, ID"))
        End Function

        ''' <summary>
        ''' The lists that are not private, by name; columns as GetLists.
        ''' </summary>
        Public Shared Function GetPublicLists() As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT ID, Name, Private FROM bvc_MailingList WHERE Private = 0 ORDER BY Name, ID"))
        End Function

        ''' <summary>
        ''' The list with the ID as one row (ID, Name, Private); no row when there is none.
        ''' </summary>
        Public Shared Function GetListInfo(ByVal listID As String) As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT ID, Name, Private FROM bvc_MailingList WHERE ID = @p0", CInt(Val(listID))))
        End Function

        ''' <summary>
        ''' Stores a new list. isPrivate: 1 private, 0 public. True when it was stored.
        ''' </summary>
        Public Shared Function CreateNewList(ByVal name As String, ByVal isPrivate As Integer) As Boolean
            Return Db.Insert("INSERT INTO bvc_MailingList (Name, Private) VALUES (@p0, @p1)", name & "", If(isPrivate = 1, 1, 0)) > 0
        End Function

        ''' <summary>
        ''' Renames the list and sets whether it is private (1) or public (0). True when the list
        ''' exists.
        ''' </summary>
        Public Shared Function UpdateList(ByVal listID As Integer, ByVal newName As String, ByVal isPrivate As Integer) As Boolean
            Return Db.Execute("UPDATE bvc_MailingList SET Name = @p0, Private = @p1 WHERE ID = @p2", newName & "", If(isPrivate = 1, 1, 0), listID) > 0
        End Function

        ''' <summary>
        ''' Deletes the list and its members. True when there was such a list.
        ''' </summary>
        Public Shared Function DeleteList(ByVal listID As Integer) As Boolean
            Db.Execute("DELETE FROM bvc_MailingListMember WHERE ListID = @p0", listID)
            Return Db.Execute("DELETE FROM bvc_MailingList WHERE ID = @p0", listID) > 0
        End Function

        ''' <summary>
        ''' The addresses on the list, in order. Column: EmailAddress. The table belongs to a
        ''' DataSet.
        ''' </summary>
        Public Shared Function GetMembers(ByVal listID As Integer) As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT EmailAddress FROM bvc_MailingListMember WHERE ListID = @p0 ORDER BY EmailAddress", listID))
        End Function

        ''' <summary>
        ''' The store's users whose e-mail address is not on the list, by user name. Columns: ID,
        ''' UserName, Email, FirstName, LastName. The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetNonMembers(ByVal listID As Integer) As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT u.ID, u.UserName, u.Email, u.FirstName, u.LastName FROM bvc_User u " & _
                "WHERE NOT EXISTS (SELECT 1 FROM bvc_MailingListMember m WHERE m.ListID = @p0 AND m.EmailAddress = u.Email) ORDER BY u.UserName, u.ID", listID))
        End Function

        ''' <summary>
        ''' Takes the address off the list. True when it was on it.
        ''' </summary>
        Public Shared Function RemoveMember(ByVal listID As Integer, ByVal emailAddress As String) As Boolean
            Return Db.Execute("DELETE FROM bvc_MailingListMember WHERE ListID = @p0 AND EmailAddress = @p1", listID, (emailAddress & "").Trim) > 0
        End Function

        ''' <summary>
        ''' True when the address is on the list; letters compare without regard to case, outer
        ''' spaces are left out.
        ''' </summary>
        Public Shared Function CheckMemberShip(ByVal listID As Integer, ByVal emailAddress As String) As Boolean
            Return Db.Scalar("SELECT 1 FROM bvc_MailingListMember WHERE ListID = @p0 AND EmailAddress = @p1", listID, (emailAddress & "").Trim) IsNot Nothing
        End Function

    End Class

End Namespace
