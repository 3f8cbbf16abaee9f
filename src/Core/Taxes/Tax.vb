Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.Taxes

    ''' <summary>
    ''' A tax rate (bvc_Tax): the percentage (7.25 for 7.25 %) charged on items of a tax class
    ''' shipped to a country, region and postal code. RegionID 0 stands for all regions of the
    ''' country, an empty PostalCode for all postal codes, TaxClass 0 for all taxable items.
    ''' </summary>
    Public Class Tax
        Public Property ID As Integer
        Public Property CountryCode As String = ""
        Public Property RegionID As Integer
        Public Property PostalCode As String = ""
        Public Property TaxClass As Integer
        Public Property Rate As Decimal

        ''' <summary>
        ''' Fills this object from the stored rate with the id. False when none has it.
        ''' </summary>
        Public Function Load(ByVal id As Integer) As Boolean
            Dim r As DataRow = Db.GetRow("SELECT ID, CountryCode, RegionID, PostalCode, TaxClass, Rate FROM bvc_Tax WHERE ID = @p0", id)
            If r Is Nothing Then Return False
            Me.ID = CInt(r("ID"))
            Me.CountryCode = r("CountryCode") & ""
            Me.RegionID = CInt(r("RegionID"))
            Me.PostalCode = r("PostalCode") & ""
            Me.TaxClass = CInt(r("TaxClass"))
            Me.Rate = CDec(r("Rate"))
            Return True
        End Function

        ''' <summary>
        ''' Stores the rate: a new one (ID 0) is inserted and gets its ID, a stored one is
        ''' updated.
        ''' </summary>
        Public Function Save() As Boolean
            If Me.ID = 0 Then
                Me.ID = Db.Insert("INSERT INTO bvc_Tax (CountryCode, RegionID, PostalCode, TaxClass, Rate) VALUES (@p0, @p1, @p2, @p3, @p4)", Me.CountryCode & "", Me.RegionID, Me.PostalCode & "", Me.TaxClass, Me.Rate)
                Return Me.ID > 0
            End If
            Return Db.Execute("UPDATE bvc_Tax SET CountryCode = @p0, RegionID = @p1, PostalCode = @p2, TaxClass = @p3, Rate = @p4 WHERE ID = @p5", Me.CountryCode & "", Me.RegionID, Me.PostalCode & "", Me.TaxClass, Me.Rate, Me.ID) > 0
        End Function

    End Class

End Namespace
