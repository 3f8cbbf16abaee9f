Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Content
Imports TorriTra.IXNOTRO.Core.Security

''' <summary>
''' Edits one existing custom content page and manages its menu button image. On the first request,
''' Page_Load reads the page id from the query string, loads the record and fills the form. It also
''' copies the id into inEditID, which carries it across postbacks. Save, upload and remove all read
''' that id back: save reloads the record before overwriting its fields, while upload and remove
''' replace or delete the image file and then call LoadMenuImage to redraw the preview. Both
''' permission checks run on every request before any other work.
''' </summary>
Public Class content_custompages_edit
    Inherits BaseAdminPage

    Protected WithEvents inName As System.Web.UI.WebControls.TextBox
    Protected WithEvents inMenuName As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkShowInBottomMenu As System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnSave As System.Web.UI.WebControls.ImageButton
    Protected WithEvents MenuButton As System.Web.UI.WebControls.Image
    Protected WithEvents btnUpload As System.Web.UI.WebControls.ImageButton
    Protected WithEvents inImageURL As System.Web.UI.HtmlControls.HtmlInputFile
    Protected WithEvents RemoveButton As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ButtonAnim As System.Web.UI.WebControls.Literal
    Protected WithEvents FirstFocus1 As MetaBuilders.WebControls.FirstFocus
    Protected WithEvents DefaultButtons1 As MetaBuilders.WebControls.DefaultButtons
    Protected WithEvents MetaTag1 As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents DescriptionField As System.Web.UI.WebControls.TextBox
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents inEditID As System.Web.UI.WebControls.TextBox

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim PageID As String

        'Put user code to initialize the page here
        SOLNOROStore.CheckThisPage(RolePermission.LoginToAdmin)
        SOLNOROStore.CheckThisPage(RolePermission.ContentEdit)

        ' Meta tag values are only set on the first request, so postbacks rely on the controls
        ' keeping their own state.
        If Page.IsPostBack = False Then
            Me.MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            Me.MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If

        If Me.Page.IsPostBack = False Then
            PageID = Request.Params("id")
            ' Opening the editor without an id goes back to the page list, because every later
            ' action needs a record id.
            If PageID = Nothing Then
                'No ID Came Back
                Response.Redirect("content_custompages.aspx", True)
            Else

                Dim cp As New CustomPage()

                ' The query string value goes straight to Convert.ToInt32, so it must be numeric.
                ' An id that loads no record also returns to the list.
                If cp.Load(Convert.ToInt32(PageID)) = True Then
                    'Save EditID to hidden field id
                    Me.inEditID.Text = PageID
                    'Populate Text from database record
                    Me.inName.Text = cp.Name
                    Me.DescriptionField.Text = cp.Content
                    Me.inMenuName.Text = cp.MenuName
                    ' The flag is stored as an integer, and only the value 1 ticks the box.
                    If cp.ShowInBottomMenu = 1 Then Me.chkShowInBottomMenu.Checked = True
                    LoadMenuImage()
                Else
                    '########'Could not load the page
                    Response.Redirect("content_custompages.aspx", True)

                End If
                cp = Nothing
            End If
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        Response.Redirect("content_custompages.aspx", True)
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        Me.msg.Clear()
        Try
            'Load Custom Page Object
            Dim cp As New CustomPage()

            ' The record is loaded again rather than built fresh, so any fields this form does not
            ' edit keep their stored values when Update runs.
            If cp.Load(Convert.ToInt32(Me.inEditID.Text)) = True Then

                'Store their values
                cp.Name = Me.inName.Text
                cp.Content = Me.DescriptionField.Text
                cp.MenuName = Me.inMenuName.Text
                ' The checkbox is mapped back to the integer form read in Page_Load: 1 when
                ' ticked, otherwise 0.
                If Me.chkShowInBottomMenu.Checked = True Then cp.ShowInBottomMenu = 1 Else cp.ShowInBottomMenu = 0

                'Call Update
                If (cp.Update() = True) Then
                    ' The True argument ends the response, so the list page is shown only after a
                    ' successful update.
                    Response.Redirect("content_custompages.aspx", True)
                    Return
                Else
                    '########'STORED PROC did not work
                    Me.msg.ShowError("Error While Saving Page")
                End If

            Else '########'Currently there are no records YES this should bomb!
                ' The same message covers a record that could no longer be loaded by the id held
                ' in inEditID.
                Me.msg.ShowError("Error While Saving Page")
            End If

        Catch exp As Exception
            Me.msg.ShowException(exp)
        End Try
    End Sub

    Public Sub LoadMenuImage()
        Me.ButtonAnim.Text = ""
        ' Clearing here also wipes any message set earlier in the same request, for example by the
        ' upload handler before it calls this method.
        Me.msg.Clear() 'clear anything that might have come up during page load.
        Me.MenuButton.Visible = True
        Dim ext As String

        Dim imageUrl As String = CustomPage.GetCustomPageImageURL(Me.inEditID.Text)

        ' A stored URL is made relative to the parent folder. An empty one falls back to the
        ' placeholder image, so imageUrl always has at least three characters for the extension
        ' test below.
        If (imageUrl.Trim().Length > 0) = True Then
            imageUrl = "../" & imageUrl
            MenuButton.ImageUrl = imageUrl
        Else
            imageUrl = "../images/NoImageAvailable.gif"
            MenuButton.ImageUrl = imageUrl
        End If

        'test for swf file
        ext = imageUrl.Substring(imageUrl.Length - 3, 3).ToLower
        If (ext = "swf") Then
            Me.MenuButton.Visible = False
            Me.ButtonAnim.Text = ImageHelper.GetSWFTag(imageUrl, 175, 50)
        End If

        'test for svg file
        If (ext = "svg") Then
            Me.MenuButton.Visible = False
            Me.ButtonAnim.Text = ImageHelper.GetSVGTag(imageUrl, 175, 50)
        End If
    End Sub

    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles RemoveButton.Click

        ' The image is deleted before the preview is rebuilt, so LoadMenuImage finds no URL and
        ' shows the placeholder.
        CustomPage.DeleteCustomPageImage(Me.inEditID.Text)
        LoadMenuImage()
    End Sub

    Private Sub btnUpload_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnUpload.Click
        Try
            Dim strFilePath As String
            Dim StartPos As Integer
            Dim ext As Object


            strFilePath = inImageURL.PostedFile.FileName
            If (strFilePath.Length < 1) = True Then
                msg.ShowWarning("Please enter a file name first to upload an image.")
                Return
            End If
            ' The extension is taken as the last four characters of the client file name, dot
            ' included. For example, "logo.PNG" gives ".PNG".
            StartPos = strFilePath.Length - 4
            ext = strFilePath.Substring(StartPos, 4)

            If (CheckExtension(ext)) Then

                'Delete the Custom Page Images
                CustomPage.DeleteCustomPageImage(Me.inEditID.Text)

                'Build new file name
                Dim NewName As String = Request.PhysicalApplicationPath & "images\"
                ' The id is parsed and reprinted, so " 7 " becomes "7". With ".GIF" the file is
                ' saved as images\CustomMenu7.gif under the application root.
                NewName = NewName & "CustomMenu" & Convert.ToInt32(Me.inEditID.Text.Trim).ToString() & ext.ToLower
                Me.inImageURL.PostedFile.SaveAs(NewName)

                LoadMenuImage()
            Else
                Me.msg.ShowError(GetCheckExtensionError)
            End If

        Catch exp As Exception
            Me.msg.ShowException(exp)
        End Try
    End Sub

    Public Function CheckExtension(ByVal sExt As String) As Boolean
        CheckExtension = False
        ' The comparison ignores case, and any value other than these five returns False.
        If sExt.ToLower = ".jpg" Then CheckExtension = True
        If sExt.ToLower = ".gif" Then CheckExtension = True
        If sExt.ToLower = ".png" Then CheckExtension = True
        If sExt.ToLower = ".swf" Then CheckExtension = True
        If sExt.ToLower = ".svg" Then CheckExtension = True
    End Function
    Public Function GetCheckExtensionError() As String
        Return "Images must be .jpg .gif .swf .svg or .png"
    End Function
End Class
