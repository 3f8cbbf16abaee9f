Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core

Public Class EmailThisPage
    Inherits UserControl

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

    Protected WithEvents imgEmail As System.Web.UI.WebControls.Image

    Protected WithEvents RemoteWindow1 As MetaBuilders.WebControls.RemoteWindow

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Not Page.IsPostBack Then
            ' ImageUrl is set only on first load; ViewState keeps it across postbacks.
            imgEmail.ImageUrl = ImageHelper.GetThemedButton("EmailThisPage.gif")
        End If

        ' UrlEncode keeps the current URL's own "?" and "&" from splitting the query string. This
        ' runs on every request so the link always matches the current URL.
        RemoteWindow1.NavigateUrl = "~/EmailFriend.aspx?page=" + Server.UrlEncode(Request.Url.AbsoluteUri)
    End Sub

End Class
