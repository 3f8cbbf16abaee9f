Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Catalog

Namespace TorriTra.IXNOTRO.Core.CatalogServices

    ''' <summary>
    ''' What links a product to the rest of the catalog: its categories, its choices and its
    ''' property values.
    ''' </summary>
    Partial Public Class Products

        ''' <summary>
        ''' The categories the product is linked to by hand, by name, with the columns of
        ''' Categories.ListChildCategories. The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetCategories(ByVal productID As String) As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT c.ID, c.ParentID, c.Name, c.ImageURL, c.MenuOffImageURL, c.MenuOnImageURL, c.CustomPageOn, c.CustomPageURL, c.CustomPageNewWindow, c.ShowInTopMenu, c.Hidden, c.SortOrder FROM bvc_Category c INNER JOIN bvc_ProductXCategory x ON x.CategoryID = c.ID WHERE x.ProductID = @p0 ORDER BY c.Name, c.ID", productID))
        End Function

        ''' <summary>
        ''' The categories the product is not linked to, by name, with the columns of GetCategories.
        ''' The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetNOTCategories(ByVal productID As String) As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT c.ID, c.ParentID, c.Name, c.ImageURL, c.MenuOffImageURL, c.MenuOnImageURL, c.CustomPageOn, c.CustomPageURL, c.CustomPageNewWindow, c.ShowInTopMenu, c.Hidden, c.SortOrder FROM bvc_Category c WHERE c.ID NOT IN (SELECT CategoryID FROM bvc_ProductXCategory WHERE ProductID = @p0) ORDER BY c.Name, c.ID", productID))
        End Function

        Public Shared Function AddCategoryToProduct(ByVal productID As String, ByVal categoryID As String) As Boolean
            Return Categories.AddProductToCategory(CInt(categoryID), productID)
        End Function

        Public Shared Function RemoveCategoryFromProduct(ByVal productID As String, ByVal categoryID As String) As Boolean
            Return Categories.RemoveProductFromCategory(CInt(categoryID), productID)
        End Function

        ''' <summary>
        ''' Links the destination product to every category the source product is linked to, last
        ''' in each category.
        ''' </summary>
        Public Shared Function CopyCategoriesToProduct(ByVal sourceProduct As Product, ByVal destinationProduct As Product) As Boolean
            If sourceProduct Is Nothing OrElse destinationProduct Is Nothing Then Return False
            For Each r As DataRow In Db.GetTable("SELECT CategoryID FROM bvc_ProductXCategory WHERE ProductID = @p0", sourceProduct.ID).Rows
                Categories.AddProductToCategory(CInt(r("CategoryID")), destinationProduct.ID)
            Next
            Return True
        End Function

        ''' <summary>
        ''' Stores pc as a new choice (setting its ID) and adds it to the product, after the
        ''' product's other choices.
        ''' </summary>
        Public Shared Function AddProductChoice(ByVal productID As String, ByRef pc As ProductChoice) As Boolean
            If pc Is Nothing Then Return False
            If Not ProductChoices.CreateNew(pc) Then Return False
            Return AddProductChoiceByID(productID, pc.ID)
        End Function

        ''' <summary>
        ''' Adds the existing choice (usually a shared one) to the product, after its other
        ''' choices. True also when the product had it already; False when there is no such choice.
        ''' </summary>
        Public Shared Function AddProductChoiceByID(ByVal productID As String, ByVal productChoiceID As Integer) As Boolean
            If CInt(Db.Scalar("SELECT COUNT(*) FROM bvc_ProductChoice WHERE ID = @p0", productChoiceID)) = 0 Then Return False
            Db.Execute("INSERT IGNORE INTO bvc_ProductXChoice (ProductID, ChoiceID, SortOrder) SELECT @p0, @p1, COALESCE(MAX(SortOrder), 0) + 1 FROM bvc_ProductXChoice WHERE ProductID = @p0", productID, productChoiceID)
            Return True
        End Function

        ''' <summary>
        ''' Takes the choice off the product. A choice that is not shared belongs to this product
        ''' alone, so it is deleted with its items once no product has it.
        ''' </summary>
        Public Shared Function RemoveProductChoice(ByVal productID As String, ByVal productChoiceID As Integer) As Boolean
            Db.Execute("DELETE FROM bvc_ProductXChoice WHERE ProductID = @p0 AND ChoiceID = @p1", productID, productChoiceID)
            If CInt(Db.Scalar("SELECT COUNT(*) FROM bvc_ProductChoice WHERE ID = @p0 AND IsShared = 0", productChoiceID)) > 0 _
                AndAlso CInt(Db.Scalar("SELECT COUNT(*) FROM bvc_ProductXChoice WHERE ChoiceID = @p0", productChoiceID)) = 0 Then
                ProductChoices.Delete(productChoiceID)
            End If
            Return True
        End Function

        ''' <summary>
        ''' Moves the choice one place up among the product's choices (see ProductChoices.MoveUp).
        ''' </summary>
        Public Shared Function MoveProductChoiceUp(ByVal productID As String, ByVal productChoiceID As Integer) As Boolean
            Return ProductChoices.MoveUp(productID, productChoiceID)
        End Function

        ''' <summary>
        ''' Moves the choice one place down among the product's choices (see
        ''' ProductChoices.MoveDown).
        ''' </summary>
        Public Shared Function MoveProductChoiceDown(ByVal productID As String, ByVal productChoiceID As Integer) As Boolean
            Return ProductChoices.MoveDown(productID, productChoiceID)
        End Function

        ''' <summary>
        ''' Gives the destination product the source product's choices in the same order: the
        ''' shared ones themselves, and a copy (with its items) of each one that belongs to the
        ''' source product alone.
        ''' </summary>
        Public Shared Function CopyChoicesToProduct(ByVal sourceProduct As Product, ByVal destinationProduct As Product) As Boolean
            If sourceProduct Is Nothing OrElse destinationProduct Is Nothing Then Return False
            Dim dt As DataTable = Db.GetTable("SELECT c.ID, c.IsShared, c.PropertyName FROM bvc_ProductXChoice x INNER JOIN bvc_ProductChoice c ON c.ID = x.ChoiceID WHERE x.ProductID = @p0 ORDER BY x.SortOrder, c.ID", sourceProduct.ID)
            For Each r As DataRow In dt.Rows
                Dim choiceID As Integer = CInt(r("ID"))
                If CInt(r("IsShared")) = 0 Then choiceID = ProductChoices.CopyChoice(choiceID, r("PropertyName") & "")
                If choiceID > 0 Then AddProductChoiceByID(destinationProduct.ID, choiceID)
            Next
            Return True
        End Function

        ''' <summary>
        ''' The product's value of the property: the one stored for it, else the property's
        ''' default value ("" when there is no such property).
        ''' </summary>
        Public Shared Function GetPropertyValue(ByVal productID As String, ByVal propertyID As Integer) As String
            Dim r As DataRow = Db.GetRow("SELECT PropertyValue FROM bvc_ProductPropertyValue WHERE ProductID = @p0 AND PropertyID = @p1", productID, propertyID)
            If r IsNot Nothing Then Return r("PropertyValue") & ""
            Return Db.Scalar("SELECT DefaultValue FROM bvc_ProductProperty WHERE ID = @p0", propertyID) & ""
        End Function

        ''' <summary>
        ''' Stores the product's value of the property.
        ''' </summary>
        Public Shared Function SetPropertyValue(ByVal productID As String, ByVal propertyID As Integer, ByVal propertyValue As String) As Boolean
            Db.Execute("INSERT INTO bvc_ProductPropertyValue (ProductID, PropertyID, PropertyValue) VALUES (@p0, @p1, @p2) ON DUPLICATE KEY UPDATE PropertyValue = @p2", productID, propertyID, propertyValue & "")
            Return True
        End Function

        ''' <summary>
        ''' The product's value of each property of its product type, in the type's order, as
        ''' GetPropertyValue gives it. Columns: PropertyID, PropertyName, DisplayName, TypeCode,
        ''' PropertyValue. The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetAllPropertyValues(ByVal productID As String) As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT pp.ID AS PropertyID, pp.PropertyName, pp.DisplayName, pp.TypeCode, COALESCE(v.PropertyValue, pp.DefaultValue, '') AS PropertyValue " & _
                "FROM bvc_Product p INNER JOIN bvc_ProductTypeXProductProperty t ON t.ProductTypeID = p.ProductTypeID INNER JOIN bvc_ProductProperty pp ON pp.ID = t.PropertyID " & _
                "LEFT JOIN bvc_ProductPropertyValue v ON v.ProductID = p.ID AND v.PropertyID = pp.ID WHERE p.ID = @p0 ORDER BY t.SortOrder, pp.ID", productID))
        End Function

        ''' <summary>
        ''' Gives the destination product every property value stored for the source product.
        ''' </summary>
        Public Shared Function CopyPropertiesToProduct(ByVal sourceProduct As Product, ByVal destinationProduct As Product) As Boolean
            If sourceProduct Is Nothing OrElse destinationProduct Is Nothing Then Return False
            Db.Execute("REPLACE INTO bvc_ProductPropertyValue (ProductID, PropertyID, PropertyValue) SELECT @p0, PropertyID, PropertyValue FROM bvc_ProductPropertyValue WHERE ProductID = @p1", destinationProduct.ID, sourceProduct.ID)
            Return True
        End Function

        ''' <summary>
        ''' The products of the type that the store shows (active and, unless inventory is
        ''' disabled, not unavailable), in sortOrder (by name for values that name no order). The
        ''' columns of Categories.GetProducts; the table belongs to a DataSet.
        ''' </summary>
        Public Shared Function FindProductsByType(ByVal productTypeID As Integer, ByVal sortOrder As CategorySortOrder) As DataTable
            Dim c As New Catalog.Category
            c.SourceType = CategorySourceType.ProductType
            c.TypeID = productTypeID
            Return Db.InDataSet(Categories.SortProducts(Categories.ProductTable(c, True, True), sortOrder))
        End Function

    End Class

End Namespace
