' Serves an admin page that lists product properties in a grid and links to a separate edit page.
' Page_Load checks two role permissions on every request, and fills the meta tags and the grid
' only on the first request. The New button creates a property of the type chosen in the
' drop-down, then redirects to the edit page with its new id. The grid's Edit and Delete commands
' read the row's key as the property id. ItemDataBound swaps each row's numeric type code for
' readable text.
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core

Public Class Products_ProductProperties
    Inherits BaseAdminPage

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents btnNew As System.Web.UI.WebControls.ImageButton
    Protected WithEvents dgList As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lstProductType As System.Web.UI.WebControls.DropDownList
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both permission checks run on every request, postbacks included, ahead of any button or
        ' grid event handler.
        SOLNOROStore.CheckThisPage(Security.RolePermission.SiteSetup)
        SOLNOROStore.CheckThisPage(Security.RolePermission.ManageCatalogContent)
        ' On postback the grid is not rebound here, so it relies on its saved state, and any
        ' handler that changes the data must call FillList itself, as the delete handler does.
        If Not (Page.IsPostBack) Then
            Me.MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            Me.MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            FillList()
        End If
    End Sub

    Private Sub FillList()
        Me.dgList.DataSource = CatalogServices.ProductProperties.ListProductProperties
        Me.dgList.DataBind()
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnNew.Click
        msg.Clear()
        Dim PropertyId As Integer
        ' The drop-down value is a string that CType must convert to ProductPropertyType, so the
        ' list values need to be the enum's numeric codes. A returned id above zero counts as
        ' success; zero or less shows the error message.
        PropertyId = CatalogServices.ProductProperties.CreateNewProductProperty(CType(Me.lstProductType.SelectedValue, TorriTra.IXNOTRO.Core.Catalog.ProductPropertyType))
        If PropertyId > 0 Then
            ' newmode=1 is added only here; the grid's Edit command sends the id alone.
            Response.Redirect("Products_ProductProperties_Edit.aspx?newmode=1&id=" & PropertyId)
        Else
            msg.ShowError("Error while attempting to create new property.")
        End If
    End Sub

    Private Sub dgList_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgList.EditCommand
        Dim PropertyBvin As Integer
        ' The grid's key for the clicked row is taken as the property id, which needs the grid's
        ' key field set to that id.
        PropertyBvin = CType(dgList.DataKeys(e.Item.ItemIndex), Integer)
        Response.Redirect("Products_ProductProperties_Edit.aspx?id=" & PropertyBvin)
    End Sub

    Private Sub dgList_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgList.DeleteCommand
        Dim PropertyBvin As Integer
        PropertyBvin = CType(dgList.DataKeys(e.Item.ItemIndex), Integer)
        CatalogServices.ProductProperties.DeleteProperty(PropertyBvin)
        ' The grid is rebound so the deleted row disappears, since Page_Load skips FillList on
        ' postback.
        FillList()
    End Sub

    Private Sub dgList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgList.ItemDataBound
        ' Only data rows carry the TypeCode label; header, footer and pager rows are skipped.
        If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then
            Dim TypeCodeField As Label
            TypeCodeField = CType(e.Item.FindControl("TypeCode"), Label)
            If TypeCodeField IsNot Nothing Then
                ' The label holds the numeric code written by data binding; CInt turns it back
                ' into the enum, and the translated text replaces it.
                TypeCodeField.Text = CatalogServices.ProductProperties.TranslateProductPropertyTypeCodeToString(CType(CInt(TypeCodeField.Text), TorriTra.IXNOTRO.Core.Catalog.ProductPropertyType))
            End If
        End If
    End Sub
End Class
