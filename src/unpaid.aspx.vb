Imports TorriTra.IXNOTRO.Core

''' <summary>
''' Lists unpaid orders along with a count of them.
''' </summary>
Public Class orders_unpaid
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag

    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents lblResponse As System.Web.UI.WebControls.Label
    Protected WithEvents dgList As System.Web.UI.WebControls.DataGrid

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Put user code to initialize the page here
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.AdminPanel)

        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.OrderServices)
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription
            ' The list is fetched on first load only. Postbacks do not query it again.
            FillList()
        End If
    End Sub

    Public Sub FillList()
        ' Clears any earlier message so that only this fill's outcome is shown.
        msg.Clear()
        Try
            Dim dt As DataTable
            dt = TorriTra.IXNOTRO.Core.OrderServices.FindUnpaidOrders
            dgList.DataSource = dt
            dgList.DataBind()
            ' The label shows the row count, for example 3 rows gives "3 unpaid orders". Any
            ' failure here, including a Nothing table, is caught and shown through msg.
            lblResponse.Text = dt.Rows.Count & " unpaid orders"
        Catch ex As Exception
            msg.ShowException(ex)
        End Try
    End Sub

End Class
