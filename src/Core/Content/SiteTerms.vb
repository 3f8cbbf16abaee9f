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

    End Class

End Namespace
