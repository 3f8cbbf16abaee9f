Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Catalog

Namespace TorriTra.IXNOTRO.Core.CatalogServices

    ''' <summary>
    ''' The catalog's products (bvc_Product) and what hangs on them: related items, additional
    ''' images, files, volume prices, inventory. The members about categories, choices and
    ''' properties are in Products.Links.vb. No cache is kept, so every read comes from the
    ''' database whatever ignoreCache says.
    ''' </summary>
    Partial Public Class Products

        ''' <summary>
        ''' The bvc_Product columns an entity is saved to, ID and SKU aside; ProductValues gives the
        ''' values in this order.
        ''' </summary>
        Private Shared ReadOnly SavedColumns() As String = {"ProductName", "ShortDescription", "LongDescription", "ListPrice", "SitePrice", "SiteCost", "ImageFileSmall", "ImageFileMedium", "MetaTitle", "MetaKeywords", "MetaDescription", "Status", "ProductTypeID", "ManufacturerID", "VendorID", "TaxExempt", "TaxClass", "ShippingWeight", "ShippingLength", "ShippingWidth", "ShippingHeight", "NonShipping", "ShipSeparately", "ExtraShipFee", "DropShipMode", "GiftWrapAllowed", "MinimumQty", "VariantDisplay", "InventoryStatus", "InventoryNotAvailableStatus", "InventoryAvailableQty", "InventoryLowStockNotice", "InventoryNotAvailableMessage", "CreationDate", "UseVolumePricing"}

        ''' <summary>
        ''' The product, or Nothing when there is no product with that ID.
        ''' </summary>
        Public Shared Function GetProduct(ByVal productID As String) As Product
            Dim r As DataRow = Db.GetRow("SELECT * FROM bvc_Product WHERE ID = @p0", productID)
            If r Is Nothing Then Return Nothing
            Return FromRow(r)
        End Function

        ''' <summary>
        ''' The product; for an unknown ID an empty product whose ID is "" (the admin pages read
        ''' the ID of the result to see whether an ID is taken).
        ''' </summary>
        Public Shared Function GetProduct(ByVal productID As String, ByVal ignoreCache As Boolean) As Product
            Dim p As Product = GetProduct(productID)
            If p Is Nothing Then Return New Product
            Return p
        End Function

        ''' <summary>
        ''' The product with its type's properties, its choices (with their items) and its
        ''' inventory keys; Nothing when there is no product with that ID.
        ''' </summary>
        Public Shared Function GetProductHeavy(ByVal productID As String, ByVal ignoreCache As Boolean) As Product
            Dim p As Product = GetProduct(productID)
            If p Is Nothing Then Return Nothing
            Dim props As New ArrayList
            Dim dt As DataTable = ProductTypes.GetCurrentPropertiesAsDataTable(p.ProductTypeID)
            If dt IsNot Nothing Then
                For Each r As DataRow In dt.Rows
                    Dim prop As ProductProperty = ProductProperties.GetProperty(CInt(r("ID")))
                    If prop IsNot Nothing Then props.Add(prop)
                Next
            End If
            p.Properties = CType(props.ToArray(GetType(ProductProperty)), ProductProperty())
            Dim choices() As ProductChoice = ProductChoices.GetChoicesForProduct(p.ID)
            If choices IsNot Nothing Then p.Choices = choices
            p.InventoryKeys = ProductInventory.GetInventoryForProduct(p.ID)
            Return p
        End Function

        Private Shared Function FromRow(ByVal r As DataRow) As Product
            Dim p As New Product
            p.ID = r("ID") & ""
            p.ProductName = r("ProductName") & ""
            p.ShortDescription = r("ShortDescription") & ""
            p.LongDescription = r("LongDescription") & ""
            p.ListPrice = CDec(r("ListPrice"))
            p.SitePrice = CDec(r("SitePrice"))
            p.SiteCost = CDec(r("SiteCost"))
            p.ImageFileSmall = r("ImageFileSmall") & ""
            p.ImageFileMedium = r("ImageFileMedium") & ""
            p.MetaTitle = r("MetaTitle") & ""
            p.MetaKeywords = r("MetaKeywords") & ""
            p.MetaDescription = r("MetaDescription") & ""
            p.Status = CType(CInt(r("Status")), ProductStatus)
            p.ProductTypeID = CInt(r("ProductTypeID"))
            p.ManufacturerID = CInt(r("ManufacturerID"))
            p.VendorID = CInt(r("VendorID"))
            p.TaxExempt = (CInt(r("TaxExempt")) = 1)
            p.TaxClass = CInt(r("TaxClass"))
            p.ShippingWeight = CDbl(r("ShippingWeight"))
            p.ShippingLength = CDbl(r("ShippingLength"))
            p.ShippingWidth = CDbl(r("ShippingWidth"))
            p.ShippingHeight = CDbl(r("ShippingHeight"))
            p.NonShipping = (CInt(r("NonShipping")) = 1)
            p.ShipSeparately = (CInt(r("ShipSeparately")) = 1)
            p.ExtraShipFee = CDec(r("ExtraShipFee"))
            p.DropShipMode = CType(CInt(r("DropShipMode")), ProductDropShipMode)
            p.GiftWrapAllowed = (CInt(r("GiftWrapAllowed")) = 1)
            p.MinimumQty = CInt(r("MinimumQty"))
            p.VariantDisplay = CType(CInt(r("VariantDisplay")), VariantDisplayMode)
            p.InventoryStatus = CType(CInt(r("InventoryStatus")), ProductInventoryStatus)
            p.InventoryNotAvailableStatus = CType(CInt(r("InventoryNotAvailableStatus")), ProductInventoryStatus)
            p.InventoryAvailableQty = CInt(r("InventoryAvailableQty"))
            p.InventoryLowStockNotice = CInt(r("InventoryLowStockNotice"))
            p.InventoryNotAvailableMessage = r("InventoryNotAvailableMessage") & ""
            If r("CreationDate") Is DBNull.Value Then
                p.CreationDate = DateTime.MinValue
            Else
                p.CreationDate = CDate(r("CreationDate"))
            End If
            p.UseVolumePricing = (CInt(r("UseVolumePricing")) = 1)
            Return p
        End Function

        ''' <summary>
        ''' The entity's values in the order of SavedColumns (flags as 1/0, enums as numbers).
        ''' </summary>
        Private Shared Function ProductValues(ByVal p As Product) As ArrayList
            Dim v As New ArrayList
            v.Add(p.ProductName & "")
            v.Add(p.ShortDescription & "")
            v.Add(p.LongDescription & "")
            v.Add(p.ListPrice)
            v.Add(p.SitePrice)
            v.Add(p.SiteCost)
            v.Add(p.ImageFileSmall & "")
            v.Add(p.ImageFileMedium & "")
            v.Add(p.MetaTitle & "")
            v.Add(p.MetaKeywords & "")
            v.Add(p.MetaDescription & "")
            v.Add(CInt(p.Status))
            v.Add(p.ProductTypeID)
            v.Add(p.ManufacturerID)
            v.Add(p.VendorID)
            v.Add(If(p.TaxExempt, 1, 0))
            v.Add(p.TaxClass)
            v.Add(p.ShippingWeight)
            v.Add(p.ShippingLength)
            v.Add(p.ShippingWidth)
            v.Add(p.ShippingHeight)
            v.Add(If(p.NonShipping, 1, 0))
            v.Add(If(p.ShipSeparately, 1, 0))
            v.Add(p.ExtraShipFee)
            v.Add(CInt(p.DropShipMode))
            v.Add(If(p.GiftWrapAllowed, 1, 0))
            v.Add(p.MinimumQty)
            v.Add(CInt(p.VariantDisplay))
            v.Add(CInt(p.InventoryStatus))
            v.Add(CInt(p.InventoryNotAvailableStatus))
            v.Add(p.InventoryAvailableQty)
            v.Add(p.InventoryLowStockNotice)
            v.Add(p.InventoryNotAvailableMessage & "")
            v.Add(If(p.CreationDate = DateTime.MinValue, CObj(Nothing), p.CreationDate))
            v.Add(If(p.UseVolumePricing, 1, 0))
            Return v
        End Function

        ''' <summary>
        ''' Every product, by name. Columns: ID, SKU, Name, Description (the short one), Price (the
        ''' site price), SmallImageName, InventoryStatus. The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function ListAllProducts() As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT ID, SKU, ProductName AS Name, COALESCE(ShortDescription, '') AS Description, SitePrice AS Price, ImageFileSmall AS SmallImageName, InventoryStatus FROM bvc_Product ORDER BY ProductName, ID"))
        End Function

        ''' <summary>
        ''' Adds a new active product of the type under the ID (its SKU too), with the table's
        ''' defaults and its inventory status evaluated. Nothing when it could not be added, as
        ''' when the ID is taken.
        ''' </summary>
        Public Shared Function CreateNewProduct(ByVal newTypeID As Integer, ByVal productID As String) As Product
            Dim p As New Product
            p.ID = productID
            p.ProductTypeID = newTypeID
            p.Status = ProductStatus.Active
            p.CreationDate = DateTime.Now
            Return CreateNewProduct(p)
        End Function

        ''' <summary>
        ''' Adds the product under its ID (its SKU too), its inventory status evaluated first, and
        ''' returns it as stored. Nothing when it could not be added, as when the ID is taken.
        ''' </summary>
        Public Shared Function CreateNewProduct(ByVal p As Product) As Product
            If p Is Nothing OrElse (p.ID & "").Trim.Length = 0 Then Return Nothing
            Try
                EvaluateInventoryStatus(p)
                Dim values As ArrayList = ProductValues(p)
                values.Insert(0, p.ID)
                values.Insert(1, p.ID)
                Dim marks As New System.Text.StringBuilder
                For i As Integer = 0 To values.Count - 1
                    If i > 0 Then marks.Append(", ")
                    marks.Append("@p" & i)
                Next
                Db.Execute("INSERT INTO bvc_Product (ID, SKU, " & String.Join(", ", SavedColumns) & ") VALUES (" & marks.ToString & ")", values.ToArray)
            Catch ex As Exception
                EventLog.LogEvent(ex)
                Return Nothing
            End Try
            Return GetProduct(p.ID)
        End Function

        ''' <summary>
        ''' Saves the product's fields; False when no product has its ID.
        ''' </summary>
        Public Shared Function Update(ByVal p As Product) As Boolean
            If p Is Nothing Then Return False
            Dim values As ArrayList = ProductValues(p)
            Dim sets As New System.Text.StringBuilder
            For i As Integer = 0 To SavedColumns.Length - 1
                If i > 0 Then sets.Append(", ")
                sets.Append(SavedColumns(i) & " = @p" & i)
            Next
            values.Add(p.ID)
            Return Db.Execute("UPDATE bvc_Product SET " & sets.ToString & " WHERE ID = @p" & SavedColumns.Length, values.ToArray) > 0
        End Function

        ''' <summary>
        ''' Deletes the product with what hangs on it: its links to categories, its property values,
        ''' its own choices, inventory, related items (both ways), additional images, volume prices,
        ''' reviews and files (with their download keys and stored copies). False when there was no
        ''' such product.
        ''' </summary>
        Public Shared Function Delete(ByVal productID As String) As Boolean
            For Each r As DataRow In Db.GetTable("SELECT ID FROM bvc_ProductFile WHERE ProductID = @p0", productID).Rows
                Files.DeleteFileDownload(r("ID").ToString, productID)
            Next
            Db.Execute("DELETE FROM bvc_ProductInventory WHERE ProductID = @p0", productID)
            Db.Execute("DELETE FROM bvc_ProductRelatedItem WHERE ProductID = @p0 OR RelatedProductID = @p0", productID)
            Db.Execute("DELETE FROM bvc_ProductImage WHERE ProductID = @p0", productID)
            Db.Execute("DELETE FROM bvc_ProductVolumeDiscount WHERE ProductID = @p0", productID)
            Db.Execute("DELETE FROM bvc_ProductReview WHERE ProductID = @p0", productID)
            Db.Execute("DELETE FROM bvc_ProductXCategory WHERE ProductID = @p0", productID)
            Db.Execute("DELETE FROM bvc_ProductPropertyValue WHERE ProductID = @p0", productID)
            Db.Execute("DELETE i FROM bvc_ProductChoiceItem i JOIN bvc_ProductXChoice x ON x.ChoiceID = i.ChoiceID JOIN bvc_ProductChoice c ON c.ID = x.ChoiceID WHERE x.ProductID = @p0 AND c.IsShared = 0", productID)
            Db.Execute("DELETE c FROM bvc_ProductChoice c JOIN bvc_ProductXChoice x ON x.ChoiceID = c.ID WHERE x.ProductID = @p0 AND c.IsShared = 0", productID)
            Db.Execute("DELETE FROM bvc_ProductXChoice WHERE ProductID = @p0", productID)
            Return Db.Execute("DELETE FROM bvc_Product WHERE ID = @p0", productID) > 0
        End Function

        ''' <summary>
        ''' A new product under newID copying the product with ID id, with its categories,
        ''' choices, property values, related items, additional images, files and volume prices.
        ''' Nothing when the source is unknown or the copy could not be added.
        ''' </summary>
        Public Shared Function Clone(ByVal id As String, ByVal newID As String) As Product
            Dim source As Product = GetProduct(id)
            If source Is Nothing Then Return Nothing
            Return Clone(source, newID)
        End Function

        ''' <summary>
        ''' A new product under newID copying sourceProduct's fields, with the categories, choices,
        ''' property values, related items, additional images, files and volume prices of the
        ''' stored product sourceProduct.ID. Nothing when the copy could not be added.
        ''' </summary>
        Public Shared Function Clone(ByVal sourceProduct As Product, ByVal newID As String) As Product
            If sourceProduct Is Nothing Then Return Nothing
            Dim copy As New Product
            For Each pi As System.Reflection.PropertyInfo In GetType(Product).GetProperties()
                If pi.CanRead AndAlso pi.CanWrite Then pi.SetValue(copy, pi.GetValue(sourceProduct, Nothing), Nothing)
            Next
            copy.ID = newID
            copy.CreationDate = DateTime.Now
            Dim created As Product = CreateNewProduct(copy)
            If created Is Nothing Then Return Nothing
            CopyCategoriesToProduct(sourceProduct, created)
            CopyChoicesToProduct(sourceProduct, created)
            CopyPropertiesToProduct(sourceProduct, created)
            CopyRelatedItemsToProduct(sourceProduct, created)
            CopyExtraImagesToProduct(sourceProduct, created)
            CopyFilesToProduct(sourceProduct, created)
            CopyVolumePricesToProduct(sourceProduct, created)
            Return GetProduct(newID)
        End Function

#Region " Related items "

        ''' <summary>
        ''' The products related to the product that the store shows. Columns as
        ''' Categories.ProductColumns; the table belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetRelatedItems(ByVal productID As String) As DataTable
            Return GetRelatedItems(productID, False)
        End Function

        ''' <summary>
        ''' The products related to the product, by name; with ignoreInventory False only those
        ''' the store shows (active and, unless inventory is disabled, not unavailable). Columns as
        ''' Categories.ProductColumns; the table belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetRelatedItems(ByVal productID As String, ByVal ignoreInventory As Boolean) As DataTable
            Dim sql As String = "SELECT " & Categories.ProductColumns & " FROM bvc_ProductRelatedItem r JOIN bvc_Product p ON p.ID = r.RelatedProductID WHERE r.ProductID = @p0"
            If Not ignoreInventory Then sql &= StoreFilter()
            Return Db.InDataSet(Db.GetTable(sql & " ORDER BY p.ProductName, p.ID", productID))
        End Function

        ''' <summary>
        ''' The products not related to the product (itself left out), by name. Columns as
        ''' Categories.ProductColumns; the table belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetNOTRelatedItems(ByVal productID As String) As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT " & Categories.ProductColumns & " FROM bvc_Product p WHERE p.ID <> @p0 AND p.ID NOT IN (SELECT r.RelatedProductID FROM bvc_ProductRelatedItem r WHERE r.ProductID = @p0) ORDER BY p.ProductName, p.ID", productID))
        End Function

        ''' <summary>
        ''' Relates relatedProductID to the product (one way); adding it twice changes nothing.
        ''' </summary>
        Public Shared Function AddRelatedItemToProduct(ByVal productID As String, ByVal relatedProductID As String) As Boolean
            Db.Execute("INSERT IGNORE INTO bvc_ProductRelatedItem (ProductID, RelatedProductID) VALUES (@p0, @p1)", productID, relatedProductID)
            Return True
        End Function

        ''' <summary>
        ''' False when the item was not related to the product.
        ''' </summary>
        Public Shared Function RemoveRelatedItemFromProduct(ByVal productID As String, ByVal relatedProductID As String) As Boolean
            Return Db.Execute("DELETE FROM bvc_ProductRelatedItem WHERE ProductID = @p0 AND RelatedProductID = @p1", productID, relatedProductID) > 0
        End Function

        ''' <summary>
        ''' Relates to the destination product every product related to the source.
        ''' </summary>
        Public Shared Function CopyRelatedItemsToProduct(ByVal sourceProduct As Product, ByVal destinationProduct As Product) As Boolean
            Db.Execute("INSERT IGNORE INTO bvc_ProductRelatedItem (ProductID, RelatedProductID) SELECT @p1, RelatedProductID FROM bvc_ProductRelatedItem WHERE ProductID = @p0", sourceProduct.ID, destinationProduct.ID)
            Return True
        End Function

#End Region

#Region " Images, files and volume prices "

        ''' <summary>
        ''' The product's additional images in their sort order. Columns: ID, ProductID, FileName,
        ''' Caption, SortOrder. The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetAdditionalImagesForProduct(ByVal productID As String) As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT ID, ProductID, FileName, Caption, SortOrder FROM bvc_ProductImage WHERE ProductID = @p0 ORDER BY SortOrder, ID", productID))
        End Function

        ''' <summary>
        ''' Gives the destination product a copy of each additional image of the source.
        ''' </summary>
        Public Shared Function CopyExtraImagesToProduct(ByVal sourceProduct As Product, ByVal destinationProduct As Product) As Boolean
            Db.Execute("INSERT INTO bvc_ProductImage (ProductID, FileName, Caption, SortOrder) SELECT @p1, FileName, Caption, SortOrder FROM bvc_ProductImage WHERE ProductID = @p0 ORDER BY SortOrder, ID", sourceProduct.ID, destinationProduct.ID)
            Return True
        End Function

        ''' <summary>
        ''' Gives the destination product each downloadable file of the source, with a copy of the
        ''' stored file under the destination's name.
        ''' </summary>
        Public Shared Function CopyFilesToProduct(ByVal sourceProduct As Product, ByVal destinationProduct As Product) As Boolean
            For Each r As DataRow In Db.GetTable("SELECT FileName, Title, AvailableMinutes, MaxDownloads FROM bvc_ProductFile WHERE ProductID = @p0 ORDER BY ID", sourceProduct.ID).Rows
                Dim source As String = Files.StoredFilePath(sourceProduct.ID, r("FileName") & "")
                Dim target As String = Files.StoredFilePath(destinationProduct.ID, r("FileName") & "")
                If source.Length > 0 AndAlso System.IO.File.Exists(source) AndAlso Not System.IO.File.Exists(target) Then
                    System.IO.File.Copy(source, target)
                End If
                Files.AddNewFileDownload(destinationProduct.ID, CInt(r("AvailableMinutes")), CInt(r("MaxDownloads")), r("FileName") & "", r("Title") & "")
            Next
            Return True
        End Function

        ''' <summary>
        ''' Gives the destination product the source's volume prices.
        ''' </summary>
        Public Shared Function CopyVolumePricesToProduct(ByVal sourceProduct As Product, ByVal destinationProduct As Product) As Boolean
            Db.Execute("INSERT INTO bvc_ProductVolumeDiscount (ProductID, Qty, Price) SELECT @p1, Qty, Price FROM bvc_ProductVolumeDiscount WHERE ProductID = @p0 ORDER BY Qty", sourceProduct.ID, destinationProduct.ID)
            ProductVolumeDiscounts.UpdateUseVolumePricing(destinationProduct.ID)
            Return True
        End Function

#End Region

#Region " Searches "

        ''' <summary>
        ''' Products whose ID, SKU, name, descriptions or meta keywords contain the keyword (all of
        ''' them for an empty keyword), at most maxResults, in the sort order (by name unless a
        ''' price order is asked for). With adminSearch False only those the store shows (active
        ''' and, unless inventory is disabled, not unavailable). Columns as
        ''' Categories.ProductColumns; the table belongs to a DataSet.
        ''' </summary>
        Public Shared Function FindProductsByKeyword(ByVal keyword As String, ByVal maxResults As Integer, ByVal sortOrder As CategorySortOrder, ByVal adminSearch As Boolean) As DataTable
            Dim sql As String = "SELECT " & Categories.ProductColumns & " FROM bvc_Product p WHERE (p.ID LIKE @p0 OR p.SKU LIKE @p0 OR p.ProductName LIKE @p0 OR p.ShortDescription LIKE @p0 OR p.LongDescription LIKE @p0 OR p.MetaKeywords LIKE @p0)"
            If Not adminSearch Then sql &= StoreFilter()
            sql &= " ORDER BY " & OrderBy(sortOrder) & " LIMIT @p1"
            Return Db.InDataSet(Db.GetTable(sql, "%" & (keyword & "").Trim & "%", Math.Max(maxResults, 0)))
        End Function

        ''' <summary>
        ''' Every product of the type, by name, whatever its status. Columns as
        ''' Categories.ProductColumns; the table belongs to a DataSet.
        ''' </summary>
        Public Shared Function FindProductsByType_ADMIN(ByVal productTypeID As Integer) As DataTable
            Dim c As New Category
            c.SourceType = CategorySourceType.ProductType
            c.TypeID = productTypeID
            Return Db.InDataSet(Categories.ProductTable(c, False, False))
        End Function

        ''' <summary>
        ''' Every product of the manufacturer, by name, whatever its status; none for an empty ID (the
        ''' picker's list when it has no manufacturers). Columns as Categories.ProductColumns; the
        ''' table belongs to a DataSet.
        ''' </summary>
        Public Shared Function FindByManufacturer_Admin(ByVal manufacturerID As String) As DataTable
            Dim c As New Category
            If (manufacturerID & "").Length > 0 Then
                c.SourceType = CategorySourceType.Manufacturer
                c.ManufacturerID = CInt(manufacturerID)
            End If
            Return Db.InDataSet(Categories.ProductTable(c, False, False))
        End Function

        ''' <summary>
        ''' Every product of the vendor, by name, whatever its status; none for an empty ID (the
        ''' picker's list when it has no vendors). Columns as Categories.ProductColumns; the
        ''' table belongs to a DataSet.
        ''' </summary>
        Public Shared Function FindByVendor_Admin(ByVal vendorID As String) As DataTable
            Dim c As New Category
            If (vendorID & "").Length > 0 Then
                c.SourceType = CategorySourceType.Vendor
                c.VendorID = CInt(vendorID)
            End If
            Return Db.InDataSet(Categories.ProductTable(c, False, False))
        End Function

        ''' <summary>
        ''' The condition (after AND) on bvc_Product p for the products the store shows: active
        ''' ones that are not unavailable, unless inventory is disabled.
        ''' </summary>
        Private Shared Function StoreFilter() As String
            If WebAppSettings.DisableInventory Then Return " AND p.Status = 1"
            Return " AND p.Status = 1 AND p.InventoryStatus <> 0"
        End Function

        ''' <summary>
        ''' The ORDER BY of a product listing (columns of bvc_Product p) for the sort order.
        ''' </summary>
        Friend Shared Function OrderBy(ByVal sortOrder As CategorySortOrder) As String
            Select Case sortOrder
                Case CategorySortOrder.ProductPriceAscending
                    Return "p.SitePrice, p.ProductName, p.ID"
                Case CategorySortOrder.ProductPriceDescending
                    Return "p.SitePrice DESC, p.ProductName, p.ID"
                Case Else
                    Return "p.ProductName, p.ID"
            End Select
        End Function

#End Region

#Region " Inventory and shipping "

        ''' <summary>
        ''' Sets the product's InventoryStatus from its stock: Available when inventory is disabled
        ''' or the stock is above the low stock notice level (for a product with inventory keys,
        ''' when any key's quantity is), otherwise its InventoryNotAvailableStatus.
        ''' </summary>
        Public Shared Sub EvaluateInventoryStatus(ByRef p As Product)
            If p Is Nothing Then Exit Sub
            If WebAppSettings.DisableInventory Then
                p.InventoryStatus = ProductInventoryStatus.Available
                Exit Sub
            End If
            Dim inStock As Boolean = False
            Dim keys() As ProductInventoryKey = ProductInventory.GetInventoryForProduct(p.ID)
            If keys.Length > 0 Then
                For Each k As ProductInventoryKey In keys
                    If k.Qty > p.InventoryLowStockNotice Then inStock = True
                Next
            Else
                inStock = (p.InventoryAvailableQty > p.InventoryLowStockNotice)
            End If
            If inStock Then
                p.InventoryStatus = ProductInventoryStatus.Available
            Else
                p.InventoryStatus = p.InventoryNotAvailableStatus
            End If
        End Sub

        ''' <summary>
        ''' Evaluates the stored product's inventory status and saves it; False for an unknown
        ''' product.
        ''' </summary>
        Public Shared Function EvaluateInventoryStatusAndUpdate(ByVal productID As String) As Boolean
            Dim p As Product = GetProduct(productID)
            If p Is Nothing Then Return False
            EvaluateInventoryStatus(p)
            Db.Execute("UPDATE bvc_Product SET InventoryStatus = @p0 WHERE ID = @p1", CInt(p.InventoryStatus), p.ID)
            Return True
        End Function

        ''' <summary>
        ''' Orders the product's shipping dimensions so that the length is the longest and the
        ''' height the shortest, as carriers measure a package.
        ''' </summary>
        Public Shared Sub SortShippingSizes(ByRef p As Product)
            If p Is Nothing Then Exit Sub
            Dim sizes() As Double = {p.ShippingLength, p.ShippingWidth, p.ShippingHeight}
            Array.Sort(sizes)
            p.ShippingLength = sizes(2)
            p.ShippingWidth = sizes(1)
            p.ShippingHeight = sizes(0)
        End Sub

#End Region

    End Class

End Namespace
