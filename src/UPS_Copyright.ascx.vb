Public MustInherit Class UPS_Copyright
    Inherits System.Web.UI.UserControl

    Protected WithEvents logoImage As System.Web.UI.HtmlControls.HtmlImage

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
        'Put user code to initialize the page here
        If Request.IsSecureConnection Then
            logoImage.Src = TorriTra.IXNOTRO.Core.WebAppSettings.SiteSecureRoot & "images/resources/upslogo.gif"
        Else
            logoImage.Src = TorriTra.IXNOTRO.Core.WebAppSettings.SiteStandardRoot & "images/resources/upslogo.gif"
        End If
    End Sub

End Class
