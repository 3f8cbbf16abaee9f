Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Catalog

Namespace TorriTra.IXNOTRO.Core.CatalogServices

    ''' <summary>
    ''' Product types (bvc_ProductType) and the properties each one gives its products, in order
    ''' (bvc_ProductTypeXProductProperty).
    ''' </summary>
    Public Class ProductTypes

        ''' <summary>
        ''' Every product type, by name. Columns: ID, ProductTypeName. The table belongs to a
        ''' DataSet.
        ''' </summary>
        Public Shared Function ListProductTypes() As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT ID, ProductTypeName FROM bvc_ProductType ORDER BY ProductTypeName, ID"))
        End Function

        ''' <summary>
        ''' The product type, or Nothing when there is no type with that ID.
        ''' </summary>
        Public Shared Function GetProductType(ByVal typeID As Integer) As ProductType
            Dim r As DataRow = Db.GetRow("SELECT ID, ProductTypeName FROM bvc_ProductType WHERE ID = @p0", typeID)
            If r Is Nothing Then Return Nothing
            Dim pt As New ProductType
            pt.ID = CInt(r("ID"))
            pt.ProductTypeName = r("ProductTypeName") & ""
            Return pt
        End Function

        ''' <summary>
        ''' Creates a product type of that name and returns it, or Nothing when it could not be
        ''' created.
        ''' </summary>
        Public Shared Function CreateNewProductType(ByVal newTypeName As String) As ProductType
            Dim pt As New ProductType
            pt.ProductTypeName = newTypeName & ""
            Return CreateNewProductType(pt)
        End Function

        ''' <summary>
        ''' Stores pt as a new product type and returns it as stored (with its ID), or Nothing when
        ''' it could not be stored.
        ''' </summary>
        Public Shared Function CreateNewProductType(ByVal pt As ProductType) As ProductType
            If pt Is Nothing Then Return Nothing
            Try
                Return GetProductType(Db.Insert("INSERT INTO bvc_ProductType (ProductTypeName) VALUES (@p0)", pt.ProductTypeName & ""))
            Catch ex As Exception
                EventLog.LogEvent(ex)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' True when a product type of that name (case ignored) exists.
        ''' </summary>
        Public Shared Function ProductTypeNameExists(ByVal requestedName As String) As Boolean
            Return CInt(Db.Scalar("SELECT COUNT(*) FROM bvc_ProductType WHERE LOWER(ProductTypeName) = LOWER(@p0)", (requestedName & "").Trim)) > 0
        End Function

        ''' <summary>
        ''' Saves the type's name. False when no type has its ID.
        ''' </summary>
        Public Shared Function UpdateProductType(ByVal pt As ProductType) As Boolean
            If pt Is Nothing OrElse GetProductType(pt.ID) Is Nothing Then Return False
            Db.Execute("UPDATE bvc_ProductType SET ProductTypeName = @p0 WHERE ID = @p1", pt.ProductTypeName & "", pt.ID)
            Return True
        End Function

        ''' <summary>
        ''' Deletes the product type and its list of properties (products of the type keep their
        ''' type ID; ProductTypeHasProducts tells whether there are any). False when there was no
        ''' such type.
        ''' </summary>
        Public Shared Function DeleteProductType(ByVal id As Integer) As Boolean
            Db.Execute("DELETE FROM bvc_ProductTypeXProductProperty WHERE ProductTypeID = @p0", id)
            Return Db.Execute("DELETE FROM bvc_ProductType WHERE ID = @p0", id) > 0
        End Function

        ''' <summary>
        ''' The type's name, or "" when there is no such type.
        ''' </summary>
        Public Shared Function TranslateProductTypeIDToString(ByVal productTypeID As Integer) As String
            Return Db.Scalar("SELECT ProductTypeName FROM bvc_ProductType WHERE ID = @p0", productTypeID) & ""
        End Function

        ''' <summary>
        ''' True when any product is of the type.
        ''' </summary>
        Public Shared Function ProductTypeHasProducts(ByVal productTypeID As Integer) As Boolean
            Return CInt(Db.Scalar("SELECT COUNT(*) FROM bvc_Product WHERE ProductTypeID = @p0", productTypeID)) > 0
        End Function

        ''' <summary>
        ''' The properties the type gives its products, in the type's order (an empty array when
        ''' it has none).
        ''' </summary>
        Public Shared Function GetCurrentProperties(ByVal productTypeID As Integer) As ProductProperty()
            Dim dt As DataTable = CurrentPropertyTable(productTypeID)
            Dim result(dt.Rows.Count - 1) As ProductProperty
            For i As Integer = 0 To dt.Rows.Count - 1
                result(i) = ProductProperties.FromRow(dt.Rows(i))
            Next
            Return result
        End Function

        ''' <summary>
        ''' The properties the type gives its products, in the type's order: the columns of
        ''' ProductProperties.ListProductProperties and SortOrder. The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetCurrentPropertiesAsDataTable(ByVal productTypeID As Integer) As DataTable
            Return Db.InDataSet(CurrentPropertyTable(productTypeID))
        End Function

        ''' <summary>
        ''' The properties the type does not give its products yet, by name, with the columns of
        ''' ProductProperties.ListProductProperties. The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetAvailableProperties(ByVal productTypeID As Integer) As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT " & ProductProperties.Columns & " FROM bvc_ProductProperty pp WHERE pp.ID NOT IN (SELECT t.PropertyID FROM bvc_ProductTypeXProductProperty t WHERE t.ProductTypeID = @p0) ORDER BY pp.PropertyName, pp.ID", productTypeID))
        End Function

        ''' <summary>
        ''' Gives the type the property, after its other properties. True also when it had it
        ''' already.
        ''' </summary>
        Public Shared Function AddProperty(ByVal productTypeID As Integer, ByVal propertyID As Integer) As Boolean
            Db.Execute("INSERT IGNORE INTO bvc_ProductTypeXProductProperty (ProductTypeID, PropertyID, SortOrder) SELECT @p0, @p1, COALESCE(MAX(SortOrder), 0) + 1 FROM bvc_ProductTypeXProductProperty WHERE ProductTypeID = @p0", productTypeID, propertyID)
            Return True
        End Function

        ''' <summary>
        ''' Takes the property off the type (the property and the values products hold stay).
        ''' </summary>
        Public Shared Function RemoveProperty(ByVal productTypeID As Integer, ByVal propertyID As Integer) As Boolean
            Db.Execute("DELETE FROM bvc_ProductTypeXProductProperty WHERE ProductTypeID = @p0 AND PropertyID = @p1", productTypeID, propertyID)
            Return True
        End Function

        ''' <summary>
        ''' Moves the property one place up in the type's list. False when it is first already or
        ''' not on the type.
        ''' </summary>
        Public Shared Function MovePropertyUp(ByVal productTypeID As Integer, ByVal propertyID As Integer) As Boolean
            Return MoveProperty(productTypeID, propertyID, -1)
        End Function

        ''' <summary>
        ''' Moves the property one place down in the type's list. False when it is last already or
        ''' not on the type.
        ''' </summary>
        Public Shared Function MovePropertyDown(ByVal productTypeID As Integer, ByVal propertyID As Integer) As Boolean
            Return MoveProperty(productTypeID, propertyID, 1)
        End Function

        Private Shared Function MoveProperty(ByVal productTypeID As Integer, ByVal propertyID As Integer, ByVal direction As Integer) As Boolean
            Dim dt As DataTable = Db.GetTable("SELECT PropertyID FROM bvc_ProductTypeXProductProperty WHERE ProductTypeID = @p0 ORDER BY SortOrder, PropertyID", productTypeID)
            Return Categories.SwapInOrder(dt, propertyID, direction, "UPDATE bvc_ProductTypeXProductProperty SET SortOrder = @p0 WHERE PropertyID = @p1 AND ProductTypeID = @p2", productTypeID)
        End Function

        Private Shared Function CurrentPropertyTable(ByVal productTypeID As Integer) As DataTable
            Return Db.GetTable("SELECT " & ProductProperties.Columns & ", t.SortOrder FROM bvc_ProductTypeXProductProperty t INNER JOIN bvc_ProductProperty pp ON pp.ID = t.PropertyID WHERE t.ProductTypeID = @p0 ORDER BY t.SortOrder, pp.ID", productTypeID)
        End Function

    End Class

End Namespace
