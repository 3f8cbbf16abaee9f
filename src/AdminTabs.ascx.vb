Imports System.Web.UI.WebControls
Imports System.Web


''' <summary>
''' Back-office tab strip. It shows a warning while the store is closed and highlights the tab given
''' by ActiveTab.
''' </summary>
Public MustInherit Class AdminTabs
    Inherits System.Web.UI.UserControl

    Protected WithEvents imgProducts As System.Web.UI.WebControls.Image
    Protected WithEvents imgPeople As System.Web.UI.WebControls.Image
    Protected WithEvents imgOrders As System.Web.UI.WebControls.Image
    Protected WithEvents imgReports As System.Web.UI.WebControls.Image
    Protected WithEvents imgContent As System.Web.UI.WebControls.Image
    Protected WithEvents imgSettings As System.Web.UI.WebControls.Image
    Protected WithEvents imgToStore As System.Web.UI.WebControls.Image
    Protected WithEvents imgHome As System.Web.UI.WebControls.Image
    Protected WithEvents msgOpenClosed As TorriTra.WebControls.WebPageMessage
    Protected WithEvents ProductMenu As System.Web.UI.HtmlControls.HtmlGenericControl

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
    ''' <summary>
    ''' 0 Home, 1 Products, 2 Content, 3 People, 4 Orders, 5 Reports, 6 Settings. The default of 1
    ''' highlights Products, and any other value highlights no tab.
    ''' </summary>
    Private iActiveTab As Integer = 1
    ''' <summary>
    ''' Must be set before this control's Load runs. Setting it in the hosting page's Page_Load
    ''' works, because the page loads before its child controls.
    ''' </summary>
    Public Property ActiveTab() As Integer
        Get
            Return iActiveTab
        End Get
        Set(ByVal Value As Integer)
            iActiveTab = Value
        End Set
    End Property

    Public Sub Page_Load(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Load
        ' Runs on every request, postbacks included, so the message always follows the current
        ' setting.
        If TorriTra.IXNOTRO.Core.WebAppSettings.StoreClosed Then
            msgOpenClosed.ShowWarning("The store is currently closed. <a class=""BVSmallText"" href=""content_storeclosed.aspx"">Change Settings</a>")
        Else
            msgOpenClosed.Clear()
        End If
        SetVisibleTab()
    End Sub


    Sub SetVisibleTab()
        'Most base GarbeTor Admin Pages require this control to set visible the correct Tab SUB-MENU
        'and highlight the correct button
        'If the Page needs to override the default 1.0 Theme setting for Tab Highlighting,
        '    1) Add a Protected variable to hold the object name of the new Tab active image
        '    2) Modify the control by calling a custom SUB
        '    3) Modify the control by setting Visible=false on sub-tabs NOT being used by this page

        'Clear Primary Tab
        imgProducts.ImageUrl = "../images/buttons/admin/MenuProductsOff.gif"
        imgPeople.ImageUrl = "../images/buttons/admin/MenuPeopleOff.gif"
        imgOrders.ImageUrl = "../images/buttons/admin/MenuOrdersOff.gif"
        imgReports.ImageUrl = "../images/buttons/admin/MenuReportsOff.gif"
        imgContent.ImageUrl = "../images/buttons/admin/MenuContentOff.gif"
        imgSettings.ImageUrl = "../images/buttons/admin/MenuSettingsOff.gif"

        'Set the correct primary tab highlighted
        Select Case iActiveTab
            Case 0 'Home
                ' Home is not reset above, so case 0 is the only place its image is set here.
                imgHome.ImageUrl = "../images/buttons/admin/MenuHomeOn.gif"
            Case 1 'Products
                imgProducts.ImageUrl = "../images/buttons/admin/MenuProductsOn.gif"
            Case 3 'People
                imgPeople.ImageUrl = "../images/buttons/admin/MenuPeopleOn.gif"
            Case 4 'Orders
                imgOrders.ImageUrl = "../images/buttons/admin/MenuOrdersOn.gif"
            Case 5 'Reports
                imgReports.ImageUrl = "../images/buttons/admin/MenuReportsOn.gif"
            Case 2 'Content
                imgContent.ImageUrl = "../images/buttons/admin/MenuContentOn.gif"
            Case 6 'Settings
                imgSettings.ImageUrl = "../images/buttons/admin/MenuSettingsOn.gif"
        End Select
    End Sub

End Class
