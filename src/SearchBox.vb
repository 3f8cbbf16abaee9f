' Provides a reusable search box: a caption, a keyword text box and a themed Go button that send
' the search to the site's search page. On the first request it sets the caption from the site
' terms, the button image from the theme and the box width from Columns. It also fills the box
' with any Keyword request parameter, so the current search shows again. Clicking the button
' redirects to search.aspx under the site's standard root, with the typed keyword URL-encoded.
Imports TorriTra.IXNOTRO.Core


#Region " SearchBox "

Public MustInherit Class SearchBox
    Inherits System.Web.UI.UserControl

    Protected WithEvents TitleLabel As System.Web.UI.WebControls.Label
    Protected WithEvents boxSearchBox As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSearchBox As System.Web.UI.WebControls.ImageButton
    ''' <summary>
    ''' Defaults to 10 character columns. It is copied to the text box only in the first-request
    ''' branch of Page_Load, so set it before that runs.
    ''' </summary>
    Dim iColumns As Integer = 10

#Region " Web Form Designer Generated Code "

    Protected WithEvents DefaultButtons1 As MetaBuilders.WebControls.DefaultButtons

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Public Property Columns() As Integer

        Get
            Return iColumns
        End Get

        Set(ByVal Value As Integer)

            iColumns = Value
        End Set
    End Property

    Sub Page_Load(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Load

        Trace.Write("Search Box Control Started")

        If Not IsPostBack Then

            TitleLabel.Text = TorriTra.IXNOTRO.Core.Content.SiteTerms.GetTerm("Search")
            btnSearchBox.ImageUrl = TorriTra.IXNOTRO.Core.ImageHelper.GetThemedButton("Go.gif")
            boxSearchBox.Columns = iColumns

            ' In VB a string compared with Nothing matches an empty string, so a missing or empty
            ' Keyword leaves the box blank.
            If Request.Params("Keyword") <> Nothing Then

                boxSearchBox.Text = Request.Params("Keyword")

            End If

        End If

    End Sub

    Sub btnSearchBox_OnClick(ByVal Sender As Object, ByVal E As System.Web.UI.ImageClickEventArgs)
        Page.SmartNavigation = False
        ' UrlEncode escapes spaces, ampersands and similar characters, so the keyword stays whole
        ' as one query-string value.
        Response.Redirect(TorriTra.IXNOTRO.Core.WebAppSettings.SiteStandardRoot & "search.aspx?Keyword=" & Server.UrlEncode(boxSearchBox.Text))
    End Sub

End Class

#End Region
