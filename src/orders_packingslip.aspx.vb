''' <summary>
''' Prints the packing slips of orders, one PackingSlip control (PackingSlip1) each (see OrdersPrintPage).
''' </summary>
Public Class Orders_PackingSlip
    Inherits OrdersPrintPage

    Protected Overrides Sub LoadOrder(ByVal item As System.Web.UI.WebControls.DataListItem, ByVal orderID As Integer)
        CType(item.FindControl("PackingSlip1"), PackingSlip).LoadOrderByID(orderID)
    End Sub

End Class
