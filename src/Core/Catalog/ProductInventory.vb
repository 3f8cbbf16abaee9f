Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Catalog

Namespace TorriTra.IXNOTRO.Core.CatalogServices

    ''' <summary>
    ''' Stock levels of the catalog's products. A product's own quantity is its
    ''' InventoryAvailableQty; a product with choices also has one inventory key per combination of
    ''' its choices' items (bvc_ProductInventory), each with its quantity and SKU.
    ''' </summary>
    Public Class ProductInventory

        ''' <summary>
        ''' Mails the list of products whose available quantity has fallen to their low stock notice
        ''' level. False when the mail could not be sent.
        ''' </summary>
        Public Shared Function EmailLowStockReport(ByVal recipientEmail As String) As Boolean
            Dim dt As DataTable = Db.GetTable("SELECT SKU, ProductName, InventoryAvailableQty FROM bvc_Product WHERE InventoryAvailableQty <= InventoryLowStockNotice ORDER BY ProductName")
            Dim body As New System.Text.StringBuilder("Products low in stock:" & vbCrLf)
            For Each r As DataRow In dt.Rows
                body.Append(r("SKU")).Append(" ").Append(r("ProductName")).Append(": ").Append(r("InventoryAvailableQty")).Append(vbCrLf)
            Next
            Try
                Dim sender As String = If(WebAppSettings.ContactEmail.Trim.Length > 0, WebAppSettings.ContactEmail, recipientEmail)
                Dim m As New System.Net.Mail.MailMessage(sender, recipientEmail, WebAppSettings.SiteName & " Low Stock Report", body.ToString)
                Call New System.Net.Mail.SmtpClient().Send(m)
                Return True
            Catch ex As Exception
                EventLog.LogEvent(ex)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The product's inventory keys (an empty array when it has none).
        ''' </summary>
        Public Shared Function GetInventoryForProduct(ByVal productID As String) As ProductInventoryKey()
            Dim dt As DataTable = GetInventoryForProductAsDataTable(productID)
            Dim result(dt.Rows.Count - 1) As ProductInventoryKey
            For i As Integer = 0 To dt.Rows.Count - 1
                Dim r As DataRow = dt.Rows(i)
                Dim k As New ProductInventoryKey
                k.ID = CInt(r("ID"))
                k.ProductID = r("ProductID") & ""
                k.InventoryKey = r("InventoryKey") & ""
                k.Qty = CInt(r("Qty"))
                k.SKU = r("SKU") & ""
                result(i) = k
            Next
            Return result
        End Function

        ''' <summary>
        ''' The product's inventory keys. Columns: ID, ProductID, InventoryKey, Qty, SKU. The table
        ''' belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetInventoryForProductAsDataTable(ByVal productID As String) As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT ID, ProductID, InventoryKey, Qty, SKU FROM bvc_ProductInventory WHERE ProductID = @p0 ORDER BY ID", productID))
        End Function

        ''' <summary>
        ''' Stores the key's quantity and SKU, replacing those of the same product and key if it is
        ''' already there, and sets pik.ID.
        ''' </summary>
        Public Shared Function CreateNew(ByRef pik As ProductInventoryKey) As Boolean
            If Not CreateNew(pik.ProductID, pik.InventoryKey, pik.Qty, pik.SKU) Then Return False
            pik.ID = CInt(Db.Scalar("SELECT ID FROM bvc_ProductInventory WHERE ProductID = @p0 AND InventoryKey = @p1", pik.ProductID, pik.InventoryKey))
            Return True
        End Function

        ''' <summary>
        ''' Stores the quantity and SKU of the product's key, replacing those already there for
        ''' the same key.
        ''' </summary>
        Public Shared Function CreateNew(ByVal productID As String, ByVal inventoryKey As String, ByVal qty As Integer, ByVal sku As String) As Boolean
            Db.Execute("INSERT INTO bvc_ProductInventory (ProductID, InventoryKey, Qty, SKU) VALUES (@p0, @p1, @p2, @p3) ON DUPLICATE KEY UPDATE Qty = VALUES(Qty), SKU = VALUES(SKU)", productID, inventoryKey, qty, sku & "")
            Return True
        End Function

        ''' <summary>
        ''' Saves the key's quantity and SKU; False when the product has no such key.
        ''' </summary>
        Public Shared Function Update(ByRef pik As ProductInventoryKey) As Boolean
            Return Update(pik.ProductID, pik.InventoryKey, pik.Qty, pik.SKU)
        End Function

        ''' <summary>
        ''' Saves the quantity and SKU of the product's key; False when the product has no such key.
        ''' </summary>
        Public Shared Function Update(ByVal productID As String, ByVal inventoryKey As String, ByVal qty As Integer, ByVal sku As String) As Boolean
            Return Db.Execute("UPDATE bvc_ProductInventory SET Qty = @p2, SKU = @p3 WHERE ProductID = @p0 AND InventoryKey = @p1", productID, inventoryKey, qty, sku & "") > 0
        End Function

        ''' <summary>
        ''' Removes every inventory key of the product.
        ''' </summary>
        Public Shared Function DeleteForProduct(ByVal productID As String) As Boolean
            Db.Execute("DELETE FROM bvc_ProductInventory WHERE ProductID = @p0", productID)
            Return True
        End Function

        ''' <summary>
        ''' Adds adjustment (negative to take away) to the product's own quantity and evaluates its
        ''' inventory status again; False for an unknown product.
        ''' </summary>
        Public Shared Function AdjustProductInventory(ByVal productID As String, ByVal adjustment As Integer) As Boolean
            If Db.Execute("UPDATE bvc_Product SET InventoryAvailableQty = InventoryAvailableQty + @p0 WHERE ID = @p1", adjustment, productID) = 0 Then Return False
            Return Products.EvaluateInventoryStatusAndUpdate(productID)
        End Function

        ''' <summary>
        ''' Adds adjustment (negative to take away) to the quantity of the product's key and
        ''' evaluates the product's inventory status again; False when the product has no such key.
        ''' </summary>
        Public Shared Function AdjustProductKeyInventory(ByVal productID As String, ByVal inventoryKey As String, ByVal adjustment As Integer) As Boolean
            If Db.Execute("UPDATE bvc_ProductInventory SET Qty = Qty + @p0 WHERE ProductID = @p1 AND InventoryKey = @p2", adjustment, productID, inventoryKey) = 0 Then Return False
            Return Products.EvaluateInventoryStatusAndUpdate(productID)
        End Function

        ''' <summary>
        ''' Sets the product's own quantity and evaluates its inventory status again; False for an
        ''' unknown product.
        ''' </summary>
        Public Shared Function SetProductInventoryTo(ByVal productID As String, ByVal qty As Integer) As Boolean
            If Db.Execute("UPDATE bvc_Product SET InventoryAvailableQty = @p0 WHERE ID = @p1", qty, productID) = 0 Then Return False
            Return Products.EvaluateInventoryStatusAndUpdate(productID)
        End Function

    End Class

End Namespace
