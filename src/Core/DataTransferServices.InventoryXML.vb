Imports System.Xml
Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.CatalogServices

Namespace TorriTra.IXNOTRO.Core

    ''' <summary>
    ''' Moving store data in and out as XML.
    ''' </summary>
    Partial Public Class DataTransferServices

        ''' <summary>
        ''' The stock of every product as XML text, and back:
        ''' &lt;Inventory&gt;&lt;Product ID="..." ProductName="..." AvailableQty="5" LowStockNotice="1"&gt;
        ''' &lt;Key InventoryKey="..." Qty="2" SKU="..." /&gt;&lt;/Product&gt;&lt;/Inventory&gt;.
        ''' ProductName is there for reading only.
        ''' </summary>
        Public Class InventoryXML

            ''' <summary>
            ''' Every product's quantity and low stock notice level with its inventory keys, by
            ''' product ID.
            ''' </summary>
            Public Shared Function ExportInventoryXML() As String
                Dim sb As New System.Text.StringBuilder
                Dim settings As New XmlWriterSettings
                settings.Indent = True
                settings.OmitXmlDeclaration = True
                Using w As XmlWriter = XmlWriter.Create(sb, settings)
                    w.WriteStartElement("Inventory")
                    For Each r As DataRow In Db.GetTable("SELECT ID, ProductName, InventoryAvailableQty, InventoryLowStockNotice FROM bvc_Product ORDER BY ID").Rows
                        w.WriteStartElement("Product")
                        w.WriteAttributeString("ID", r("ID") & "")
                        w.WriteAttributeString("ProductName", r("ProductName") & "")
                        w.WriteAttributeString("AvailableQty", r("InventoryAvailableQty").ToString)
                        w.WriteAttributeString("LowStockNotice", r("InventoryLowStockNotice").ToString)
                        For Each k As Catalog.ProductInventoryKey In ProductInventory.GetInventoryForProduct(r("ID") & "")
                            w.WriteStartElement("Key")
                            w.WriteAttributeString("InventoryKey", k.InventoryKey)
                            w.WriteAttributeString("Qty", k.Qty.ToString)
                            w.WriteAttributeString("SKU", k.SKU)
                            w.WriteEndElement()
                        Next
                        w.WriteEndElement()
                    Next
                    w.WriteEndElement()
                End Using
                Return sb.ToString
            End Function

            ''' <summary>
            ''' Sets the stock of each product in the XML (ExportInventoryXML's format): its
            ''' quantity, its low stock notice level where given, and each key given (added when
            ''' new), then evaluates its inventory status. False when the text is not that XML or
            ''' names a product the store does not have (the others are still imported).
            ''' </summary>
            Public Shared Function ImportInventoryXML(ByVal xml As String) As Boolean
                Dim doc As New XmlDocument
                Try
                    doc.LoadXml(xml)
                Catch ex As XmlException
                    Return False
                End Try
                If doc.DocumentElement Is Nothing OrElse doc.DocumentElement.Name <> "Inventory" Then Return False
                Dim success As Boolean = True
                For Each pe As XmlElement In doc.DocumentElement.SelectNodes("Product")
                    Dim productID As String = pe.GetAttribute("ID")
                    If Not ProductInventory.SetProductInventoryTo(productID, CInt(pe.GetAttribute("AvailableQty"))) Then
                        success = False
                        Continue For
                    End If
                    If pe.HasAttribute("LowStockNotice") Then
                        Db.Execute("UPDATE bvc_Product SET InventoryLowStockNotice = @p0 WHERE ID = @p1", CInt(pe.GetAttribute("LowStockNotice")), productID)
                    End If
                    For Each ke As XmlElement In pe.SelectNodes("Key")
                        ProductInventory.CreateNew(productID, ke.GetAttribute("InventoryKey"), CInt(ke.GetAttribute("Qty")), ke.GetAttribute("SKU"))
                    Next
                    Products.EvaluateInventoryStatusAndUpdate(productID)
                Next
                Return success
            End Function

        End Class

    End Class

End Namespace
