' Shows a single order to the signed-in customer who placed it, with a back button to the order
' list. On the first request it fills the meta tags, style sheet, title and trail link, and copies
' the order id from the request into ViewState. On every request, postbacks included, it calls
' CheckThisPage with the Customer permission and fetches the order by that ViewState id into the
' field o. Only on the first request does LoadOrder compare the order's owner to the current user
' before handing it to the viewer.
Imports TorriTra.IXNOTRO.Core
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core.Orders
Imports TorriTra.IXNOTRO.Core.Content

Partial Class myaccount_Orders_details
    Inherits BaseStorePage

    ''' <summary>
    ''' Fields do not survive between requests, so Page_Load sets this on every request before
    ''' LoadOrder reads it.
    ''' </summary>
    Dim o As Order

    <DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()

    End Sub

#Region " IXNOTRO Methods "

    Sub Page_Load(ByVal Sender As Object, ByVal E As System.EventArgs) Handles MyBase.Load

        If Page.IsPostBack = False Then

            'Setup Meta Tags
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            CSSTag1.StyleSheetURL = PersonalizationServices.GetPersonalizedStyleSheet()
            PageTitle = "OrderDetails"

            'Setup Trail Links
            MyAccountLink.Text = SiteTerms.GetTerm("MyAccount")

        End If

        SOLNOROStore.CheckThisPage(Security.RolePermission.Customer)

        If Me.Page.IsPostBack = False Then
            BackButton.ImageUrl = ImageHelper.GetThemedButton("GoBack.gif")
            Dim orderid As String
            orderid = Request.Params("id")
            ' The id lives on in ViewState, so later postbacks still know which order to fetch
            ' after the original request parameters are gone.
            If Not orderid Is Nothing Then
                'got one lets load it
                Me.ViewState("OrderID") = orderid
            End If
        End If

        ' This runs outside the IsPostBack checks, so the order is fetched on every request and
        ' not only on the first.
        o = OrderServices.GetExistingOrder(Me.ViewState.Item("OrderID"))


        If Me.Page.IsPostBack = False Then
            LoadOrder()
        End If

    End Sub

#End Region

    Sub LoadOrder()
        Try
            If o IsNot Nothing Then
                'check for the owner
                If o.UserID = (SOLNOROStore.GetCurrentUser.ID) Then
                    'load it.
                    OrderViewer1.LoadOrder(o)
                Else
                    ' The viewer only receives the order when its UserID matches the current
                    ' user's ID.
                    OrderViewer1.ErrorMessage = "You are not authorized to view this order."
                End If
            Else
                OrderViewer1.ErrorMessage = "There was an error while loading this order."
            End If
        Catch ex As Exception
            ' The exception text is appended to any message already set instead of replacing it.
            OrderViewer1.ErrorMessage &= "<br>" & ex.Message & ex.Source
        End Try
    End Sub

    Private Sub BackButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles BackButton.Click
        Response.Redirect("myaccount_Orders.aspx", True)
    End Sub
End Class
