Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.Content

    ''' <summary>
    ''' The store's own wording for captions that pages show (ShoppingCart, MyAccount, ...), kept by
    ''' name in bvc_SiteTerm.
    ''' </summary>
    Public Class SiteTerms

        ''' <summary>
        ''' The wording stored under name, or Nothing when no such term exists (the admin page
        ''' relies on Nothing to tell a new term from an existing one).
        ''' </summary>
        Public Shared Function GetTerm(ByVal name As String) As String
            Return CType(Db.Scalar("SELECT SiteTermValue FROM bvc_SiteTerm WHERE SiteTerm = @p0", name), String)
        End Function

        ''' <summary>
        ''' Every term with its wording, by name: columns SiteTerm, SiteTermValue.
        ''' </summary>
        Public Shared Function AllTerms() As DataTable
            Return Db.GetTable("SELECT SiteTerm, SiteTermValue FROM bvc_SiteTerm ORDER BY SiteTerm")
        End Function

        ''' <summary>
        ''' Adds a term with its wording.
        ''' </summary>
        Public Shared Function CreateNewTerm(ByVal name As String, ByVal value As String) As Boolean
            Return Db.Execute("INSERT INTO bvc_SiteTerm (SiteTerm, SiteTermValue) VALUES (@p0, @p1)", name, value & "") > 0
        End Function

        ''' <summary>
        ''' Sets the wording of a term; False when there is no term of that name.
        ''' </summary>
        Public Shared Function UpdateTerm(ByVal name As String, ByVal value As String) As Boolean
            Return Db.Execute("UPDATE bvc_SiteTerm SET SiteTermValue = @p0 WHERE SiteTerm = @p1", value & "", name) > 0
        End Function

        ''' <summary>
        ''' Removes a term; False when there is no term of that name.
        ''' </summary>
        Public Shared Function DeleteTerm(ByVal name As String) As Boolean
            Return Db.Execute("DELETE FROM bvc_SiteTerm WHERE SiteTerm = @p0", name) > 0
        End Function

    End Class

End Namespace
