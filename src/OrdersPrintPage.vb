Imports TorriTra.IXNOTRO.Core

''' <summary>
''' A page that prints one control per order in DataList1: the orders whose IDs are in list
''' (comma-separated), or else those whose order numbers run from start to end.
''' </summary>
Public MustInherit Class OrdersPrintPage
    Inherits System.Web.UI.Page

    Protected WithEvents DataList1 As System.Web.UI.WebControls.DataList

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.AdminAccess)
        SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.ViewOrders)
        If Not Page.IsPostBack Then
            Dim orderIDs As New ArrayList
            If Request.Params("list") Is Nothing Then
                For Each row As DataRow In OrderServices.OrderHistory.FindOrderRange(CInt(Val(Request.Params("start") & "")), CInt(Val(Request.Params("end") & ""))).Tables(0).Rows
                    orderIDs.Add(CInt(row("ID")))
                Next
            Else
                For Each id As String In Request.Params("list").Split(","c)
                    orderIDs.Add(CInt(id))
                Next
            End If
            DataList1.DataSource = orderIDs
            DataList1.DataBind()
        End If
    End Sub

    Private Sub DataList1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataListItemEventArgs) Handles DataList1.ItemDataBound
        If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then
            LoadOrder(e.Item, CInt(e.Item.DataItem))
        End If
    End Sub

    ''' <summary>Loads the order into the item's print control.</summary>
    Protected MustOverride Sub LoadOrder(ByVal item As System.Web.UI.WebControls.DataListItem, ByVal orderID As Integer)

End Class
