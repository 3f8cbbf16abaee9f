Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.Content

    ''' <summary>
    ''' A state, province or other region of a country (bvc_Region). Addresses hold its ID as their
    ''' StateCode.
    ''' </summary>
    Public Class Region
        Public Property ID As Integer
        Public Property Name As String = ""
        Public Property Abbreviation As String = ""
        Public Property CountryCode As String = ""

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The stored region with the id; an unknown id leaves the fields blank.
        ''' </summary>
        Public Sub New(ByVal id As String)
            Load(id)
        End Sub

        ''' <summary>
        ''' Fills this object from the stored region with the id. False when no region has it.
        ''' </summary>
        Public Function Load(ByVal id As String) As Boolean
            Dim r As DataRow = Db.GetRow("SELECT ID, Name, Abbreviation, CountryCode FROM bvc_Region WHERE ID = @p0", CInt(Val(id)))
            If r Is Nothing Then Return False
            Me.ID = CInt(r("ID"))
            Me.Name = r("Name") & ""
            Me.Abbreviation = r("Abbreviation") & ""
            Me.CountryCode = r("CountryCode") & ""
            Return True
        End Function

        ''' <summary>
        ''' Stores this region as a new one and sets its ID.
        ''' </summary>
        Public Function Save() As Boolean
            Me.ID = Db.Insert("INSERT INTO bvc_Region (Name, Abbreviation, CountryCode) VALUES (@p0, @p1, @p2)", Name & "", Abbreviation & "", CountryCode & "")
            Return ID > 0
        End Function

        ''' <summary>
        ''' Writes the name, abbreviation and country of the stored region with this ID.
        ''' </summary>
        Public Function Update() As Boolean
            Return Db.Execute("UPDATE bvc_Region SET Name = @p0, Abbreviation = @p1, CountryCode = @p2 WHERE ID = @p3", Name & "", Abbreviation & "", CountryCode & "", ID) > 0
        End Function

    End Class

End Namespace
