' Admin page that lists custom content pages in a grid and lets the user add, edit or delete them.
' Page_Load checks two permissions, then on first load sets the meta tags and binds the grid
' through LoadPages. Delete rebinds the grid afterwards, while edit and add redirect to the edit
' page with the page ID in the query string.
Imports TorriTra.IXNOTRO.Core
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class content_custompages
	Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

	'This call is required by the Web Form Designer.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub

	Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: This method call is required by the Web Form Designer
		'Do not modify it using the code editor.
		InitializeComponent()
	End Sub

#End Region

	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Both checks run on every request, including postbacks, before any data is read.
		SOLNOROStore.CheckThisPage(Security.RolePermission.SECURE_CONTENT_CUSTOMPAGES)
		SOLNOROStore.CheckThisPage(Security.RolePermission.SECURE_OPT_PRO_LEVEL_GOLD)

		If Not (Page.IsPostBack) Then
			MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
			MetaDescriptionControl.Content = WebAppSettings.MetaDescription
		End If

		If Not (Page.IsPostBack) Then
			LoadPages()
		End If

	End Sub

	Sub LoadPages()

		Dim customPage As New TorriTra.IXNOTRO.Core.Content.CustomPage
		Try
			' Load or bind errors are shown in msg instead of being thrown.
			dgList.DataSource = customPage.GetAllToDataTable
			dgList.DataBind()
		Catch ex As Exception
			msg.ShowException(ex)
		End Try
		customPage = Nothing

	End Sub

	Public Sub dgList_Delete(sender As Object, e As DataGridCommandEventArgs) Handles dgList.DeleteCommand
		' The clicked row's ItemIndex selects its key, so the grid's key field must hold the page
		' ID.
		Dim CustomPageID As String = CStr(dgList.DataKeys(e.Item.ItemIndex))
		Dim obj As New TorriTra.IXNOTRO.Core.Content.CustomPage
		' CInt throws on a non-numeric key, while the image delete below takes the same ID as a
		' string.
		obj.DeleteCustomPage(CInt(CustomPageID))
		obj = Nothing
		TorriTra.IXNOTRO.Core.Content.CustomPage.DeleteCustomPageImage(CustomPageID)
		LoadPages()
	End Sub

	Public Sub dgList_Edit(sender As Object, e As DataGridCommandEventArgs) Handles dgList.EditCommand
		Dim CustomPageID As String = CStr(dgList.DataKeys(e.Item.ItemIndex))
		Response.Redirect("content_custompages_edit.aspx?id=" & CustomPageID, True)
	End Sub

	Private Sub btnAddNewPage_Click(sender As Object, e As ImageClickEventArgs) Handles btnAddNewPage.Click
		msg.Clear()
		Try
			Dim newPageID As Integer
			Dim newpage As New TorriTra.IXNOTRO.Core.Content.CustomPage
			newpage.Name = "New Custom Page"
			newpage.Content = "Add Text or HTML Here"
			newpage.MenuName = "Menu Name"
			newpage.ShowInBottomMenu = 1

			' The page is saved with placeholder values so it gets an ID, and nothing is shown if
			' Save returns False.
			If newpage.Save() Then
				newPageID = newpage.ID
				If newPageID > 0 Then
					Response.Redirect("content_custompages_edit.aspx?id=" & CStr(newPageID), True)
				Else
					msg.ShowError("Coulnd't Create New Page!")
				End If
			End If
			newpage = Nothing
		Catch ex As Exception
			msg.ShowException(ex)
		End Try

	End Sub

End Class
