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

    End Class

End Namespace
