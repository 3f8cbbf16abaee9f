''' <summary>
''' Prints the invoices of orders, one Invoice control (Invoice1) each (see OrdersPrintPage).
''' </summary>
Public Class Orders_PrintInvoice
    Inherits OrdersPrintPage

    Protected Overrides Sub LoadOrder(ByVal item As System.Web.UI.WebControls.DataListItem, ByVal orderID As Integer)
        CType(item.FindControl("Invoice1"), Invoice).LoadOrderByID(orderID)
    End Sub

End Class
