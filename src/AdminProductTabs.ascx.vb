' A user control for the product admin pages whose tab links each raise ButtonClicked and then
' redirect to an edit page, passing along the current request's "id" value. The continue link
' instead returns to the product list for the category stored in session. On first load only, it
' scans the application's plugins\admin\product folder for .ascx files and writes one HTML table
' row per file into litPlugins. Each row links to PluginProduct.aspx with the file name as the
' module parameter.
#Region " Imports "

Imports System
Imports System.IO
Imports System.Data.SqlClient
Imports System.ComponentModel

Imports BVSoftware
Imports TorriTra.IXNOTRO.Core
Imports BVSoftware.Commerce
Imports System.Web.UI.WebControls
Imports System.Text

#End Region

Public MustInherit Class AdminProductTabs
	Inherits System.Web.UI.UserControl

	''' <summary>
	''' Raised by every click handler in this control before its redirect, with the clicked link as
	''' sender and empty args, so the hosting page can react before the request moves on.
	''' </summary>
	Event ButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs)

#Region " Web Form Designer Generated Code "

	Protected WithEvents lnkInfo As LinkButton
    Protected WithEvents lnkCategories As LinkButton
    Protected WithEvents lnkInventory As LinkButton
    Protected WithEvents lnkImages As LinkButton
	Protected WithEvents lnkRelated As LinkButton
	Protected WithEvents lnkFiles As LinkButton
	Protected WithEvents lnkReviews As LinkButton
    Protected WithEvents lnkVolumeDiscounts As LinkButton
    Protected WithEvents lnkChoices As LinkButton
	''' <summary>
	''' Receives the raw HTML rows built by AddHeader and AddPlugin; it stays empty when the plugin
	''' folder is missing or has no .ascx files.
	''' </summary>
	Protected WithEvents litPlugins As Literal
	
	'This call is required by the Web Form Designer.
	<DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub
	'NOTE: The following procedure is required by the Web Form Designer
	'It can be modified using the Web Form Designer.
	'Do not modify it using the code editor.
	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: This method call is required by the Web Form Designer
		'Do not modify it using the code editor.
		InitializeComponent()
	End Sub
	Protected WithEvents lnkContinue As System.Web.UI.WebControls.LinkButton

