' Builds an XML export of the store data groups an administrator ticks, and shows the result as
' text. Page_Load runs both permission checks on every request, including postbacks. ASP.NET
' raises Load before the button's Click event, so the checks always come before any export. The
' click clears earlier messages and calls RunExport. RunExport copies each checkbox into the
' matching flag of a DataTransfer.XMLExportRequest, passes the request to
' DataTransferServices.ExportXML, and writes the returned string into OutputField. Any exception
' is caught and shown through msg instead of escaping the page.
Option Strict On
Option Explicit On
#Region " Namespaces"
Imports TorriTra.IXNOTRO.Core
#End Region
Public Class configuration_export
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents chkCategories As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkUsers As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkSiteContent As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkProducts As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkManufacturers As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkSiteSettings As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkVendors As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkOrders As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkSales As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkAffiliates As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkDiscounts As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkMailingLists As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkProductTypes As System.Web.UI.WebControls.CheckBox

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The two checks are separate calls, so a user must satisfy SystemManagementPermission and
        ' ImportExportPermission. Only the meta tags are limited to the first request.
        SOLNOROStore.CheckThisPage(Security.RolePermission.SystemManagementPermission)
        SOLNOROStore.CheckThisPage(Security.RolePermission.ImportExportPermission)
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If
    End Sub
    ''' <summary>
    ''' This holds the whole exported XML as text for the user to copy. It is only written after
    ''' ExportXML returns successfully.
    ''' </summary>
    Protected WithEvents OutputField As System.Web.UI.WebControls.TextBox
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents ImageButton1 As System.Web.UI.WebControls.ImageButton

    Private Sub ImageButton1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
        ' Clearing first means only the outcome of this run is displayed, not a message left from
        ' an earlier click.
        msg.Clear()
        RunExport()
    End Sub

    Private Sub RunExport()
        Try

            ' Each flag mirrors one checkbox. An unticked box leaves its data group out of the
            ' export.
            Dim exportRequest As New DataTransfer.XMLExportRequest
            With exportRequest
                .ExportCategories = chkCategories.Checked
                .ExportAffiliates = chkAffiliates.Checked
                .ExportDiscounts = chkDiscounts.Checked
                .ExportMailingLists = chkMailingLists.Checked
                .ExportManufacturers = chkManufacturers.Checked
                .ExportOrders = chkOrders.Checked
                .ExportProducts = chkProducts.Checked
                .ExportProductTypes = chkProductTypes.Checked
                .ExportSales = chkSales.Checked
                ' No checkbox exists for shared choices, so this page always leaves them out,
                ' whatever else is ticked.
                .ExportSharedChoices = False
                .ExportSiteContent = chkSiteContent.Checked
                .ExportSiteSettings = chkSiteSettings.Checked
                .ExportUsers = chkUsers.Checked
                .ExportVendors = chkVendors.Checked
            End With
            ' If ExportXML throws, this assignment never happens, and OutputField keeps whatever
            ' text it had before the click.
            OutputField.Text = DataTransferServices.ExportXML(exportRequest)


        Catch ex As Exception
            ' Every exception type is caught here and shown on the page through msg, so a failed
            ' export leaves the page usable.
            msg.ShowException(ex)
        End Try
    End Sub
End Class
