Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Content

Namespace TorriTra.IXNOTRO.Core.ContentServices

    ''' <summary>
    ''' The countries (bvc_Country) and their regions (bvc_Region) that addresses are chosen
    ''' from. Countries are keyed by their culture code ("en-US"), regions by their ID.
    ''' </summary>
    Public Class Countries

        ''' <summary>
        ''' The countries by name: columns Code, DisplayName, ISOCode, Active (1 or 0). Only the
        ''' active ones unless getInactive is True. The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetAllCountries(Optional ByVal getInactive As Boolean = False) As DataTable
            If getInactive Then
                Return Db.InDataSet(Db.GetTable("SELECT Code, DisplayName, ISOCode, Active FROM bvc_Country ORDER BY DisplayName, Code"))
            End If
            Return Db.InDataSet(Db.GetTable("SELECT Code, DisplayName, ISOCode, Active FROM bvc_Country WHERE Active = 1 ORDER BY DisplayName, Code"))
        End Function

        ''' <summary>
        ''' The country with the code, or Nothing when none has it.
        ''' </summary>
        Public Shared Function GetByCode(ByVal code As String) As Country
            Dim r As DataRow = Db.GetRow("SELECT Code, DisplayName, ISOCode, Active FROM bvc_Country WHERE Code = @p0", code & "")
            If r Is Nothing Then Return Nothing
            Dim c As New Country
            c.Code = r("Code") & ""
            c.DisplayName = r("DisplayName") & ""
            c.ISOCode = r("ISOCode") & ""
            c.Active = (CInt(r("Active")) = 1)
            Return c
        End Function

        ''' <summary>
        ''' The two-letter ISO code of the country with the code, String.Empty when none has it.
        ''' </summary>
        Public Shared Function GetISOCode(ByVal countryCode As String) As String
            Return Db.Scalar("SELECT ISOCode FROM bvc_Country WHERE Code = @p0", countryCode & "") & ""
        End Function

        ''' <summary>
        ''' Writes the name, ISO code and active flag of the stored country with c's code.
        ''' </summary>
        Public Shared Function Update(ByVal c As Country) As Boolean
            Return Db.Execute("UPDATE bvc_Country SET DisplayName = @p0, ISOCode = @p1, Active = @p2 WHERE Code = @p3", c.DisplayName & "", c.ISOCode & "", If(c.Active, 1, 0), c.Code & "") > 0
        End Function

        ''' <summary>
        ''' Stores c as a new country. False when its code is already taken.
        ''' </summary>
        Public Shared Function CreateNew(ByVal c As Country) As Boolean
            Return Db.Execute("INSERT IGNORE INTO bvc_Country (Code, DisplayName, ISOCode, Active) VALUES (@p0, @p1, @p2, @p3)", c.Code & "", c.DisplayName & "", c.ISOCode & "", If(c.Active, 1, 0)) > 0
        End Function

        ''' <summary>
        ''' Deletes the country with the code and its regions.
        ''' </summary>
        Public Shared Function DeleteCountry(ByVal code As String) As Boolean
            Db.Execute("DELETE FROM bvc_Region WHERE CountryCode = @p0", code & "")
            Return Db.Execute("DELETE FROM bvc_Country WHERE Code = @p0", code & "") > 0
        End Function

        ''' <summary>
        ''' The regions of a country by name: columns ID, Name, Abbreviation, CountryCode. The
        ''' table belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetRegionsForCountry(ByVal countryCode As String) As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT ID, Name, Abbreviation, CountryCode FROM bvc_Region WHERE CountryCode = @p0 ORDER BY Name, ID", countryCode & ""))
        End Function

        ''' <summary>
        ''' Stores r as a new region of country c and sets r's ID.
        ''' </summary>
        Public Shared Function AddRegionToCountry(ByVal r As Region, ByVal c As Country) As Boolean
            r.CountryCode = c.Code
            Return r.Save()
        End Function

        ''' <summary>
        ''' Deletes the region with the id.
        ''' </summary>
        Public Shared Function DeleteRegion(ByVal regionID As String) As Boolean
            Return Db.Execute("DELETE FROM bvc_Region WHERE ID = @p0", CInt(Val(regionID))) > 0
        End Function

    End Class

End Namespace