#End Region

	Public Sub Page_Load(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles MyBase.Load
		' Plugin rows are built only on the first request; on postback the Literal's Text comes
		' back from view state instead of being rebuilt.
		If Not Page.IsPostBack Then LoadPlugins()
	End Sub

	Private Sub lnkInfo_Click( _
						ByVal sender As Object, _
						ByVal e As System.EventArgs) Handles lnkInfo.Click

		RaiseEvent ButtonClicked(lnkInfo, System.EventArgs.Empty)

		Page.SmartNavigation = False
		' Request("id") looks in the query string, form, cookies and server variables in turn; if
		' none has it, the URL ends with an empty id.
		Response.Redirect("products_products_edit.aspx?id=" & Request("id"))

	End Sub

    Private Sub lnkCategories_Click( _
                        ByVal sender As Object, _
                        ByVal e As System.EventArgs) Handles lnkCategories.Click

        RaiseEvent ButtonClicked(lnkCategories, System.EventArgs.Empty)

        Page.SmartNavigation = False
        Response.Redirect("products_products_edit_categories.aspx?id=" & Request("id"))

    End Sub

    Private Sub lnkInventory_Click( _
                    ByVal sender As Object, _
                    ByVal e As System.EventArgs) Handles lnkInventory.Click

        RaiseEvent ButtonClicked(lnkInventory, System.EventArgs.Empty)

        Page.SmartNavigation = False
        Response.Redirect("products_products_edit_inventory.aspx?id=" & Request("id"))

    End Sub

    Private Sub lnkImages_Click( _
                ByVal sender As Object, _
                ByVal e As System.EventArgs) Handles lnkImages.Click

        RaiseEvent ButtonClicked(lnkImages, System.EventArgs.Empty)

        Page.SmartNavigation = False
        Response.Redirect("products_products_edit_images.aspx?id=" & Request("id"))

    End Sub

	Private Sub lnkRelated_Click( _
				ByVal sender As Object, _
				ByVal e As System.EventArgs) Handles lnkRelated.Click

		RaiseEvent ButtonClicked(lnkRelated, System.EventArgs.Empty)

		Page.SmartNavigation = False
		Response.Redirect("products_products_edit_related.aspx?id=" & Request("id"))

	End Sub


	Private Sub lnkFiles_Click( _
				ByVal sender As Object, _
				ByVal e As System.EventArgs) Handles lnkFiles.Click

		RaiseEvent ButtonClicked(lnkFiles, System.EventArgs.Empty)

		Page.SmartNavigation = False
		Response.Redirect("products_products_edit_files.aspx?id=" & Request("id"))

	End Sub

	Private Sub lnkContinue_Click( _
				ByVal sender As Object, _
				ByVal e As System.EventArgs) Handles lnkContinue.Click

		RaiseEvent ButtonClicked(lnkContinue, System.EventArgs.Empty)

		Page.SmartNavigation = False
		' Defaults to 0 when the session has no last browsed category, giving
		' products_products.aspx?categoryID=0.
		Dim catID As Integer = 0

		If Not Session("LastBrowseCategoryID") Is Nothing Then
			' For example, a stored value of 12 sends the user to
			' products_products.aspx?categoryID=12.
			catID = CInt(Session("LastBrowseCategoryID"))
		End If

		Response.Redirect("products_products.aspx?categoryID=" & CStr(catID))

	End Sub


	Private Sub lnkReviews_Click( _
			   ByVal sender As Object, _
			   ByVal e As System.EventArgs) Handles lnkReviews.Click

		RaiseEvent ButtonClicked(lnkReviews, System.EventArgs.Empty)

		Page.SmartNavigation = False
		Response.Redirect("products_products_edit_reviews.aspx?id=" & Request("id"))

	End Sub


	Private Sub lnkVolumeDiscounts_Click( _
			   ByVal sender As Object, _
			   ByVal e As System.EventArgs) Handles lnkVolumeDiscounts.Click

		RaiseEvent ButtonClicked(lnkVolumeDiscounts, System.EventArgs.Empty)

		Page.SmartNavigation = False
		Response.Redirect("products_products_edit_VolumeDiscounts.aspx?id=" & Request("id"))

	End Sub

	Private Sub lnkChoices_Click( _
			  ByVal sender As Object, _
			  ByVal e As System.EventArgs) Handles lnkChoices.Click

		RaiseEvent ButtonClicked(lnkChoices, System.EventArgs.Empty)

		Page.SmartNavigation = False
		Response.Redirect("products_products_edit_Choices.aspx?id=" & Request("id"))

	End Sub

	Private Sub LoadPlugins()
		Try
			Dim physicalPath As String
			Dim pluginPath As String
			Dim files As String()
			Dim i As Integer
			physicalPath = Request.PhysicalApplicationPath
			' Resolved against the application's root folder on disk, so the plugins live under
			' the site, not the current page's folder.
			pluginPath = Path.Combine(physicalPath, "plugins\admin\product\")
			If Directory.Exists(pluginPath) Then
				' The order of this array decides which row gets which style below.
				files = Directory.GetFiles(pluginPath, "*.ascx")
				If files.Length > 0 Then
					' The header row is written only when at least one plugin file exists.
					AddHeader()
					For i = 0 To files.Length - 1
						' Even indexes get ItemStyle1 and odd ones AlternateItemStyle1, so three
						' files render as normal, alternate, normal.
						If i Mod 2 = 0 Then
							AddPlugin(Path.GetFileName(files(i)), False)
						Else
							AddPlugin(Path.GetFileName(files(i)), True)
						End If
					Next
				End If
			End If
		Catch ex As Exception
			' Any failure while scanning is logged and swallowed, so the tabs still render, just
			' without plugin rows.
			EventLog.LogEvent(ex)
		End Try
	End Sub

	Private Sub AddHeader()
		' Assigns rather than appends, which clears any earlier text; it must run before
		' AddPlugin, which appends to what is here.
		Me.litPlugins.Text = "<tr><td class=""AlternateItemStyle1"" height=""25""><hr></td></tr>"
	End Sub

	Private Sub AddPlugin(ByVal moduleName As String, ByVal odd As Boolean)
		Dim sb As New StringBuilder
		sb.Append("<tr>")
		If (odd) Then
			sb.Append("<td class=""AlternateItemStyle1"" height=""25"">")
		Else
			sb.Append("<td class=""ItemStyle1"" height=""25"">")
		End If
		sb.Append("<a href=""PluginProduct.aspx?module=")
		sb.Append(moduleName)
		sb.Append("""><span>")
		' The link text drops the extension and turns underscores into spaces, so
		' Stock_Report.ascx shows as "Stock Report" while the href keeps module=Stock_Report.ascx.
		sb.Append(System.IO.Path.GetFileNameWithoutExtension(moduleName).Replace("_", " "))
		sb.Append("</span></a></td></tr>")
		Me.litPlugins.Text &= sb.ToString()
	End Sub


End Class
