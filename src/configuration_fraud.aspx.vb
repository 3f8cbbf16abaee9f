' Admin page for keeping three fraud lists of email addresses, domain names and IP addresses.
' Page_Load checks permissions and fills the lists on the first request only. The add handlers
' store trimmed, lowercased input, and the delete handlers remove every selected entry. Each
' handler then calls LoadLists, which rebinds all three lists from a fresh Find result.
Imports System.Data
Imports System.Data.SqlClient
Imports TorriTra.IXNOTRO.Core

Partial Class configuration_fraud
    Inherits System.Web.UI.Page
#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Put user code to initialize the page here
        SOLNOROStore.CheckThisPage(New Security.RolePermission() {Security.RolePermission.ManageSite})
        ' Each permission is checked in its own call rather than both being passed in one array.
        SOLNOROStore.CheckThisPage(New Security.RolePermission() {Security.RolePermission.SystemConfig})

        ' On postbacks the lists keep their view-state items, so the selections made by the user
        ' are still there when a delete handler runs.
        If Page.IsPostBack = False Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription

            LoadLists()
        End If
    End Sub

    Private Sub LoadLists()
        Dim ds As DataSet
        ' Empty search strings are passed to Find, and the tables are read by position: 0 holds IP
        ' addresses, 1 domain names and 2 email addresses.
        ds = SecurityServices.Fraud.Find("", "", "")
        ' With a missing result or fewer than three tables, the lists are not rebound and keep
        ' whatever items they already had.
        If (ds IsNot Nothing) AndAlso (ds.Tables.Count > 2) Then
            lstEmail.DataTextField = "EmailAddress"
            lstEmail.DataValueField = "EmailAddress"
            lstEmail.DataSource = ds.Tables(2)
            lstEmail.DataBind()
            lstDomain.DataTextField = "DomainName"
            lstDomain.DataValueField = "DomainName"
            lstDomain.DataSource = ds.Tables(1)
            lstDomain.DataBind()
            lstIP.DataTextField = "IPAddress"
            lstIP.DataValueField = "IPAddress"
            lstIP.DataSource = ds.Tables(0)
            lstIP.DataBind()
        End If
    End Sub

    Private Sub btnNewEmail_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnNewEmail.Click
        If EmailField.Text.Trim.Length > 0 Then
            SecurityServices.Fraud.AddNewEmailAddress(EmailField.Text.Trim.ToLower)
        End If
        LoadLists()
    End Sub

    Private Sub btnNewIP_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnNewIP.Click
        If IPField.Text.Trim.Length > 0 Then
            SecurityServices.Fraud.AddNewIPAddress(IPField.Text.Trim.ToLower)
        End If
        LoadLists()
    End Sub

    Private Sub btnNewDomain_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnNewDomain.Click
        If DomainField.Text.Trim.Length > 0 Then
            SecurityServices.Fraud.AddNewDomainName(DomainField.Text.Trim.ToLower)
        End If
        LoadLists()
    End Sub

    Private Sub btnDeleteEmail_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnDeleteEmail.Click
        Dim i As Int32
        ' Items are only read during the loop, and rebinding waits until afterwards, so each
        ' delete sees a stable index. Value equals the shown address because both fields are bound
        ' to the same column.
        For i = 0 To lstEmail.Items.Count - 1
            If lstEmail.Items(i).Selected Then
                SecurityServices.Fraud.DeleteEmailAddress(lstEmail.Items(i).Value)
            End If
        Next
        LoadLists()
    End Sub

    Private Sub btnDeleteIP_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnDeleteIP.Click
        Dim i As Int32
        For i = 0 To lstIP.Items.Count - 1
            If lstIP.Items(i).Selected Then
                SecurityServices.Fraud.DeleteIPAddress(lstIP.Items(i).Value)
            End If
        Next
        LoadLists()
    End Sub

    Private Sub btnDeleteDomain_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnDeleteDomain.Click
        Dim i As Int32
        For i = 0 To lstDomain.Items.Count - 1
            If lstDomain.Items(i).Selected Then
                SecurityServices.Fraud.DeleteDomainName(lstDomain.Items(i).Value)
            End If
        Next
        LoadLists()
    End Sub
End Class
