Imports System
Imports TorriTra.IXNOTRO.Core.Content
Imports TorriTra.IXNOTRO.Core

Public Class _default
    Inherits BaseStorePage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents MetaDescriptionControl As Global.TorriTra.WebControls.MetaTag
    Protected WithEvents Keywords As Global.TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As Global.TorriTra.WebControls.MetaTag
    Protected WithEvents CSSTag1 As Global.TorriTra.WebControls.CSSTag

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' An INDEX page DISPLAYS content for the your page

        ' Either from the database when editing from the administrative area
        '    or from the HTML page if working from an HTML editor such as DreamWeaver.

        ' You should avoid placing LOGIC on the Index page. 
        ' The INDEX page should be used only for content and DISPLAY to the end user.
        ' Any bLogic placed on this page should be on a temporary basis
        ' and EXTREMELY limited to avoid the need to edit the page should 
        ' you desire to completely redesign the page during the lifetime of your project.

        If Not Page.IsPostBack Then
            PageTitle = WebAppSettings.SiteName
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            CSSTag1.StyleSheetURL = PersonalizationServices.GetPersonalizedStyleSheet()
        End If

        Dim css As String = Request.Params("css")
        Dim cssUri As Uri = Nothing
        If css IsNot Nothing AndAlso Not css.Contains("\") _
            AndAlso Uri.TryCreate(Request.Url, css, cssUri) _
            AndAlso Uri.Compare(cssUri, Request.Url, UriComponents.SchemeAndServer, UriFormat.Unescaped, StringComparison.OrdinalIgnoreCase) = 0 Then
            CSSTag1.StyleSheetURL = css
        End If

    End Sub

End Class
