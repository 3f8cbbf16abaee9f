' Collects the billing address for the signed-in user's shopping cart, and also a shipping address
' when the checkout pipeline reports that the order needs one. Every request sends anonymous users
' to the login page, reloads the cart, reruns the checkout pipeline and sets up the panels and
' labels from its response. Only the first load fills the address book list and the address forms
' from the order. The address book row buttons copy a saved address into the order, save it and
' reload the page. The continue buttons validate the visible forms, write them into the order, add
' new addresses to the user's book, save, and move on to the shipping step.
Imports System.Web.UI.WebControls
Imports TorriTra.WebControls
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Membership
Imports TorriTra.IXNOTRO.Core.Contacts
Imports TorriTra.IXNOTRO.Core.Shipping
Imports TorriTra.IXNOTRO.Core.Orders
Imports TorriTra.IXNOTRO.Core.Pipelines

Public Class Checkout_Address
    Inherits BaseStorePage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary
    Protected WithEvents ContinueButton As System.Web.UI.WebControls.ImageButton
    Protected WithEvents AddressBookList As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ImageButton2 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents AddressBookPanel As System.Web.UI.WebControls.Panel
    Protected WithEvents MetaDescriptionControl As MetaTag
    Protected WithEvents MetaKeywordsControl As MetaTag
    Protected WithEvents AddressBookDescription As System.Web.UI.WebControls.Label
    Protected WithEvents AddressList As System.Web.UI.WebControls.DataList

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
        ' Set in Init on every request, postbacks included, because Init runs before the
        ' IsPostBack check in Page_Load.
        RequiresSSL = True
    End Sub

