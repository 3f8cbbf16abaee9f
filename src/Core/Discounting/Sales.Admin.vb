Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Discounting

Namespace TorriTra.IXNOTRO.Core.DiscountingServices

    ''' <summary>
    ''' The sales admin's part of Sales: listing, creating, saving and deleting sales, and the
    ''' products and categories a sale names.
    ''' </summary>
    Partial Public Class Sales

        Private Const SaleColumns As String = "ID, SaleType, DiscountType, Amount, AllowSaleBelowCost, StartDate, EndDate"

        ''' <summary>
        ''' Every sale, by ID.
        ''' </summary>
        Public Shared Function ListSales() As Sale()
            Return FromTable(Db.GetTable("SELECT " & SaleColumns & " FROM bvc_Sale ORDER BY ID"))
        End Function

        ''' <summary>
        ''' Every sale as a table of bvc_Sale's columns (ID, SaleType, DiscountType, Amount,
        ''' AllowSaleBelowCost, StartDate, EndDate), by ID. The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function ToDataTable() As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT " & SaleColumns & " FROM bvc_Sale ORDER BY ID"))
        End Function

        ''' <summary>
        ''' The sale with the ID, with its products and categories; Nothing when there is none.
        ''' </summary>
        Friend Shared Function GetSale(ByVal saleID As Integer) As Sale
            Dim r As DataRow = Db.GetRow("SELECT " & SaleColumns & " FROM bvc_Sale WHERE ID = @p0", saleID)
            If r Is Nothing Then Return Nothing
            Dim s As Sale = FromRow(r)
            Dim products As New ArrayList
            For Each p As DataRow In Db.GetTable("SELECT x.ProductID, COALESCE(p.ProductName, x.ProductID) AS ProductName FROM bvc_SaleXProduct x LEFT JOIN bvc_Product p ON p.ID = x.ProductID WHERE x.SaleID = @p0 ORDER BY ProductName", saleID).Rows
                Dim item As New SaleProduct
                item.ID = p("ProductID") & ""
                item.Name = p("ProductName") & ""
                products.Add(item)
            Next
            s.Products = CType(products.ToArray(GetType(SaleProduct)), SaleProduct())
            Dim categories As New ArrayList
            For Each c As DataRow In Db.GetTable("SELECT c.ID, c.Name FROM bvc_SaleXCategory x JOIN bvc_Category c ON c.ID = x.CategoryID WHERE x.SaleID = @p0 ORDER BY c.Name", saleID).Rows
                Dim category As New Catalog.Category
                category.ID = CInt(c("ID"))
                category.Name = c("Name") & ""
                categories.Add(category)
            Next
            s.Categories = CType(categories.ToArray(GetType(Catalog.Category)), Catalog.Category())
            Return s
        End Function

        ''' <summary>
        ''' Stores a new sale with these values and returns it with its ID; Nothing when it could
        ''' not be stored.
        ''' </summary>
        Public Shared Function CreateNewSale(ByVal saleType As SaleType, ByVal discountType As SaleDiscountType, ByVal allowSaleBelowCost As Boolean, ByVal amount As Decimal, ByVal startDate As Date, ByVal endDate As Date) As Sale
            Dim s As New Sale
            s.SaleType = saleType
            s.DiscountType = discountType
            s.AllowSaleBelowCost = allowSaleBelowCost
            s.Amount = amount
            s.StartDate = startDate
            s.EndDate = endDate
            If CreateNew(s) Then Return s
            Return Nothing
        End Function

        ''' <summary>
        ''' Stores the sale as a new one and sets its ID.
        ''' </summary>
        Public Shared Function CreateNew(ByRef s As Sale) As Boolean
            s.ID = Db.Insert("INSERT INTO bvc_Sale (SaleType, DiscountType, Amount, AllowSaleBelowCost, StartDate, EndDate) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)", _
                CInt(s.SaleType), CInt(s.DiscountType), s.Amount, If(s.AllowSaleBelowCost, 1, 0), s.StartDate, s.EndDate)
            Return s.ID > 0
        End Function

        ''' <summary>
        ''' Saves the sale's values (not its products and categories); False when there is no sale
        ''' with its ID.
        ''' </summary>
        Public Shared Function Update(ByRef s As Sale) As Boolean
            Return Db.Execute("UPDATE bvc_Sale SET SaleType = @p0, DiscountType = @p1, Amount = @p2, AllowSaleBelowCost = @p3, StartDate = @p4, EndDate = @p5 WHERE ID = @p6", _
                CInt(s.SaleType), CInt(s.DiscountType), s.Amount, If(s.AllowSaleBelowCost, 1, 0), s.StartDate, s.EndDate, s.ID) > 0
        End Function

        ''' <summary>
        ''' Deletes the sale with its products and categories; False when there was no such sale.
        ''' </summary>
        Public Shared Function DeleteSale(ByVal saleID As Integer) As Boolean
            Db.Execute("DELETE FROM bvc_SaleXProduct WHERE SaleID = @p0", saleID)
            Db.Execute("DELETE FROM bvc_SaleXCategory WHERE SaleID = @p0", saleID)
            Return Db.Execute("DELETE FROM bvc_Sale WHERE ID = @p0", saleID) > 0
        End Function

        ''' <summary>
        ''' Names the product in the sale; naming it twice keeps one.
        ''' </summary>
        Public Shared Function AddProductToSale(ByVal productID As String, ByVal saleID As Integer) As Boolean
            Db.Execute("INSERT IGNORE INTO bvc_SaleXProduct (SaleID, ProductID) VALUES (@p0, @p1)", saleID, productID)
            Return True
        End Function

        ''' <summary>
        ''' Names each of the products in the sale.
        ''' </summary>
        Public Shared Function AddProductsToSale(ByVal productID() As String, ByVal saleID As Integer) As Boolean
            For Each id As String In productID
                AddProductToSale(id, saleID)
            Next
            Return True
        End Function

        ''' <summary>
        ''' Takes the product out of the sale.
        ''' </summary>
        Public Shared Function RemoveProductFromSale(ByVal productID As String, ByVal saleID As Integer) As Boolean
            Db.Execute("DELETE FROM bvc_SaleXProduct WHERE SaleID = @p0 AND ProductID = @p1", saleID, productID)
            Return True
        End Function

        ''' <summary>
        ''' Takes each of the products out of the sale.
        ''' </summary>
        Public Shared Function RemoveProductsFromSale(ByVal productID() As String, ByVal saleID As Integer) As Boolean
            For Each id As String In productID
                RemoveProductFromSale(id, saleID)
            Next
            Return True
        End Function

        ''' <summary>
        ''' Names the category in the sale; naming it twice keeps one.
        ''' </summary>
        Public Shared Function AddCategoryToSale(ByVal categoryID As Integer, ByVal saleID As Integer) As Boolean
            Db.Execute("INSERT IGNORE INTO bvc_SaleXCategory (SaleID, CategoryID) VALUES (@p0, @p1)", saleID, categoryID)
            Return True
        End Function

        ''' <summary>
        ''' Names each of the categories in the sale.
        ''' </summary>
        Public Shared Function AddCategoriesToSale(ByVal categoryID() As Integer, ByVal saleID As Integer) As Boolean
            For Each id As Integer In categoryID
                AddCategoryToSale(id, saleID)
            Next
            Return True
        End Function

        ''' <summary>
        ''' Takes the category out of the sale.
        ''' </summary>
        Public Shared Function RemoveCategoryFromSale(ByVal categoryID As Integer, ByVal saleID As Integer) As Boolean
            Db.Execute("DELETE FROM bvc_SaleXCategory WHERE SaleID = @p0 AND CategoryID = @p1", saleID, categoryID)
            Return True
        End Function

        ''' <summary>
        ''' Takes each of the categories out of the sale.
        ''' </summary>
        Public Shared Function RemoveCategoriesFromSale(ByVal categoryID() As Integer, ByVal saleID As Integer) As Boolean
            For Each id As Integer In categoryID
                RemoveCategoryFromSale(id, saleID)
            Next
            Return True
        End Function

        Private Shared Function FromTable(ByVal dt As DataTable) As Sale()
            Dim list As New ArrayList
            For Each r As DataRow In dt.Rows
                list.Add(FromRow(r))
            Next
            Return CType(list.ToArray(GetType(Sale)), Sale())
        End Function

        Private Shared Function FromRow(ByVal r As DataRow) As Sale
            Dim s As New Sale
            s.ID = CInt(r("ID"))
            s.SaleType = CType(CInt(r("SaleType")), SaleType)
            s.DiscountType = CType(CInt(r("DiscountType")), SaleDiscountType)
            s.Amount = CDec(r("Amount"))
            s.AllowSaleBelowCost = (CInt(r("AllowSaleBelowCost")) = 1)
            s.StartDate = CDate(r("StartDate"))
            s.EndDate = CDate(r("EndDate"))
            Return s
        End Function

    End Class

End Namespace
