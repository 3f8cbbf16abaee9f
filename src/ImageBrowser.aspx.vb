Imports System.IO
Imports TorriTra.IXNOTRO.Core

''' <summary>
''' Lists the images of a folder of the site (startDir, with its sub-folders), uploads an image
''' into it, and returns the picked image's site path to ReturnUrl under the query name ReturnName.
''' </summary>
Public Class ImageBrowser
    Inherits BaseAdminPage

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents lblFolder As System.Web.UI.WebControls.Label
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents dgImages As System.Web.UI.WebControls.DataGrid
    Protected WithEvents ImageUpload As System.Web.UI.WebControls.FileUpload
    Protected WithEvents btnUpload As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton

    ''' <summary>
    ''' These are compared with the lowercased file extension, so ".JPG" also counts. Both the
    ''' listing and the upload check use this list.
    ''' </summary>
    Private Shared ReadOnly ImageExtensions() As String = {".gif", ".jpg", ".jpeg", ".png", ".bmp"}

    ''' <summary>
    ''' Both permissions are checked, so the user needs both to open the page.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SOLNOROStore.CheckThisPage(Security.RolePermission.BlueVelvetDatabase)
        SOLNOROStore.CheckThisPage(Security.RolePermission.ProductCatalog)
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            ' The first request's query values are kept in ViewState, so the upload and select
            ' postbacks still have them.
            ViewState("ReturnUrl") = Request.Params("ReturnUrl") & ""
            ViewState("ReturnName") = Request.Params("ReturnName") & ""
            ' Backslashes become slashes and outer slashes are trimmed, so "\images\products\"
            ' becomes "images/products", a path relative to the web root. An empty value means the
            ' root itself.
            ViewState("StartDir") = (Request.Params("startDir") & "").Replace("\"c, "/"c).Trim("/"c)
            LoadImages()
        End If
    End Sub

    ''' <summary>
    ''' The folder's full path, or Nothing when it lies outside the web root.
    ''' </summary>
    Private Function FolderPath() As String
        ' Both paths end in exactly one separator, so a sibling such as "C:\site2\" cannot pass as
        ' inside "C:\site\". GetFullPath resolves "..", so a startDir of "../x" lands outside and
        ' gives Nothing.
        Dim root As String = Path.GetFullPath(Request.PhysicalApplicationPath).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim folder As String = Path.GetFullPath(Path.Combine(root, CStr(ViewState("StartDir")))).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        If Not folder.StartsWith(root, StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Return folder
    End Function

    Private Sub LoadImages()
        lblFolder.Text = HttpUtility.HtmlEncode(CStr(ViewState("StartDir")))
        Dim folder As String = FolderPath()
        If folder Is Nothing Then
            msg.ShowError("That folder is outside the site.")
            Return
        End If
        Dim dt As New DataTable
        dt.Columns.Add("SitePath", GetType(String))
        ' A folder that does not exist yet gives an empty grid, not an error.
        If Directory.Exists(folder) Then
            ' Root length plus one also skips the separator. With root "C:\site" (7 characters),
            ' "C:\site\images\a.gif" gives "images\a.gif", stored as "images/a.gif".
            Dim root As Integer = Path.GetFullPath(Request.PhysicalApplicationPath).TrimEnd(Path.DirectorySeparatorChar).Length + 1
            Dim files() As String = Directory.GetFiles(folder, "*", SearchOption.AllDirectories)
            Array.Sort(files)
            For Each f As String In files
                If Array.IndexOf(ImageExtensions, Path.GetExtension(f).ToLower) >= 0 Then
                    dt.Rows.Add(f.Substring(root).Replace(Path.DirectorySeparatorChar, "/"c))
                End If
            Next
        End If
        dgImages.DataSource = dt
        dgImages.DataBind()
    End Sub

    Private Sub dgImages_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgImages.ItemDataBound
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            ' The "../" prefix makes the preview URL go one folder up from this page to reach the
            ' site path.
            CType(e.Item.FindControl("imgPreview"), System.Web.UI.WebControls.Image).ImageUrl = "../" & CStr(DataBinder.Eval(e.Item.DataItem, "SitePath"))
        End If
    End Sub

    Private Sub dgImages_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgImages.ItemCommand
        If e.CommandName = "Select" Then
            ' The clicked row's data key is used as the site path to return.
            ReturnToCaller(CStr(dgImages.DataKeys(e.Item.ItemIndex)))
        End If
    End Sub

    ''' <summary>
    ''' Goes back to ReturnUrl, with ReturnName set to the picked image when there is one.
    ''' </summary>
    Private Sub ReturnToCaller(ByVal sitePath As String)
        Dim url As String = CStr(ViewState("ReturnUrl"))
        ' The name and path are URL-encoded and joined with "&" or "?". ReturnUrl
        ' "edit.aspx?id=5", ReturnName "img" and path "images/a.gif" give
        ' "edit.aspx?id=5&img=images%2fa.gif".
        If sitePath IsNot Nothing AndAlso CStr(ViewState("ReturnName")).Length > 0 Then
            url &= If(url.Contains("?"), "&", "?") & Server.UrlEncode(CStr(ViewState("ReturnName"))) & "=" & Server.UrlEncode(sitePath)
        End If
        Response.Redirect(url)
    End Sub

    Private Sub btnUpload_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnUpload.Click
        msg.Clear()
        Dim folder As String = FolderPath()
        ' Nothing is saved when the folder lies outside the web root.
        If folder Is Nothing Then Return
        If Not ImageUpload.HasFile OrElse Array.IndexOf(ImageExtensions, Path.GetExtension(ImageUpload.FileName).ToLower) < 0 Then
            msg.ShowWarning("Please choose a .gif, .jpg, .png or .bmp image to upload.")
        Else
            ' CreateDirectory also makes missing parent folders, and it does nothing when the
            ' folder already exists.
            Directory.CreateDirectory(folder)
            ' GetFileName drops any client-side folder part, so the file lands directly in the
            ' chosen folder under its own name.
            ImageUpload.SaveAs(Path.Combine(folder, Path.GetFileName(ImageUpload.FileName)))
            msg.ShowOK("Image uploaded.")
        End If
        ' The list is rebuilt after both outcomes, so a new image shows at once.
        LoadImages()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        ' Nothing returns to ReturnUrl without adding a parameter.
        ReturnToCaller(Nothing)
    End Sub

End Class