#End Region

    ''' <summary>
    ''' Holds the current cart, fetched again in every Page_Load. All later handlers read it, so it
    ''' is Nothing until Load has run.
    ''' </summary>
    Private thisOrder As Order
    ''' <summary>
    ''' Result of running the checkout pipeline on thisOrder. Its ShippingAddressRequired flag
    ''' chooses between the one-form and two-form layouts across the whole page.
    ''' </summary>
    Private pipeResponse As TorriTra.IXNOTRO.Core.Pipelines.OrderPipelineResponse

    Protected WithEvents CSSTag1 As CSSTag
    Protected WithEvents chkBillShipSame As System.Web.UI.WebControls.CheckBox
    Protected WithEvents msg As WebPageMessage
    Protected WithEvents btnContinue2 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnContinue3 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents pnl As System.Web.UI.WebControls.Panel
    Protected WithEvents lblFirstAddressInstructions As System.Web.UI.WebControls.Label
    Protected WithEvents lblSecond As System.Web.UI.WebControls.Label
    Protected WithEvents lblFirstAddressTitle As System.Web.UI.WebControls.Label
    Protected WithEvents lblSecondAddressTitle As System.Web.UI.WebControls.Label
    Protected WithEvents lblSecondAddressInstructions As System.Web.UI.WebControls.Label
    Protected WithEvents pnlSecondAddress As System.Web.UI.WebControls.Panel
    Protected WithEvents litSecondAddressHeader As System.Web.UI.WebControls.Literal
    Protected WithEvents litSecondAddressFooter As System.Web.UI.WebControls.Literal

    ''' <summary>
    ''' Holds the shipping address when shipping is required, and the billing address otherwise.
    ''' </summary>
    Protected WithEvents FirstAddressControl As AddressControl
    ''' <summary>
    ''' Always holds the billing address, and is visible only when shipping is required.
    ''' </summary>
    Protected WithEvents SecondAddressControl As AddressControl

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then

            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            CSSTag1.StyleSheetURL = PersonalizationServices.GetPersonalizedStyleSheet

            Me.PageTitle = "Address"

            CType(ContinueButton, Image).ImageUrl = ImageHelper.GetThemedButton("Continue.gif")
            CType(btnContinue2, Image).ImageUrl = ImageHelper.GetThemedButton("Continue.gif")
            CType(btnContinue3, Image).ImageUrl = ImageHelper.GetThemedButton("Continue.gif")

            ' Shifts the second form's tab order by 200 so that its tab indices stay apart from
            ' the first form's.
            SecondAddressControl.TabOrderOffSet = 200

        End If

        ' Checked on every request, postbacks included. Redirect with True ends the response, so
        ' nothing below runs for an anonymous user.
        If Not TorriTra.IXNOTRO.Core.SOLNOROStore.IsUserAuthenticated Then
            Response.Redirect("Checkout_Login.aspx", True)
        End If

        ' The cart and pipeline are reloaded even on postbacks, so button handlers see a
        ' pipelineResponse that matches the cart's current contents.
        thisOrder = TorriTra.IXNOTRO.Core.SOLNOROStore.GetCurrentShoppingCart
        pipeResponse = CheckoutPipeline.Run(thisOrder)

        ' Runs on every request, ahead of the click handlers, so the panels and form settings
        ' match the current pipeline response before OnContinue validates.
        ShowValidPanels()

        If Not Page.IsPostBack Then
            LoadAddress()


        End If

    End Sub

    ''' <summary>
    ''' Sets visibility and form requirements to match the user's saved addresses and pipeline
    ''' response; the address book is bound only on first load.
    ''' </summary>
    Private Sub ShowValidPanels()

        If TorriTra.IXNOTRO.Core.SOLNOROStore.GetCurrentUser.Addresses.Count > 0 Then
            AddressBookPanel.Visible = True
            If Not Page.IsPostBack Then
                PopulateAddressBookList()
            End If
        Else
            AddressBookPanel.Visible = False
        End If

        ' With shipping, the first form becomes shipping and the second becomes billing. Without
        ' it, the first form alone is billing, and the second form's labels are left unset because
        ' its panel is hidden.
        If pipeResponse.ShippingAddressRequired Then
            pnlSecondAddress.Visible = True
            chkBillShipSame.Visible = True

            lblFirstAddressTitle.Text = "Shipping Address"
            lblSecondAddressTitle.Text = "Billing Address"
            lblFirstAddressInstructions.Text = "Please enter your shipping address"
            Me.lblSecondAddressInstructions.Text = "Please enter your billing address"

            SetAddressRequirements(FirstAddressControl, True)
            SetAddressRequirements(SecondAddressControl, False)

        Else
            pnlSecondAddress.Visible = False
            chkBillShipSame.Visible = False

            lblFirstAddressTitle.Text = "Billing Address"
            lblFirstAddressInstructions.Text = "Please enter your billing address"

            SetAddressRequirements(FirstAddressControl, False)
        End If

    End Sub

    ''' <summary>
    ''' Each row's ItemIndex is later used as an index into this same Addresses collection by the
    ''' two Select methods, so their order must agree.
    ''' </summary>
    Private Sub PopulateAddressBookList()
        AddressList.DataSource = TorriTra.IXNOTRO.Core.SOLNOROStore.GetCurrentUser.Addresses
        AddressList.DataBind()
    End Sub


    ''' <summary>
    ''' Fills the forms from the order, and is called only on the first load. Empty names fall back
    ''' to the user's account, and a blank first form falls back to the first saved address.
    ''' </summary>
    Private Sub LoadAddress()
        Dim u As UserAccount = TorriTra.IXNOTRO.Core.SOLNOROStore.GetCurrentUser
        Dim book As AddressCollection
        If pipeResponse.ShippingAddressRequired Then

            ' If the order has no packages, packages are generated and the first form is not
            ' loaded from a package in this pass.
            If thisOrder.Packages.Length < 1 Then
                ' Handles a previously saved order that has changed to multiship
                thisOrder.GeneratePackages()
            Else
                FirstAddressControl.LoadFromAddress(thisOrder.Packages(0).DestinationAddress)
            End If

            SetAddressRequirements(FirstAddressControl, True)

            ' Only the empty part is filled. For example, with a form first name of "Ann" and a
            ' blank last name, only the last name is taken from the account.
            If FirstAddressControl.FirstName.Length < 1 Or FirstAddressControl.LastName.Length < 1 Then
                If Not u Is Nothing Then
                    If FirstAddressControl.FirstName.Length < 1 Then
                        FirstAddressControl.FirstName = u.FirstName
                    End If
                    If FirstAddressControl.LastName.Length < 1 Then
                        FirstAddressControl.LastName = u.LastName
                    End If
                End If
            End If

            ' Second Address Control is always billing
            If ContactServices.Addresses.Validate(thisOrder.BillingAddress) Then
                ' A billing address that passes validation unchecks the checkbox so the separate
                ' billing form is used. Otherwise the checkbox keeps the state it already has.
                chkBillShipSame.Checked = False
            End If
            SecondAddressControl.LoadFromAddress(thisOrder.BillingAddress)

            SetAddressRequirements(SecondAddressControl, False)

            If SecondAddressControl.FirstName.Length < 1 Or SecondAddressControl.LastName.Length < 1 Then
                If Not u Is Nothing Then
                    If SecondAddressControl.FirstName.Length < 1 Then
                        SecondAddressControl.FirstName = u.FirstName
                    End If
                    If SecondAddressControl.LastName.Length < 1 Then
                        SecondAddressControl.LastName = u.LastName
                    End If
                End If
            End If
        Else
            ' With no shipping, the single form shows the order's billing address.
            FirstAddressControl.LoadFromAddress(thisOrder.BillingAddress)
            SetAddressRequirements(FirstAddressControl, False)

            If FirstAddressControl.FirstName.Length < 1 Or FirstAddressControl.LastName.Length < 1 Then
                If Not u Is Nothing Then
                    If FirstAddressControl.FirstName.Length < 1 Then
                        FirstAddressControl.FirstName = u.FirstName
                    End If
                    If FirstAddressControl.LastName.Length < 1 Then
                        FirstAddressControl.LastName = u.LastName
                    End If
                End If
            End If

        End If

        ' Only the postal code is tested. A form that has names but no postal code is replaced
        ' entirely by the first saved address, which also overwrites the names filled above, and
        ' this applies to the shipping form when there are two forms.
        If TorriTra.IXNOTRO.Core.SOLNOROStore.GetCurrentUser.Addresses.Count > 0 Then
            If FirstAddressControl.PostalCode.Trim.Length < 1 Then 'empty form
                book = TorriTra.IXNOTRO.Core.SOLNOROStore.GetCurrentUser.Addresses
                FirstAddressControl.LoadFromAddress(book.Item(0))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies one address book entry into the order's billing address. An index at or past Count
    ''' does nothing.
    ''' </summary>
    Public Sub SelectBillingAddressFromBook(ByVal addressIndex As Integer)
        Dim addresses As AddressCollection

        addresses = TorriTra.IXNOTRO.Core.SOLNOROStore.GetCurrentUser.Addresses
        If Not addresses Is Nothing Then
            If addresses.Count > addressIndex Then
                Try
                    ContactServices.Addresses.Copy(addresses(addressIndex), thisOrder.BillingAddress)
                Catch exc As Exception
                    msg.ShowException(exc)
                End Try
                ' SaveOrder sits outside the Try, so the order is saved even when the copy raised
                ' an exception and the exception was shown.
                OrderServices.SaveOrder(thisOrder)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies one address book entry into every package's destination. With zero packages the loop
    ''' does nothing, but the order is still saved.
    ''' </summary>
    Public Sub SelectShippingAddressFromBook(ByVal addressIndex As Integer)
        Dim addresses As AddressCollection

        addresses = TorriTra.IXNOTRO.Core.SOLNOROStore.GetCurrentUser.Addresses
        If Not addresses Is Nothing Then
            If addresses.Count > addressIndex Then
                Try
                    For i As Integer = 0 To thisOrder.Packages.Length - 1
                        ContactServices.Addresses.Copy(addresses(addressIndex), thisOrder.Packages(i).DestinationAddress)
                    Next
                Catch exc As Exception
                    msg.ShowException(exc)
                End Try
                OrderServices.SaveOrder(thisOrder)
            End If
        End If
        addresses = Nothing
    End Sub

    ''' <summary>
    ''' All three continue buttons route to OnContinue.
    ''' </summary>
    Private Sub ContinueButton_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ContinueButton.Click
        OnContinue()
    End Sub

    ''' <summary>
    ''' Validates whichever forms apply. Only when every one passes does it write the addresses into
    ''' the cart and redirect to the shipping step; otherwise the page stays put with its messages.
    ''' </summary>
    Private Sub OnContinue()
        msg.Clear()
        Dim allgood As Boolean = False

        If pipeResponse.ShippingAddressRequired Then

            ' When billing is the same as shipping, only the first form is validated and the
            ' second form's contents are ignored.
            If chkBillShipSame.Checked Then
                ' Requirements are applied again before each Validate so that validation uses the
                ' shipping or billing flags that match the form's role.
                SetAddressRequirements(FirstAddressControl, True)
                If FirstAddressControl.Validate Then
                    allgood = True
                End If
            Else
                SetAddressRequirements(FirstAddressControl, True)
                SetAddressRequirements(SecondAddressControl, False)
                ' The non-short-circuit And calls both Validate methods even when the first fails.
                If FirstAddressControl.Validate And SecondAddressControl.Validate Then
                    allgood = True
                End If
            End If
        Else ' shipping address not required
            SetAddressRequirements(FirstAddressControl, False)
            If FirstAddressControl.Validate Then
                allgood = True
            End If
        End If
        If allgood Then
            WriteAddressToCart()
            Response.Redirect("Checkout_Shipping.aspx")
        End If

    End Sub

    ''' <summary>
    ''' Adds the address to the signed-in user's book unless AreAddressesEqual matches an existing
    ''' entry. The loop checks every entry, and the user is saved through UpdateCurrentUser only
    ''' when an address was added.
    ''' </summary>
    Public Sub StoreInAddressBook(ByRef a As Address)
        If TorriTra.IXNOTRO.Core.SOLNOROStore.IsUserAuthenticated Then

            Dim u As UserAccount = TorriTra.IXNOTRO.Core.SOLNOROStore.GetCurrentUser
            If Not u Is Nothing AndAlso Not u.Addresses Is Nothing Then
                Dim wasAddressFound As Boolean = False
                For Each b As Address In u.Addresses
                    If ContactServices.Addresses.AreAddressesEqual(b, a) Then
                        wasAddressFound = True
                    End If
                Next
                If Not wasAddressFound Then
                    u.Addresses.Add(a)
                    TorriTra.IXNOTRO.Core.SOLNOROStore.UpdateCurrentUser(u)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the forms into the order according to the pipeline response and the checkbox. It
    ''' stores each entered address in the address book, then saves the order once at the end in
    ''' every branch.
    ''' </summary>
    Public Sub WriteAddressToCart()
        If pipeResponse.ShippingAddressRequired Then
            If Not thisOrder.Packages Is Nothing Then
                For Each p As Package In thisOrder.Packages
                    ' Each package gets the result of its own GetAsAddress call on the first form.
                    p.DestinationAddress = FirstAddressControl.GetAsAddress
                Next
                ' The shipping address goes to the address book only when Packages is not Nothing.
                StoreInAddressBook(FirstAddressControl.GetAsAddress)
            End If
            If chkBillShipSame.Checked Then
                ' When the checkbox is ticked, billing is taken from the first form and no
                ' separate book entry is stored for it.
                thisOrder.BillingAddress = FirstAddressControl.GetAsAddress
            Else
                thisOrder.BillingAddress = SecondAddressControl.GetAsAddress
                StoreInAddressBook(SecondAddressControl.GetAsAddress)
            End If
        Else
            thisOrder.BillingAddress = FirstAddressControl.GetAsAddress
            StoreInAddressBook(FirstAddressControl.GetAsAddress)
        End If
        OrderServices.SaveOrder(thisOrder)
    End Sub

    ''' <summary>
    ''' The row's EditButton carries the Bill To image, so EditCommand means "bill to this address".
    ''' </summary>
    Private Sub AddressList_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataListCommandEventArgs) Handles AddressList.EditCommand
        msg.Clear()
        Dim addressIndex As Integer = e.Item.ItemIndex
        SelectBillingAddressFromBook(addressIndex)
        ' Redirecting to the same page makes the next request a fresh load, so LoadAddress refills
        ' the forms from the updated order.
        Response.Redirect("Checkout_Address.aspx")
    End Sub


    ''' <summary>
    ''' The row's UpdateButton carries the Ship To image, so UpdateCommand means "ship to this
    ''' address".
    ''' </summary>
    Private Sub AddressList_UpdateCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataListCommandEventArgs) Handles AddressList.UpdateCommand
        msg.Clear()
        Dim addressIndex As Integer = e.Item.ItemIndex
        SelectShippingAddressFromBook(addressIndex)
        Response.Redirect("Checkout_Address.aspx")
    End Sub


    ''' <summary>
    ''' Themes each address book row's buttons and fills in its address text.
    ''' </summary>
    Private Sub AddressList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataListItemEventArgs) Handles AddressList.ItemDataBound
        Dim lblAddressDisplay As Label
        ' Only Item and AlternatingItem rows carry an Address as DataItem, so header, footer and
        ' separator rows are skipped.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim EditButton As ImageButton = e.Item.FindControl("EditButton")
            If Not EditButton Is Nothing Then
                EditButton.ImageUrl = ImageHelper.GetThemedButton("BillTo.gif")
            End If

            Dim UpdateButton As ImageButton = e.Item.FindControl("UpdateButton")
            If Not UpdateButton Is Nothing Then
                UpdateButton.ImageUrl = ImageHelper.GetThemedButton("ShipTo.gif")
                ' Ship To is hidden when the order needs no shipping address, leaving only Bill
                ' To.
                If pipeResponse.ShippingAddressRequired = False Then
                    UpdateButton.Visible = False
                Else
                    UpdateButton.Visible = True
                End If
            End If

            lblAddressDisplay = e.Item.FindControl("AddressDisplay")
            If Not lblAddressDisplay Is Nothing Then
                ' AddressDisplay receives the HTML produced by ToHtmlString for this row's
                ' Address.
                lblAddressDisplay.Text = ContactServices.Addresses.ToHtmlString(CType(e.Item.DataItem, Address))
            End If
        End If
    End Sub

    Private Sub btnContinue2_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnContinue2.Click
        OnContinue()
    End Sub

    Private Sub btnContinue3_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnContinue3.Click
        OnContinue()
    End Sub

    ''' <summary>
    ''' Copies the show and require flags from WebAppSettings, using the Ship settings when
    ''' forShipping is True and the Bill settings otherwise. Both branches set the same properties,
    ''' so calling it again fully switches a form's role.
    ''' </summary>
    Private Sub SetAddressRequirements(ByRef a As AddressControl, ByVal forShipping As Boolean)
        If forShipping Then
            a.ShowMiddleInitial = WebAppSettings.ShipAddressShowMiddleInitial
            a.ShowCompanyName = WebAppSettings.ShipAddressShowCompany
            a.ShowPhoneNumber = WebAppSettings.ShipAddressShowPhone
            a.ShowFaxNumber = WebAppSettings.ShipAddressShowFax
            a.ShowWebSiteURL = WebAppSettings.ShipAddressShowWebSiteURL

            'Set Requirements
            a.RequireCompany = WebAppSettings.ShipAddressRequireCompany
            a.RequireFax = WebAppSettings.ShipAddressRequireFax
            a.RequireFirstName = WebAppSettings.ShipAddressRequireFirstName
            a.RequireLastName = WebAppSettings.ShipAddressRequireLastName
            a.RequirePhone = WebAppSettings.ShipAddressRequirePhone
            a.RequireWebSiteURL = WebAppSettings.ShipAddressRequireWebSiteURL
        Else
            a.ShowMiddleInitial = WebAppSettings.BillAddressShowMiddleInitial
            a.ShowCompanyName = WebAppSettings.BillAddressShowCompany
            a.ShowPhoneNumber = WebAppSettings.BillAddressShowPhone
            a.ShowFaxNumber = WebAppSettings.BillAddressShowFax
            a.ShowWebSiteURL = WebAppSettings.BillAddressShowWebSiteUrl

            a.RequireCompany = WebAppSettings.BillAddressRequireCompany
            a.RequireFax = WebAppSettings.BillAddressRequireFax
            a.RequireFirstName = WebAppSettings.BillAddressRequireFirstName
            a.RequireLastName = WebAppSettings.BillAddressRequireLastName
            a.RequirePhone = WebAppSettings.BillAddressRequirePhone
            a.RequireWebSiteURL = WebAppSettings.BillAddressRequireWebSiteURL
        End If

    End Sub

End Class
