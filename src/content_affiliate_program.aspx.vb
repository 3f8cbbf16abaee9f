Imports TorriTra.IXNOTRO.Core

Partial Public Class affiliate1
    Inherits BaseStorePage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A missing or empty id skips the referral, and the visitor is redirected either way.
        If Not Request.Params("id") = Nothing Then
            ' Any failure, such as a non-numeric id, is ignored so the redirect still happens.
            Try
                ContactServices.Affiliates.RecordReferral(Convert.ToInt32(Request.Params("id")))
            Catch ex As Exception
            End Try
        End If
        ' redirect to the home page.
        Response.Redirect(WebAppSettings.SiteStandardRoot)
    End Sub

End Class
