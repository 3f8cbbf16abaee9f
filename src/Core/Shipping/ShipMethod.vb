Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.Shipping

    ''' <summary>
    ''' A shipping method of the store (bvc_ShippingMethod): its name, its type (how its rate is
    ''' worked out), the adjustment added to that rate, its levels (bvc_ShippingMethodLevel) and the
    ''' countries and regions it does not serve (bvc_ShippingMethodCountryRestriction,
    ''' bvc_ShippingMethodRegionRestriction). A new method serves every country and region.
    ''' </summary>
    Public Class ShipMethod

        Public Property ID As Integer
        Public Property Name As String = ""
        Public Property Type As ShippingMethodType2 = ShippingMethodType2.None
        ''' <summary>Added to the method's rate: an amount or a percentage of the rate, by AdjustmentType.</summary>
        Public Property Adjustment As Decimal
        Public Property AdjustmentType As ShippingMethodAdjustmentType = ShippingMethodAdjustmentType.Fixed

        ''' <summary>
        ''' Fills this object from the stored method with the id. False when no method has it.
        ''' </summary>
        Public Function Load(ByVal id As Integer) As Boolean
            Dim r As DataRow = Db.GetRow("SELECT ID, Name, Type, Adjustment, AdjustmentType FROM bvc_ShippingMethod WHERE ID = @p0", id)
            If r Is Nothing Then Return False
            Me.ID = CInt(r("ID"))
            Me.Name = r("Name") & ""
            Me.Type = CInt(r("Type"))
            Me.Adjustment = CDec(r("Adjustment"))
            Me.AdjustmentType = CInt(r("AdjustmentType"))
            Return True
        End Function

        ''' <summary>
        ''' Stores this method as a new one; returns its new ID (also set on ID).
        ''' </summary>
        Public Function Save() As Integer
            Me.ID = Db.Insert("INSERT INTO bvc_ShippingMethod (Name, Type, Adjustment, AdjustmentType) VALUES (@p0, @p1, @p2, @p3)", Name & "", CInt(Type), Adjustment, CInt(AdjustmentType))
            Return Me.ID
        End Function

        ''' <summary>
        ''' Writes the name, type and adjustment of the stored method with this ID.
        ''' </summary>
        Public Function Update() As Boolean
            Return Db.Execute("UPDATE bvc_ShippingMethod SET Name = @p0, Type = @p1, Adjustment = @p2, AdjustmentType = @p3 WHERE ID = @p4", Name & "", CInt(Type), Adjustment, CInt(AdjustmentType), ID) > 0
        End Function

        ''' <summary>
        ''' Deletes the method with the id, with its levels and restrictions.
        ''' </summary>
        Public Function DeleteMethod(ByVal id As String) As Boolean
            Dim methodID As Integer = CInt(Val(id))
            Db.Execute("DELETE FROM bvc_ShippingMethodLevel WHERE ShippingMethodID = @p0", methodID)
            Db.Execute("DELETE FROM bvc_ShippingMethodCountryRestriction WHERE ShippingMethodID = @p0", methodID)
            Db.Execute("DELETE FROM bvc_ShippingMethodRegionRestriction WHERE ShippingMethodID = @p0", methodID)
            Return Db.Execute("DELETE FROM bvc_ShippingMethod WHERE ID = @p0", methodID) > 0
        End Function

#Region " Countries and regions "

        ''' <summary>
        ''' Stops this method serving the country with the code.
        ''' </summary>
        Public Function AddCountryRestriction(ByVal countryCode As String) As Boolean
            Return Db.Execute("INSERT IGNORE INTO bvc_ShippingMethodCountryRestriction (ShippingMethodID, CountryCode) VALUES (@p0, @p1)", ID, countryCode & "") > 0
        End Function

        ''' <summary>
        ''' Lets this method serve the country with the code again.
        ''' </summary>
        Public Function DelCountryRestriction(ByVal countryCode As String) As Boolean
            Return Db.Execute("DELETE FROM bvc_ShippingMethodCountryRestriction WHERE ShippingMethodID = @p0 AND CountryCode = @p1", ID, countryCode & "") > 0
        End Function

        ''' <summary>
        ''' Stops this method serving the region with the id.
        ''' </summary>
        Public Function AddRegionRestriction(ByVal regionID As String) As Boolean
            Return Db.Execute("INSERT IGNORE INTO bvc_ShippingMethodRegionRestriction (ShippingMethodID, RegionID) VALUES (@p0, @p1)", ID, CInt(Val(regionID))) > 0
        End Function

        ''' <summary>
        ''' Lets this method serve the region with the id again.
        ''' </summary>
        Public Function DelRegionRestriction(ByVal regionID As String) As Boolean
            Return Db.Execute("DELETE FROM bvc_ShippingMethodRegionRestriction WHERE ShippingMethodID = @p0 AND RegionID = @p1", ID, CInt(Val(regionID))) > 0
        End Function

        ''' <summary>
        ''' The active countries this method serves, by name: columns Code, DisplayName.
        ''' </summary>
        Public Function GetCountries() As DataTable
            Return Db.GetTable("SELECT c.Code, c.DisplayName FROM bvc_Country c WHERE c.Active = 1 AND NOT EXISTS (SELECT 1 FROM bvc_ShippingMethodCountryRestriction x WHERE x.ShippingMethodID = @p0 AND x.CountryCode = c.Code) ORDER BY c.DisplayName, c.Code", ID)
        End Function

        ''' <summary>
        ''' The countries this method does not serve, by name: columns Code, DisplayName.
        ''' </summary>
        Public Function GetNOTCountries() As DataTable
            Return Db.GetTable("SELECT c.Code, c.DisplayName FROM bvc_Country c JOIN bvc_ShippingMethodCountryRestriction x ON x.CountryCode = c.Code WHERE x.ShippingMethodID = @p0 ORDER BY c.DisplayName, c.Code", ID)
        End Function

        ''' <summary>
        ''' The regions this method serves (those of the countries it serves), by name: columns
        ''' id, name.
        ''' </summary>
        Public Function GetRegions() As DataTable
            Return Db.GetTable("SELECT r.ID AS id, r.Name AS name FROM bvc_Region r JOIN bvc_Country c ON c.Code = r.CountryCode WHERE c.Active = 1 " & _
                "AND NOT EXISTS (SELECT 1 FROM bvc_ShippingMethodCountryRestriction x WHERE x.ShippingMethodID = @p0 AND x.CountryCode = c.Code) " & _
                "AND NOT EXISTS (SELECT 1 FROM bvc_ShippingMethodRegionRestriction y WHERE y.ShippingMethodID = @p0 AND y.RegionID = r.ID) ORDER BY r.Name, r.ID", ID)
        End Function

        ''' <summary>
        ''' The regions this method does not serve, by name: columns id, name.
        ''' </summary>
        Public Function GetNOTRegions() As DataTable
            Return Db.GetTable("SELECT r.ID AS id, r.Name AS name FROM bvc_Region r JOIN bvc_ShippingMethodRegionRestriction y ON y.RegionID = r.ID WHERE y.ShippingMethodID = @p0 ORDER BY r.Name, r.ID", ID)
        End Function

#End Region

#Region " Levels "

        ''' <summary>
        ''' This method's levels by their threshold: columns ID, Total (the weight, order total or
        ''' item count the order must be greater than) and Charge (the rate from there on).
        ''' </summary>
        Public Function GetLevels() As DataTable
            Return Db.GetTable("SELECT ID, Total, Charge FROM bvc_ShippingMethodLevel WHERE ShippingMethodID = @p0 ORDER BY Total, ID", ID)
        End Function

        ''' <summary>
        ''' Adds a level to this method.
        ''' </summary>
        Public Function CreateNewLevel(ByVal total As Double, ByVal charge As Decimal) As Boolean
            Return Db.Insert("INSERT INTO bvc_ShippingMethodLevel (ShippingMethodID, Total, Charge) VALUES (@p0, @p1, @p2)", ID, total, charge) > 0
        End Function

        ''' <summary>
        ''' Writes the threshold and charge of this method's level with the id.
        ''' </summary>
        Public Function UpdateLevel(ByVal levelID As Integer, ByVal total As Double, ByVal charge As Decimal) As Boolean
            Return Db.Execute("UPDATE bvc_ShippingMethodLevel SET Total = @p0, Charge = @p1 WHERE ID = @p2 AND ShippingMethodID = @p3", total, charge, levelID, ID) > 0
        End Function

        ''' <summary>
        ''' Deletes this method's level with the id.
        ''' </summary>
        Public Function DeleteLevel(ByVal levelID As Integer) As Boolean
            Return Db.Execute("DELETE FROM bvc_ShippingMethodLevel WHERE ID = @p0 AND ShippingMethodID = @p1", levelID, ID) > 0
        End Function

#End Region

    End Class

End Namespace
