' Lists logged events in a paged grid and lets the user delete single events or clear the whole
' log. Every change goes through LoadEvents, which rebinds the full event list so the grid
' reflects the log after each action.
Imports System.Data.SqlClient
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Security
Imports TorriTra.IXNOTRO.Core.SOLNOROStore

Public Class configuration_eventviewer
    Inherits BaseAdminPage

#Region " Windows Form Designer generated code "

    'Required by the Web Form Designer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Put user code to initialize the page here
        CheckThisPage(RolePermission.ViewEcommerceReports)
        CheckThisPage(RolePermission.ViewConfiguration)
        If Not Me.Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If

        If Not Page.IsPostBack Then
            LoadEvents()
        End If
    End Sub

    Public Sub LoadEvents()
        dgEvents.DataSource = TorriTra.IXNOTRO.Core.EventLog.GetEvents()
        dgEvents.DataBind()
    End Sub

    Private Sub ClearEventsButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ClearEventsButton.Click
        TorriTra.IXNOTRO.Core.EventLog.ClearAllEvents()
        ' After clearing, any later page no longer exists, so the index is reset to the first page
        ' before rebinding.
        dgEvents.CurrentPageIndex = 0
        LoadEvents()
    End Sub

    Private Sub dgEvents_Delete(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgEvents.DeleteCommand
        Dim EventID As String = CStr(dgEvents.DataKeys(e.Item.ItemIndex))
        TorriTra.IXNOTRO.Core.EventLog.DeleteEvent(EventID)
        ' If the deleted event was the only row on a later page, moving back one page avoids
        ' binding past the end. For example, deleting the lone row at page index 2 rebinds at
        ' index 1.
        If dgEvents.Items.Count = 1 AndAlso dgEvents.CurrentPageIndex > 0 Then
            dgEvents.CurrentPageIndex -= 1
        End If
        LoadEvents()
    End Sub

    Private Sub dgEvents_PageIndexChanged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles dgEvents.PageIndexChanged
        ' The index is stored before reloading so the rebind shows the requested page.
        dgEvents.CurrentPageIndex = e.NewPageIndex
        LoadEvents()
    End Sub


End Class
