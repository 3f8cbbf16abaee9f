Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Catalog

Namespace TorriTra.IXNOTRO.Core.CatalogServices

    ''' <summary>
    ''' The categories of the catalog (bvc_Category) and the products linked to them by hand
    ''' (bvc_ProductXCategory).
    ''' </summary>
    Public Class Categories

        Private Const ListColumns As String = "ID, ParentID, Name, ImageURL, MenuOffImageURL, MenuOnImageURL, CustomPageOn, CustomPageURL, CustomPageNewWindow, ShowInTopMenu, Hidden, SortOrder"

        Private Const AllColumns As String = "ID, ParentID, Name, COALESCE(Description, '') AS Description, MetaTitle, MetaKeywords, MetaDescription, ImageURL, BannerImageURL, MenuOffImageURL, MenuOnImageURL, SourceType, DisplayType, PriceRangeLow, PriceRangeHigh, ManufacturerID, VendorID, TypeID, GridColumns, GridRows, ListSize, DetailListSize, LatestProductCount, ShowDescription, ShowTitle, CustomPageOn, CustomPageURL, CustomPageNewWindow, ShowInTopMenu, Hidden, SortOrder"

        ''' <summary>
        ''' The columns of the product listings: ID, SKU, ProductName, ShortDescription, ListPrice,
        ''' SitePrice, ImageFileSmall, Status, ProductTypeID, ManufacturerID, VendorID,
        ''' InventoryStatus, InventoryAvailableQty, and ChoiceCount (how many choices the product
        ''' has).
        ''' </summary>
        Friend Const ProductColumns As String = "p.ID, p.SKU, p.ProductName, COALESCE(p.ShortDescription, '') AS ShortDescription, p.ListPrice, p.SitePrice, p.ImageFileSmall, p.Status, p.ProductTypeID, p.ManufacturerID, p.VendorID, p.InventoryStatus, p.InventoryAvailableQty, (SELECT COUNT(*) FROM bvc_ProductXChoice pc WHERE pc.ProductID = p.ID) AS ChoiceCount"

        ''' <summary>
        ''' The category, or Nothing when there is no category with that ID.
        ''' </summary>
        Public Shared Function GetCategory(ByVal categoryID As Integer) As Catalog.Category
            Dim r As DataRow = Db.GetRow("SELECT " & AllColumns & " FROM bvc_Category WHERE ID = @p0", categoryID)
            If r Is Nothing Then Return Nothing
            Dim c As New Catalog.Category
            c.ID = CInt(r("ID"))
            c.ParentID = CInt(r("ParentID"))
            c.Name = r("Name") & ""
            c.Description = r("Description") & ""
            c.MetaTitle = r("MetaTitle") & ""
            c.MetaKeywords = r("MetaKeywords") & ""
            c.MetaDescription = r("MetaDescription") & ""
            c.ImageURL = r("ImageURL") & ""
            c.BannerImageURL = r("BannerImageURL") & ""
            c.MenuOffImageURL = r("MenuOffImageURL") & ""
            c.MenuOnImageURL = r("MenuOnImageURL") & ""
            c.SourceType = CType(CInt(r("SourceType")), CategorySourceType)
            c.DisplayType = CType(CInt(r("DisplayType")), CategoryDisplayType)
            c.PriceRangeLow = CDec(r("PriceRangeLow"))
            c.PriceRangeHigh = CDec(r("PriceRangeHigh"))
            c.ManufacturerID = CInt(r("ManufacturerID"))
            c.VendorID = CInt(r("VendorID"))
            c.TypeID = CInt(r("TypeID"))
            c.GridColumns = CInt(r("GridColumns"))
            c.GridRows = CInt(r("GridRows"))
            c.ListSize = CInt(r("ListSize"))
            c.DetailListSize = CInt(r("DetailListSize"))
            c.LatestProductCount = CInt(r("LatestProductCount"))
            c.ShowDescription = (CInt(r("ShowDescription")) = 1)
            c.ShowTitle = (CInt(r("ShowTitle")) = 1)
            c.CustomPageOn = (CInt(r("CustomPageOn")) = 1)
            c.CustomPageURL = r("CustomPageURL") & ""
            c.CustomPageOpenInNewWindow = (CInt(r("CustomPageNewWindow")) = 1)
            c.ShowInTopMenu = (CInt(r("ShowInTopMenu")) = 1)
            c.Hidden = (CInt(r("Hidden")) = 1)
            c.SortOrder = CInt(r("SortOrder"))
            Return c
        End Function

        ''' <summary>
        ''' The categories directly under parentID (0 for the top level), hidden ones included, in
        ''' their sort order. Columns: ID, ParentID, Name, ImageURL, MenuOffImageURL, MenuOnImageURL,
        ''' CustomPageOn, CustomPageURL, CustomPageNewWindow, ShowInTopMenu, Hidden (flags 1/0),
        ''' SortOrder. The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function ListChildCategories(ByVal parentID As Integer) As DataTable
            Return Db.InDataSet(ChildTable(parentID, "Children"))
        End Function

        ''' <summary>
        ''' Three tables around a category, with ListChildCategories' columns: Tables(0) "Parent"
        ''' holds its parent (no row at the top level), Tables(1) "Neighbors" the categories under
        ''' that same parent, itself included, and Tables(2) "Children" the categories under it. For
        ''' 0 or an unknown ID, the top level is both the neighbors and the children.
        ''' </summary>
        Public Shared Function ListNeighborCategories(ByVal categoryID As Integer) As DataSet
            Dim parentID As Integer = 0
            Dim o As Object = Db.Scalar("SELECT ParentID FROM bvc_Category WHERE ID = @p0", categoryID)
            If o IsNot Nothing Then parentID = CInt(o)
            Dim ds As New DataSet
            Dim parent As DataTable = Db.GetTable("SELECT " & ListColumns & " FROM bvc_Category WHERE ID = @p0", parentID)
            parent.TableName = "Parent"
            ds.Tables.Add(parent)
            ds.Tables.Add(ChildTable(parentID, "Neighbors"))
            ds.Tables.Add(ChildTable(If(o Is Nothing, 0, categoryID), "Children"))
            Return ds
        End Function

        Private Shared Function ChildTable(ByVal parentID As Integer, ByVal tableName As String) As DataTable
            Dim dt As DataTable = Db.GetTable("SELECT " & ListColumns & " FROM bvc_Category WHERE ParentID = @p0 ORDER BY SortOrder, ID", parentID)
            dt.TableName = tableName
            Return dt
        End Function

        ''' <summary>
        ''' Every category, with ListChildCategories' columns, parent by parent in their sort order.
        ''' The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function ListAllCategories() As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT " & ListColumns & " FROM bvc_Category ORDER BY ParentID, SortOrder, ID"))
        End Function

        ''' <summary>
        ''' Every category as a tree: each category followed by the categories under it, each level
        ''' in its sort order. ListChildCategories' columns plus Depth (0 for the top level, 1 under
        ''' it...), by which callers indent the names. Categories whose parent no longer exists are
        ''' left out. The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetFullCategoryTree() As DataTable
            Dim all As DataTable = Db.GetTable("SELECT " & ListColumns & " FROM bvc_Category ORDER BY SortOrder, ID")
            Dim tree As DataTable = all.Clone()
            tree.Columns.Add("Depth", GetType(Integer))
            AddTreeLevel(all, tree, 0, 0)
            Return Db.InDataSet(tree)
        End Function

        Private Shared Sub AddTreeLevel(ByVal all As DataTable, ByVal tree As DataTable, ByVal parentID As Integer, ByVal depth As Integer)
            For Each r As DataRow In all.Select("ParentID = " & parentID, "SortOrder, ID")
                Dim n As DataRow = tree.NewRow()
                For Each col As DataColumn In all.Columns
                    n(col.ColumnName) = r(col.ColumnName)
                Next
                n("Depth") = depth
                tree.Rows.Add(n)
                ' A category that names itself (or a loop of categories) as parent would never end.
                If depth < 100 AndAlso CInt(r("ID")) <> parentID Then AddTreeLevel(all, tree, CInt(r("ID")), depth + 1)
            Next
        End Sub

        ''' <summary>
        ''' True when a category of that name (case ignored) already stands directly under parentID.
        ''' </summary>
        Public Shared Function CategoryNameAlreadyExists(ByVal categoryName As String, ByVal parentID As Integer) As Boolean
            Return CInt(Db.Scalar("SELECT COUNT(*) FROM bvc_Category WHERE ParentID = @p0 AND LOWER(Name) = LOWER(@p1)", parentID, (categoryName & "").Trim)) > 0
        End Function

        ''' <summary>
        ''' Creates a category of that name under parentID, last among its neighbours, with the
        ''' default settings. Returns it, or Nothing when it could not be created.
        ''' </summary>
        Public Shared Function CreateNewCategory(ByVal name As String, ByVal parentID As Integer) As Catalog.Category
            Dim c As New Catalog.Category
            c.Name = name & ""
            c.ParentID = parentID
            If CreateNewCategory(c) Then Return GetCategory(c.ID)
            Return Nothing
        End Function

        ''' <summary>
        ''' Stores the category as a new one, last among the categories under its parent, and sets
        ''' its ID and SortOrder. False when it could not be stored.
        ''' </summary>
        Public Shared Function CreateNewCategory(ByVal c As Catalog.Category) As Boolean
            If c Is Nothing Then Return False
            Try
                c.SortOrder = NextSortOrder(c.ParentID)
                c.ID = Db.Insert("INSERT INTO bvc_Category (ParentID, Name, Description, MetaTitle, MetaKeywords, MetaDescription, ImageURL, BannerImageURL, MenuOffImageURL, MenuOnImageURL, SourceType, DisplayType, PriceRangeLow, PriceRangeHigh, ManufacturerID, VendorID, TypeID, GridColumns, GridRows, ListSize, DetailListSize, LatestProductCount, ShowDescription, ShowTitle, CustomPageOn, CustomPageURL, CustomPageNewWindow, ShowInTopMenu, Hidden, SortOrder) " & _
                    "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16, @p17, @p18, @p19, @p20, @p21, @p22, @p23, @p24, @p25, @p26, @p27, @p28, @p29)", _
                    FieldValues(c))
                Return c.ID > 0
            Catch ex As Exception
                EventLog.LogEvent(ex)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Saves every field of the category. False when no category has its ID.
        ''' </summary>
        Public Shared Function UpdateCategory(ByVal c As Catalog.Category) As Boolean
            If c Is Nothing Then Return False
            Dim args As New ArrayList(FieldValues(c))
            args.Add(c.ID)
            Db.Execute("UPDATE bvc_Category SET ParentID = @p0, Name = @p1, Description = @p2, MetaTitle = @p3, MetaKeywords = @p4, MetaDescription = @p5, ImageURL = @p6, BannerImageURL = @p7, MenuOffImageURL = @p8, MenuOnImageURL = @p9, SourceType = @p10, DisplayType = @p11, PriceRangeLow = @p12, PriceRangeHigh = @p13, ManufacturerID = @p14, VendorID = @p15, TypeID = @p16, GridColumns = @p17, GridRows = @p18, ListSize = @p19, DetailListSize = @p20, LatestProductCount = @p21, ShowDescription = @p22, ShowTitle = @p23, CustomPageOn = @p24, CustomPageURL = @p25, CustomPageNewWindow = @p26, ShowInTopMenu = @p27, Hidden = @p28, SortOrder = @p29 WHERE ID = @p30", _
                args.ToArray())
            Return CInt(Db.Scalar("SELECT COUNT(*) FROM bvc_Category WHERE ID = @p0", c.ID)) > 0
        End Function

        Private Shared Function FieldValues(ByVal c As Catalog.Category) As Object()
            Return New Object() {c.ParentID, c.Name & "", c.Description & "", c.MetaTitle & "", c.MetaKeywords & "", c.MetaDescription & "", _
                c.ImageURL & "", c.BannerImageURL & "", c.MenuOffImageURL & "", c.MenuOnImageURL & "", CInt(c.SourceType), CInt(c.DisplayType), _
                c.PriceRangeLow, c.PriceRangeHigh, c.ManufacturerID, c.VendorID, c.TypeID, c.GridColumns, c.GridRows, c.ListSize, c.DetailListSize, _
                c.LatestProductCount, Flag(c.ShowDescription), Flag(c.ShowTitle), Flag(c.CustomPageOn), c.CustomPageURL & "", _
                Flag(c.CustomPageOpenInNewWindow), Flag(c.ShowInTopMenu), Flag(c.Hidden), c.SortOrder}
        End Function

        Private Shared Function Flag(ByVal b As Boolean) As Integer
            Return If(b, 1, 0)
        End Function

        Private Shared Function NextSortOrder(ByVal parentID As Integer) As Integer
            Return CInt(Db.Scalar("SELECT COALESCE(MAX(SortOrder), 0) + 1 FROM bvc_Category WHERE ParentID = @p0", parentID))
        End Function

        ''' <summary>
        ''' Deletes the category and its links to products (the products stay). Categories under it
        ''' move up to its parent, so none is left without one. False when there was no such
        ''' category.
        ''' </summary>
        Public Shared Function DeleteCategory(ByVal categoryID As Integer) As Boolean
            Dim c As Catalog.Category = GetCategory(categoryID)
            If c Is Nothing Then Return False
            Return DeleteCategory(c)
        End Function

        ''' <summary>
        ''' Deletes the category with c's ID, as DeleteCategory(categoryID) does.
        ''' </summary>
        Public Shared Function DeleteCategory(ByVal c As Catalog.Category) As Boolean
            If c Is Nothing Then Return False
            Dim parentID As Object = Db.Scalar("SELECT ParentID FROM bvc_Category WHERE ID = @p0", c.ID)
            If parentID Is Nothing Then Return False
            Db.Execute("UPDATE bvc_Category SET ParentID = @p0 WHERE ParentID = @p1 AND ID <> @p1", CInt(parentID), c.ID)
            Db.Execute("DELETE FROM bvc_ProductXCategory WHERE CategoryID = @p0", c.ID)
            Return Db.Execute("DELETE FROM bvc_Category WHERE ID = @p0", c.ID) > 0
        End Function

        ''' <summary>
        ''' Deletes every category of the store and every link of a product to a category (the
        ''' products stay).
        ''' </summary>
        Public Shared Function DeleteAllCategoriesFromSite() As Boolean
            Db.Execute("DELETE FROM bvc_ProductXCategory")
            Db.Execute("DELETE FROM bvc_Category")
            Return True
        End Function

        ''' <summary>
        ''' Gives the categories under oldParentID whose ID is startingCategoryID or higher the
        ''' parent newParentID; categories made before startingCategoryID keep theirs. This lets
        ''' categories created in one run (from startingCategoryID on) that still point to a
        ''' parent's former ID be pointed to the parent's new one.
        ''' </summary>
        Public Shared Function ChangeParentIDs(ByVal oldParentID As Integer, ByVal newParentID As Integer, ByVal startingCategoryID As Integer) As Boolean
            Db.Execute("UPDATE bvc_Category SET ParentID = @p0 WHERE ParentID = @p1 AND ID >= @p2", newParentID, oldParentID, startingCategoryID)
            Return True
        End Function

        ''' <summary>
        ''' Moves the category one place up among the categories under its parent (it swaps sort
        ''' order with the one before it). False when it is first already or not found.
        ''' </summary>
        Public Shared Function MoveCategoryUp(ByVal categoryID As Integer) As Boolean
            Return MoveCategory(categoryID, -1)
        End Function

        ''' <summary>
        ''' MoveCategoryUp for c; c's SortOrder is set to its new place.
        ''' </summary>
        Public Shared Function MoveCategoryUp(ByRef c As Catalog.Category) As Boolean
            If c Is Nothing Then Return False
            Dim moved As Boolean = MoveCategory(c.ID, -1)
            If moved Then c.SortOrder = CInt(Db.Scalar("SELECT SortOrder FROM bvc_Category WHERE ID = @p0", c.ID))
            Return moved
        End Function

        ''' <summary>
        ''' Moves the category one place down among the categories under its parent (it swaps sort
        ''' order with the one after it). False when it is last already or not found.
        ''' </summary>
        Public Shared Function MoveCategoryDown(ByVal categoryID As Integer) As Boolean
            Return MoveCategory(categoryID, 1)
        End Function

        ''' <summary>
        ''' MoveCategoryDown for c; c's SortOrder is set to its new place.
        ''' </summary>
        Public Shared Function MoveCategoryDown(ByRef c As Catalog.Category) As Boolean
            If c Is Nothing Then Return False
            Dim moved As Boolean = MoveCategory(c.ID, 1)
            If moved Then c.SortOrder = CInt(Db.Scalar("SELECT SortOrder FROM bvc_Category WHERE ID = @p0", c.ID))
            Return moved
        End Function

        Private Shared Function MoveCategory(ByVal categoryID As Integer, ByVal direction As Integer) As Boolean
            Dim parentID As Object = Db.Scalar("SELECT ParentID FROM bvc_Category WHERE ID = @p0", categoryID)
            If parentID Is Nothing Then Return False
            Dim dt As DataTable = Db.GetTable("SELECT ID FROM bvc_Category WHERE ParentID = @p0 ORDER BY SortOrder, ID", CInt(parentID))
            Return SwapInOrder(dt, categoryID, direction, "UPDATE bvc_Category SET SortOrder = @p0 WHERE ID = @p1")
        End Function

        ''' <summary>
        ''' Swaps the row with that ID (column 0 of dt, in the current order) with its neighbour
        ''' before (direction -1) or after (1), and writes every row's place (1, 2, ...) with
        ''' updateSql (@p0 the place, @p1 the ID, @p2 extraArg when given). False when there is no
        ''' such neighbour.
        ''' </summary>
        Friend Shared Function SwapInOrder(ByVal dt As DataTable, ByVal id As Object, ByVal direction As Integer, ByVal updateSql As String, Optional ByVal extraArg As Object = Nothing) As Boolean
            Dim ids As New ArrayList
            For Each r As DataRow In dt.Rows
                ids.Add(r(0))
            Next
            Dim index As Integer = -1
            For i As Integer = 0 To ids.Count - 1
                If CStr(ids(i)) = CStr(id) Then index = i
            Next
            Dim other As Integer = index + direction
            If index < 0 OrElse other < 0 OrElse other >= ids.Count Then Return False
            Dim t As Object = ids(index)
            ids(index) = ids(other)
            ids(other) = t
            For i As Integer = 0 To ids.Count - 1
                If extraArg Is Nothing Then
                    Db.Execute(updateSql, i + 1, ids(i))
                Else
                    Db.Execute(updateSql, i + 1, ids(i), extraArg)
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Links the product to the category by hand, last among the category's products. True
        ''' also when it was linked already.
        ''' </summary>
        Public Shared Function AddProductToCategory(ByVal categoryID As Integer, ByVal productID As String) As Boolean
            Db.Execute("INSERT IGNORE INTO bvc_ProductXCategory (ProductID, CategoryID, SortOrder) SELECT @p0, @p1, COALESCE(MAX(SortOrder), 0) + 1 FROM bvc_ProductXCategory WHERE CategoryID = @p1", productID, categoryID)
            Return True
        End Function

        ''' <summary>
        ''' Removes the product's link to the category (the product stays). True also when there
        ''' was no link.
        ''' </summary>
        Public Shared Function RemoveProductFromCategory(ByVal categoryID As Integer, ByVal productID As String) As Boolean
            Db.Execute("DELETE FROM bvc_ProductXCategory WHERE CategoryID = @p0 AND ProductID = @p1", categoryID, productID)
            Return True
        End Function

        ''' <summary>
        ''' How many products are linked to the category by hand.
        ''' </summary>
        Public Shared Function GetItemCount(ByVal categoryID As Integer) As Integer
            Return CInt(Db.Scalar("SELECT COUNT(*) FROM bvc_ProductXCategory WHERE CategoryID = @p0", categoryID))
        End Function

        ''' <summary>
        ''' How many products are linked to category c by hand.
        ''' </summary>
        Public Shared Function GetItemCount(ByVal c As Catalog.Category) As Integer
            If c Is Nothing Then Return 0
            Return GetItemCount(c.ID)
        End Function

        ''' <summary>
        ''' The products the store shows in the category: as its SourceType says, the products
        ''' linked to it (Manual, in the order staff gave them), those of its manufacturer, vendor
        ''' or product type, those whose site price lies in its price range, or its
        ''' LatestProductCount newest; only active ones, and, unless inventory is disabled, none
        ''' whose inventory status is not available (0). Columns: ID, SKU, ProductName,
        ''' ShortDescription, ListPrice, SitePrice, ImageFileSmall, Status, ProductTypeID,
        ''' ManufacturerID, VendorID, InventoryStatus, InventoryAvailableQty, ChoiceCount. The table
        ''' belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetProducts(ByVal c As Catalog.Category) As DataTable
            If c Is Nothing Then Return Db.InDataSet(ProductTable(New Catalog.Category, False, False))
            Return Db.InDataSet(ProductTable(c, True, True))
        End Function

        ''' <summary>
        ''' GetProducts for the category with that ID (no rows when there is none).
        ''' </summary>
        Public Shared Function GetProducts(ByVal categoryID As Integer) As DataTable
            Return GetProducts(CategoryOrEmpty(categoryID))
        End Function

        ''' <summary>
        ''' One page of GetProducts(c), sorted by sortType (Unknown_NotSet and values not in
        ''' CategorySortOrder keep the category's order). Pages hold c.PageSize products and count
        ''' from 1; page 0 (or less) gives every product. outTotalItems is set to the number of
        ''' products on all pages.
        ''' </summary>
        Public Shared Function GetProducts(ByVal c As Catalog.Category, ByVal pageNumber As Integer, ByRef outTotalItems As Integer, ByVal sortType As CategorySortOrder) As DataTable
            Dim all As DataTable = GetProducts(c)
            outTotalItems = all.Rows.Count
            Dim sorted As DataTable = SortProducts(all, sortType)
            If pageNumber < 1 OrElse c Is Nothing Then Return Db.InDataSet(sorted)
            Dim page As DataTable = sorted.Clone()
            Dim first As Integer = (pageNumber - 1) * c.PageSize
            For i As Integer = first To Math.Min(first + c.PageSize, sorted.Rows.Count) - 1
                page.ImportRow(sorted.Rows(i))
            Next
            Return Db.InDataSet(page)
        End Function

        ''' <summary>
        ''' The products in the order sortType names; the table as it is for the other values.
        ''' </summary>
        Friend Shared Function SortProducts(ByVal dt As DataTable, ByVal sortType As CategorySortOrder) As DataTable
            Dim sort As String = ""
            Select Case sortType
                Case CategorySortOrder.ProductName
                    sort = "ProductName ASC, ID ASC"
                Case CategorySortOrder.ProductPriceAscending
                    sort = "SitePrice ASC, ProductName ASC"
                Case CategorySortOrder.ProductPriceDescending
                    sort = "SitePrice DESC, ProductName ASC"
            End Select
            If sort.Length = 0 Then
                If dt.DataSet IsNot Nothing Then dt.DataSet.Tables.Remove(dt)
                Return dt
            End If
            Dim v As New DataView(dt)
            v.Sort = sort
            Return v.ToTable()
        End Function

        ''' <summary>
        ''' The products the category takes, as GetProducts chooses them, but whatever their status
        ''' and inventory, so that staff see every one. The columns of GetProducts; the table
        ''' belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetProductsIgnoreInventory(ByVal c As Catalog.Category) As DataTable
            If c Is Nothing Then Return Db.InDataSet(ProductTable(New Catalog.Category, False, False))
            Return Db.InDataSet(ProductTable(c, False, False))
        End Function

        ''' <summary>
        ''' GetProductsIgnoreInventory for the category with that ID (no rows when there is none).
        ''' </summary>
        Public Shared Function GetProductsIgnoreInventory(ByVal categoryID As Integer) As DataTable
            Return GetProductsIgnoreInventory(CategoryOrEmpty(categoryID))
        End Function

        ''' <summary>
        ''' Every product not linked to the category by hand, by name: those staff may still add
        ''' to it. The columns of GetProducts; the table belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetProductsNotManuallySelected(ByVal c As Catalog.Category) As DataTable
            Dim categoryID As Integer = If(c Is Nothing, 0, c.ID)
            Return Db.InDataSet(Db.GetTable("SELECT " & ProductColumns & " FROM bvc_Product p WHERE p.ID NOT IN (SELECT x.ProductID FROM bvc_ProductXCategory x WHERE x.CategoryID = @p0) ORDER BY p.ProductName, p.ID", categoryID))
        End Function

        ''' <summary>
        ''' GetProductsNotManuallySelected for the category with that ID.
        ''' </summary>
        Public Shared Function GetProductsNotManuallySelected(ByVal categoryID As Integer) As DataTable
            Return GetProductsNotManuallySelected(CategoryOrEmpty(categoryID))
        End Function

        ''' <summary>
        ''' The category, or for an unknown ID a manual category of that ID, which has no products
        ''' unless stale links remain.
        ''' </summary>
        Private Shared Function CategoryOrEmpty(ByVal categoryID As Integer) As Catalog.Category
            Dim c As Catalog.Category = GetCategory(categoryID)
            If c Is Nothing Then
                c = New Catalog.Category
                c.ID = categoryID
            End If
            Return c
        End Function

        ''' <summary>
        ''' The products category c takes (see GetProducts), in its own order; onlyActive keeps
        ''' active products, checkInventory drops those not available unless inventory is
        ''' disabled.
        ''' </summary>
        Friend Shared Function ProductTable(ByVal c As Catalog.Category, ByVal onlyActive As Boolean, ByVal checkInventory As Boolean) As DataTable
            Dim fromSql As String = "bvc_Product p"
            Dim whereSql As String = "1 = 1"
            Dim orderSql As String = "p.ProductName, p.ID"
            Dim limitSql As String = ""
            Dim args As New ArrayList
            Select Case c.SourceType
                Case CategorySourceType.Manufacturer
                    whereSql = "p.ManufacturerID = @p0"
                    args.Add(c.ManufacturerID)
                Case CategorySourceType.Vendor
                    whereSql = "p.VendorID = @p0"
                    args.Add(c.VendorID)
                Case CategorySourceType.ProductType
                    whereSql = "p.ProductTypeID = @p0"
                    args.Add(c.TypeID)
                Case CategorySourceType.PriceRange
                    whereSql = "p.SitePrice >= @p0 AND p.SitePrice <= @p1"
                    args.Add(c.PriceRangeLow)
                    args.Add(c.PriceRangeHigh)
                Case CategorySourceType.Latest
                    orderSql = "p.CreationDate DESC, p.ID DESC"
                    limitSql = " LIMIT @p0"
                    args.Add(Math.Max(c.LatestProductCount, 0))
                Case Else
                    fromSql = "bvc_Product p INNER JOIN bvc_ProductXCategory x ON x.ProductID = p.ID"
                    whereSql = "x.CategoryID = @p0"
                    orderSql = "x.SortOrder, p.ProductName, p.ID"
                    args.Add(c.ID)
            End Select
            If onlyActive Then whereSql &= " AND p.Status = 1"
            If checkInventory AndAlso Not WebAppSettings.DisableInventory Then whereSql &= " AND p.InventoryStatus <> 0"
            Return Db.GetTable("SELECT " & ProductColumns & " FROM " & fromSql & " WHERE " & whereSql & " ORDER BY " & orderSql & limitSql, args.ToArray())
        End Function

        ''' <summary>
        ''' An HTML link to the category: to its category.aspx page, or, when useCustomMode is 1 and a
        ''' custom URL is given, to that URL, in a new window when openInNewWindow is 1.
        ''' </summary>
        Public Shared Function GenerateCategoryLinkTag(ByVal categoryID As Integer, ByVal categoryName As String, ByVal useCustomMode As Integer, ByVal customURL As String, ByVal openInNewWindow As Integer) As String
            Return "<a " & LinkAttributes(categoryID, useCustomMode = 1, customURL, openInNewWindow = 1) & ">" & HttpUtility.HtmlEncode(categoryName & "") & "</a>"
        End Function

        ''' <summary>
        ''' The href (and target) attributes of a link to the category, as GenerateCategoryLinkTag
        ''' decides them.
        ''' </summary>
        Friend Shared Function LinkAttributes(ByVal categoryID As Integer, ByVal useCustomPage As Boolean, ByVal customURL As String, ByVal openInNewWindow As Boolean) As String
            If useCustomPage AndAlso (customURL & "").Trim.Length > 0 Then
                Return "href=""" & HttpUtility.HtmlAttributeEncode(customURL.Trim) & """" & If(openInNewWindow, " target=""_blank""", "")
            End If
            Return "href=""" & WebAppSettings.SiteStandardRoot & "category.aspx?categoryID=" & categoryID & """"
        End Function

    End Class

End Namespace
