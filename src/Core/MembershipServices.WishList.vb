Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Membership

Namespace TorriTra.IXNOTRO.Core

    Partial Public Class MembershipServices

        ''' <summary>
        ''' The products on the user's wish list (bvc_WishList) in the order they were added:
        ''' columns ID, UserID, ProductID. The table belongs to a DataSet. Empty when there is no
        ''' user.
        ''' </summary>
        Public Shared Function GetWishListForUser(ByVal u As UserAccount) As DataTable
            Return LoadWishList(If(u Is Nothing, 0, u.ID))
        End Function

        ''' <summary>
        ''' The wish list of the user with this user name, as GetWishListForUser(UserAccount).
        ''' </summary>
        Public Shared Function GetWishListForUser(ByVal userName As String) As DataTable
            Return GetWishListForUser(GetUser(userName))
        End Function

        Private Shared Function LoadWishList(ByVal userID As Integer) As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT ID, UserID, ProductID FROM bvc_WishList WHERE UserID = @p0 ORDER BY ID", userID))
        End Function

        ''' <summary>
        ''' Takes the product off the user's wish list. False when there is no user or the product
        ''' was not on the list.
        ''' </summary>
        Public Shared Function WishListRemove(ByVal u As UserAccount, ByVal productID As String) As Boolean
            If u Is Nothing Then Return False
            Return WishListRemove(u.ID, productID)
        End Function

        Public Shared Function WishListRemove(ByVal userID As Integer, ByVal productID As String) As Boolean
            Return Db.Execute("DELETE FROM bvc_WishList WHERE UserID = @p0 AND ProductID = @p1", userID, productID & "") > 0
        End Function

    End Class

End Namespace
