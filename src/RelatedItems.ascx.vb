' Shows a panel of products related to the one named by the request's ProductID parameter. On each
' load the control reads that parameter, looks up the product, asks the catalog for its related
' items and adds one tiny-image product display per row to a placeholder. The panel is hidden when
' there are no related rows.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports TorriTra.IXNOTRO
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Content
Imports TorriTra.IXNOTRO.Core.UIControls
Imports TorriTra.Utilities

Public MustInherit Class RelatedItems
    Inherits System.Web.UI.UserControl

    Protected WithEvents pnlMain As System.Web.UI.WebControls.Panel
    Protected WithEvents TitleLabel As System.Web.UI.WebControls.Label
    Protected WithEvents phItems As System.Web.UI.WebControls.PlaceHolder

    Dim sProductID As String = ""
    Dim sLinkClass As String = "ListLink"

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Public Property ProductID() As String
        Get
            Return sProductID
        End Get
        Set(ByVal Value As String)
            sProductID = Value
        End Set
    End Property

    Public Sub Page_Load(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then
            TitleLabel.Text = SiteTerms.GetTerm("RelatedItems")
        End If
        ' Runs on every request, postbacks included, so any value given through ProductID before
        ' Load is replaced by the request parameter.
        sProductID = Request.Params("ProductID")

        LoadRelatedItems()
    End Sub

    Public Sub LoadRelatedItems()
        Dim dt As DataTable
        Try

            ' Clearing first keeps a second call from adding each related product twice.
            phItems.Controls.Clear()
            Dim p As New Catalog.Product
            p = CatalogServices.Products.GetProduct(sProductID)
            dt = CatalogServices.Products.GetRelatedItems(p.ID)
            If dt.Rows.Count > 0 Then
                pnlMain.Visible = True
                TitleLabel.Visible = True
                Dim i As Integer = 0
                For i = 0 To (dt.Rows.Count - 1)
                    Dim sp As New SingleProductDisplay
                    sp.UseTinyImages = True
                    sp.LoadProduct(CType(dt.Rows(i).Item("ID"), String))
                    phItems.Controls.Add(sp)
                Next
            Else
                ' An empty table hides the whole panel, title included.
                pnlMain.Visible = False
            End If
            p = Nothing
            dt = Nothing
        Catch ex As Exception
            ' Any failure inside the block surfaces as an ArgumentException carrying only the
            ' original message.
            Throw New ArgumentException(ex.Message)
        End Try
    End Sub

End Class
