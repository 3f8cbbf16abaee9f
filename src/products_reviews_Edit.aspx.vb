' Hosts a product review editor control and decides where the browser goes when the edit ends. On
' the first request it loads the review named by ReviewID and saves a ReturnURL into ViewState,
' but only if IsLocalUrl accepts it. When the editor raises OK or Cancel, the page redirects to
' that saved URL or to the moderation list. Cancel deletes the review first when the request
' carries DOC=1.
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.CatalogServices

Public Class Products_Reviews_Edit
    Inherits BaseAdminPage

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

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents ProductReviewEditor1 As ProductReviewEditor

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        SOLNOROStore.CheckThisPage(Security.RolePermission.EditSystemSettings)
        SOLNOROStore.CheckThisPage(Security.RolePermission.ManageProductReviews)
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            ' The vetted value is kept in ViewState so the OK and Cancel handlers redirect only to
            ' a URL that passed IsLocalUrl.
            If Not Request.Params("ReturnURL") Is Nothing AndAlso IsLocalUrl(Request.Params("ReturnURL")) Then
                'save away for later
                Me.ViewState("ReturnURL") = Request.Params("ReturnURL")
            End If
            If Request.Params("ReviewID") Is Nothing Then
                'nothing to load
            Else
                Dim tmpInt As Integer = 0
                ' CInt throws on a non-numeric ReviewID.
                tmpInt = CInt(Request.Params("ReviewID"))
                Me.ProductReviewEditor1.ReviewID = tmpInt
                Me.ProductReviewEditor1.LoadReview()
            End If
        End If
    End Sub

    Private Sub ProductReviewEditor1_EditCanceled(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProductReviewEditor1.EditCanceled
        'DOC flag to delete on cancel referral from email links
        If CDbl(Request.Params("DOC")) = 1 Then
            ' An absent DOC converts to 0 and skips the delete; a non-numeric DOC throws.
            CatalogServices.ProductReviews.Delete(CInt(Request.Params("ReviewID")))
        End If
        If Not Me.ViewState("ReturnURL") Is Nothing Then
            Response.Redirect(CStr(Me.ViewState("ReturnURL")))
        Else
            Response.Redirect("Products_ReviewsToModerate.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Accepts relative URLs, and absolute http or https URLs whose host matches the current
    ''' request's host (case-insensitive). Rejects everything else.
    ''' </summary>
    Private Function IsLocalUrl(ByVal url As String) As Boolean
        If url Is Nothing Then Return False
        Dim target As String = url.Trim()
        If target.Length = 0 Then Return False
        Dim c As Char
        For Each c In target
            ' Any control character rejects the URL.
            If AscW(c) < 32 OrElse AscW(c) = 127 Then Return False
        Next
        ' Browsers read "//host", "/\host" and "\host" as pointing at another host, so these are
        ' refused.
        If target.StartsWith("//") OrElse target.StartsWith("/\") OrElse target.StartsWith("\") Then Return False
        Dim schemeEnd As Integer = target.IndexOf(":")
        Dim pathStart As Integer = target.IndexOfAny(New Char() {"/"c, "?"c, "#"c})
        ' No colon, or a colon after the first '/', '?' or '#', means there is no scheme. For
        ' "list.aspx?t=a:b" the '?' comes before the colon, so the URL counts as relative.
        If schemeEnd < 0 OrElse (pathStart >= 0 AndAlso pathStart < schemeEnd) Then Return True
        Try
            Dim absolute As New Uri(target)
            Return (absolute.Scheme = Uri.UriSchemeHttp OrElse absolute.Scheme = Uri.UriSchemeHttps) _
                AndAlso String.Compare(absolute.Host, Request.Url.Host, True) = 0
        Catch ex As UriFormatException
            ' A string with a scheme that Uri cannot parse is refused.
            Return False
        End Try
    End Function

    Private Sub ProductReviewEditor1_EditOK(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProductReviewEditor1.EditOK

        ' Same redirect as on cancel, but nothing is deleted.
        If Not Me.ViewState("ReturnURL") Is Nothing Then
            Response.Redirect(CStr(Me.ViewState("ReturnURL")))
        Else
            Response.Redirect("Products_ReviewsToModerate.aspx")
        End If
    End Sub

End Class
