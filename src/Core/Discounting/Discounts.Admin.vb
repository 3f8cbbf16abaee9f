Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Discounting

Namespace TorriTra.IXNOTRO.Core.DiscountingServices

    ''' <summary>
    ''' The discounts admin's part of Discounts: reading, creating, saving and deleting discounts,
    ''' and the products a product discount covers.
    ''' </summary>
    Partial Public Class Discounts

        ''' <summary>
        ''' The discount with the ID, or Nothing when there is none.
        ''' </summary>
        Public Shared Function GetByID(ByVal id As Integer) As Discount
            Dim r As DataRow = Db.GetRow("SELECT " & DiscountColumns & " FROM bvc_Discount WHERE ID = @p0", id)
            If r Is Nothing Then Return Nothing
            Return FromRow(r)
        End Function

        ''' <summary>
        ''' Every discount as a table of bvc_Discount's columns (ID, ApplyTo, AmountType, Amount,
        ''' StartDate, EndDate, QualifyQty, QualifyTotal, RequiresCoupon, CouponCode,
        ''' MaxUsesPerCustomer, ExclusiveOffer, ShipMethodID), by ID. The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function ToDataTable() As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT " & DiscountColumns & " FROM bvc_Discount ORDER BY ID"))
        End Function

        ''' <summary>
        ''' Stores the discount as a new one and sets its ID. The coupon code is kept trimmed and
        ''' upper-case.
        ''' </summary>
        Public Shared Function CreateNew(ByRef d As Discount) As Boolean
            d.ID = Db.Insert("INSERT INTO bvc_Discount (ApplyTo, AmountType, Amount, StartDate, EndDate, QualifyQty, QualifyTotal, RequiresCoupon, CouponCode, MaxUsesPerCustomer, ExclusiveOffer, ShipMethodID) " & _
                "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11)", ValuesOf(d))
            Return d.ID > 0
        End Function

        ''' <summary>
        ''' Saves the discount's values; False when there is no discount with its ID.
        ''' </summary>
        Public Shared Function Update(ByRef d As Discount) As Boolean
            Dim values As New ArrayList(ValuesOf(d))
            values.Add(d.ID)
            Return Db.Execute("UPDATE bvc_Discount SET ApplyTo = @p0, AmountType = @p1, Amount = @p2, StartDate = @p3, EndDate = @p4, QualifyQty = @p5, QualifyTotal = @p6, " & _
                "RequiresCoupon = @p7, CouponCode = @p8, MaxUsesPerCustomer = @p9, ExclusiveOffer = @p10, ShipMethodID = @p11 WHERE ID = @p12", values.ToArray()) > 0
        End Function

        ''' <summary>
        ''' Deletes the discount with its products; False when there was no such discount.
        ''' </summary>
        Public Shared Function Delete(ByVal discountID As Integer) As Boolean
            Db.Execute("DELETE FROM bvc_DiscountXProduct WHERE DiscountID = @p0", discountID)
            Return Db.Execute("DELETE FROM bvc_Discount WHERE ID = @p0", discountID) > 0
        End Function

        ''' <summary>
        ''' The products the discount covers, by name: columns ID and ProductName. The table belongs
        ''' to a DataSet.
        ''' </summary>
        Public Shared Function GetProductsForDiscount(ByVal discountID As Integer) As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT x.ProductID AS ID, COALESCE(p.ProductName, x.ProductID) AS ProductName FROM bvc_DiscountXProduct x LEFT JOIN bvc_Product p ON p.ID = x.ProductID " & _
                "WHERE x.DiscountID = @p0 ORDER BY ProductName", discountID))
        End Function

        ''' <summary>
        ''' Adds the product to those the discount covers; adding it twice keeps one.
        ''' </summary>
        Public Shared Function AddProductToDiscount(ByVal productID As String, ByVal discountID As Integer) As Boolean
            Db.Execute("INSERT IGNORE INTO bvc_DiscountXProduct (DiscountID, ProductID) VALUES (@p0, @p1)", discountID, productID)
            Return True
        End Function

        ''' <summary>
        ''' Takes the product out of those the discount covers.
        ''' </summary>
        Public Shared Function RemoveProductFromDiscount(ByVal productID As String, ByVal discountID As Integer) As Boolean
            Db.Execute("DELETE FROM bvc_DiscountXProduct WHERE DiscountID = @p0 AND ProductID = @p1", discountID, productID)
            Return True
        End Function

        Private Shared Function ValuesOf(ByVal d As Discount) As Object()
            Return New Object() {CInt(d.ApplyTo), CInt(d.AmountType), d.Amount, d.StartDate, d.EndDate, d.QualifyQty, d.QualifyTotal, If(d.RequiresCoupon, 1, 0), _
                (d.CouponCode & "").Trim.ToUpper, d.MaxUsesPerCustomer, If(d.ExclusiveOffer, 1, 0), d.ShipMethodID}
        End Function

    End Class

End Namespace
