' Renders the site header: the logo, a home link, links to the cart, account, search and customer
' service pages, and a menu. On the first request, the link captions come from site terms and the
' logo is loaded; on postbacks, ASP.NET view state restores them. Every request sets the link
' targets again from the standard site root. ActiveTab gives the hosting page access to the menu's
' selected tab.
Imports TorriTra.IXNOTRO.Core

Namespace TorriTra.IXNOTRO.Core.UIControls

Public MustInherit Class Header
    Inherits System.Web.UI.UserControl

    Protected WithEvents lnkHome As System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents LogoImage As System.Web.UI.HtmlControls.HtmlImage
    Protected WithEvents lnkCart As System.Web.UI.WebControls.HyperLink
    Protected WithEvents lnkMyAccount As System.Web.UI.WebControls.HyperLink
    Protected WithEvents lnkSearch As System.Web.UI.WebControls.HyperLink
    Protected WithEvents lnkCustomerService As System.Web.UI.WebControls.HyperLink
    Protected WithEvents MainMenu1 As MainMenu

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

    ''' <summary>
    ''' Stores nothing itself; reads and writes go directly to MainMenu1.ActiveTab.
    ''' </summary>
    Public Property ActiveTab() As Int32

        Get
            Return MainMenu1.ActiveTab
        End Get
        Set(ByVal value As Int32)
            MainMenu1.ActiveTab = value
        End Set
    End Property

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load 'Put user code to initialize the page here
        If Not Page.IsPostBack Then
            Me.LoadLogo()
            Me.lnkCart.Text = Content.SiteTerms.GetTerm("ShoppingCart")
            Me.lnkCustomerService.Text = Content.SiteTerms.GetTerm("CustomerService")
            Me.lnkMyAccount.Text = Content.SiteTerms.GetTerm("MyAccount")
            Me.lnkSearch.Text = Content.SiteTerms.GetTerm("Search")
        End If
        Trace.Write("Header Control Started")
        ' Each target is the root with a page name appended and no separator added, so the root
        ' must end with a path separator for these links to resolve.
        lnkHome.HRef = WebAppSettings.SiteStandardRoot
        lnkCart.NavigateUrl = WebAppSettings.SiteStandardRoot & "cart.aspx"
        lnkCustomerService.NavigateUrl = WebAppSettings.SiteStandardRoot & "contact.aspx"
        lnkMyAccount.NavigateUrl = WebAppSettings.SiteStandardRoot & "myaccount_Orders.aspx"
        lnkSearch.NavigateUrl = WebAppSettings.SiteStandardRoot & "search.aspx"
    End Sub

    ''' <summary>
    ''' Public, so a page can reload the logo; it also makes the image visible.
    ''' </summary>
    Public Sub LoadLogo()
        LogoImage.Visible = True
        Dim sImagePath As String = ImageHelper.GetLogoImageURL
        sImagePath = sImagePath
        LogoImage.Src = sImagePath
    End Sub
End Class

End Namespace
