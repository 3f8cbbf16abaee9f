' Admin page for editing one address on a user account, or adding a new one. The first load reads
' UserID, index, CreateMode and DOC from the request into view state, and in edit mode fills
' AddressControl1 from the address at that index. Save validates the control, then either appends
' the address or replaces the one at EditIndex, saves the user, and returns to the user edit page.
' Cancel returns to the same page, but when DOC was present it first removes the address at
' EditIndex and saves the user.
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Security
Imports TorriTra.IXNOTRO.Core.Contacts
Imports TorriTra.IXNOTRO.Core.Membership

Public Class People_Users_Edit_Address
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnSave As System.Web.UI.WebControls.ImageButton

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
#End Region

    Protected WithEvents AddressControl1 As AddressControl

    ''' <summary>
    ''' Kept in view state so it survives postbacks. It reads as False until something sets it.
    ''' </summary>
    Private Property CreateMode() As Boolean
        Get
            If (ViewState("CreateMode") Is Nothing) Then
                Return False
            Else
                Return CType(ViewState("CreateMode"), Boolean)
            End If
        End Get
        Set(ByVal Value As Boolean)
            ViewState("CreateMode") = Value
        End Set
    End Property

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both checks run on every request, postbacks included.
        SOLNOROStore.CheckThisPage(RolePermission.SystemInfo)
        SOLNOROStore.CheckThisPage(RolePermission.Users_Permission)

        If (Not Page.IsPostBack) Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If

        ' These flags are set on every request, not just the first, so they are in force when
        ' Validate runs during the save postback.
        AddressControl1.RequireAddress = False
        AddressControl1.RequireCity = False
        AddressControl1.RequireCompany = False
        AddressControl1.RequireFax = False
        AddressControl1.RequireFirstName = False
        AddressControl1.RequireLastName = False
        AddressControl1.RequirePhone = False
        AddressControl1.RequirePostalCode = False
        AddressControl1.RequireRegion = False
        AddressControl1.RequireWebSiteURL = False
        AddressControl1.ShowCompanyName = True
        AddressControl1.ShowFaxNumber = True
        AddressControl1.ShowMiddleInitial = True
        AddressControl1.ShowPhoneNumber = True
        AddressControl1.ShowWebSiteURL = True

        'setup view state for page
        If (Not Page.IsPostBack) Then

            Dim userId As String = Nothing

            If (Not (Request.Params("UserID") Is Nothing)) Then
                userId = Request.Params("UserID")
                ' The click handlers read the user ID back from view state, because postbacks do
                ' not carry the original query string values.
                ViewState("UserID") = userId
            End If

            If (Not Request.Params("DOC") Is Nothing) Then
                ' Only the presence of DOC matters. Its value is ignored and 1 is stored.
                ViewState("DOC") = 1
            End If

            'create mode means that a new address is being added to the users profile
            If (Not Request.Params("CreateMode") Is Nothing) Then
                ' The presence of the parameter enables create mode, whatever its value.
                CreateMode = True
            End If

            If (Not CreateMode) Then
                ' -1 stands for no index. LoadAddressForUser then loads nothing, because it only
                ' accepts indexes of 0 or more.
                Dim addressIndex As Integer = -1

                'the address index refers to the item in the user account addresses collection
                If (Not Request.Params("index") Is Nothing) Then
                    ' A non-numeric index makes CInt throw here.
                    addressIndex = CInt(Request.Params("index"))
                    ViewState("EditIndex") = addressIndex
                Else
                    msg.ShowWarning("No address ID was found")
                End If

                LoadAddressForUser(userId, addressIndex)
            End If
        End If
    End Sub

    Private Sub LoadAddressForUser(ByVal userID As String, ByVal addressIndex As Integer)
        Dim user As UserAccount = MembershipServices.GetUserByID(CInt(userID))

        If (Not user Is Nothing) Then
            If (Not user.Addresses Is Nothing) Then
                ' The index must lie between 0 and Count - 1. With two addresses, indexes 0 and 1
                ' load, and 2 or -1 leave the control empty.
                If (user.Addresses.Count > addressIndex) AndAlso addressIndex >= 0 Then
                    Me.AddressControl1.LoadFromAddress(user.Addresses.Item(addressIndex))
                End If
            End If
        End If

        user = Nothing
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        ' With DOC set, cancelling deletes the address at EditIndex instead of just leaving the
        ' page. In create mode EditIndex is never stored, so i stays -1 and nothing is removed.
        If ViewState("DOC") IsNot Nothing Then
            'Delete from DB

            Dim i As Integer = -1
            If ViewState("EditIndex") IsNot Nothing Then
                i = CType(ViewState("EditIndex"), Integer)
            End If

            Dim UserAcct As UserAccount = MembershipServices.GetUserByID(CType(ViewState("UserID"), Integer))

            If UserAcct IsNot Nothing Then
                If UserAcct.Addresses IsNot Nothing Then
                    ' The range check uses the same rule as loading, so an out-of-range index
                    ' skips both the removal and the update.
                    If UserAcct.Addresses.Count > i AndAlso i >= 0 Then
                        UserAcct.Addresses.RemoveAt(i)
                        MembershipServices.UpdateUser(UserAcct)
                    End If
                End If
            End If
        End If

        ' The redirect happens whether or not anything was deleted.
        Response.Redirect("people_Users_edit.aspx?id=" & CStr(ViewState("UserID")))
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click

        ' On failed validation the handler returns and the page stays, so the control can show its
        ' errors.
        If Not AddressControl1.Validate() Then
            Return
        End If

        Dim Adr As Address = AddressControl1.GetAsAddress()

        ' If the control produces no address, nothing is saved and the page does not redirect.
        If Adr Is Nothing Then
            Return
        End If

        Dim userAcct As UserAccount = MembershipServices.GetUserByID(CType(ViewState("UserID"), Integer))

        ' If the user or the user's address list is missing, nothing is saved and the page stays
        ' where it is.
        If userAcct IsNot Nothing AndAlso userAcct.Addresses IsNot Nothing Then
            If (CreateMode) Then
                ' New addresses go to the end of the user's address list.
                userAcct.Addresses.Add(Adr)
            Else

                Dim targetIndex As Integer = -1

                If ViewState("EditIndex") IsNot Nothing Then
                    targetIndex = CType(ViewState("EditIndex"), Integer)
                End If

                ' With an out-of-range EditIndex nothing is replaced, but UpdateUser still runs
                ' and the page still redirects.
                If userAcct.Addresses.Count > targetIndex AndAlso targetIndex >= 0 Then
                    userAcct.Addresses.Item(targetIndex) = Adr
                End If
            End If

            MembershipServices.UpdateUser(userAcct)

            ' The redirect is reached only after UpdateUser, so reaching the user edit page means
            ' the update call was made.
            Response.Redirect("people_Users_edit.aspx?id=" & CStr(ViewState("UserID")))
        End If

    End Sub

End Class
