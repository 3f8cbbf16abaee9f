Imports TorriTra.IXNOTRO.Core

''' <summary>
''' The pop-up of a dashboard headline (HeadlinePopup.aspx?id=): its title, date and description
''' from the same headline service the dashboard lists.
''' </summary>
Partial Public Class HeadlinePopup
    Inherits BaseAdminPage

    Protected WithEvents lblTitle As System.Web.UI.WebControls.Label
    Protected WithEvents lblDate As System.Web.UI.WebControls.Label
    Protected WithEvents lblDescription As System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Checks the DefaultPage permission, then on the first request fills the labels from the
    ''' headline whose ID matches the "id" query value. If no row matches, the labels keep their
    ''' markup text. If several rows match, the last one wins.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SOLNOROStore.CheckThisPage(New Security.RolePermission() {Security.RolePermission.DefaultPage})
        If Not Page.IsPostBack Then
            Try
                ' The whole headline list is fetched and scanned, because the service call takes
                ' no ID.
                Dim ds As DataSet = New EvneZa.EvdaNos().GetGarbeTor2Headlines()
                For Each r As DataRow In ds.Tables(0).Rows
                    If CStr(r("ID")) = Request.QueryString("id") Then
                        lblTitle.Text = HttpUtility.HtmlEncode(r("Title") & "")
                        ' CDate throws on a value that is not a date. The title set just before it
                        ' then stays on the page.
                        lblDate.Text = CDate(r("DatePosted")).ToLongDateString()
                        lblDescription.Text = HttpUtility.HtmlEncode(r("Description") & "")
                    End If
                Next
            Catch ex As Exception
                ' Errors only go to the trace output, and the page still renders.
                Trace.Warn(ex.Message)
            End Try
        End If
    End Sub

End Class
