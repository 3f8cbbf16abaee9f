' An admin edit page for one stored shipping method. On the first request it reads the method id
' from the request, keeps it in ViewState, and fills the name, type list, price adjustment,
' country and region lists and price levels. Every later handler builds a fresh ShipMethod, loads
' it by that saved id, applies one change, and rebinds the controls it affects, so no method
' object is kept between requests. Saving copies the form into the method, runs MethodValid to
' check that the chosen type's registration exists, and calls Update. The type list must be filled
' before any code reads its selected value.
Imports System.Web.UI.WebControls

Partial Public Class configuration_shipping_edit
    Inherits BaseAdminPage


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
    ''' Runs on every request, but the form is filled only on the first request. After that,
    ''' ViewState keeps the control contents and the handlers rebind what they change.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Two checks run, one for each permission, before any method data is read.
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.StoreSettings)
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.Ship_Methods)
        ' Meta tags are set only on the first request. Their values are then kept through
        ' postbacks with the rest of the page state.
        If Not Me.Page.IsPostBack Then
            MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription
        End If

        If Not Me.Page.IsPostBack Then
            ' A missing id converts to 0 and falls into the error branch below. For example, a
            ' request with id=7 goes on to load method 7.
            Dim id As Integer = CInt(Request.Params("id"))
            If id < 1 Then
                Me.msg.ShowError("No Valid ID Number found")
            Else
                ' This saved id is how the method is known on later requests. Every handler and
                ' loader below passes it to ShipMethod.Load, so they all act on the method picked
                ' here.
                Me.ViewState("EditID") = id
                Dim MyMethod As New TorriTra.IXNOTRO.Core.Shipping.ShipMethod
                If MyMethod.Load(id) Then
                    Me.inName.Text = MyMethod.Name
                    ' The items must exist before SetMethodType can select one, and
                    ' CheckMethodType reads lstType.SelectedValue.
                    PopulateMethodTypes()
                    SetMethodType(MyMethod.Type)
                    CheckMethodType()
                    ' Shows the stored adjustment as text. btnSave_Click later converts it back
                    ' with CDec.
                    Me.AdjustmentField.Text = CStr(MyMethod.Adjustment)
                    Dim numFormat As System.Globalization.CultureInfo
                    ' The two adjustment choices are labelled with the site culture's own symbols,
                    ' so a culture such as en-US shows "$" and "%". Their values are the numeric
                    ' adjustment-type codes that btnSave_Click saves back.
                    numFormat = System.Globalization.CultureInfo.CreateSpecificCulture(TorriTra.IXNOTRO.Core.WebAppSettings.SiteCultureCode)
                    If Not numFormat Is Nothing Then
                        Me.AdjustmentTypeField.Items.Clear()
                        Me.AdjustmentTypeField.Items.Add(New ListItem(numFormat.NumberFormat.CurrencySymbol, CStr(TorriTra.IXNOTRO.Interfaces.ShippingMethodAdjustmentType.Dollars)))
                        Me.AdjustmentTypeField.Items.Add(New ListItem(numFormat.NumberFormat.PercentSymbol, CStr(TorriTra.IXNOTRO.Interfaces.ShippingMethodAdjustmentType.Percent)))
                    End If
                    ' This runs after the items are rebuilt, so the stored adjustment type has an
                    ' item to match.
                    Me.AdjustmentTypeField.SelectByValue(MyMethod.AdjustmentType)
                Else
                    Me.msg.ShowError("Couldn't load shipping method!")
                End If
                MyMethod = Nothing
            End If
            ' These loaders also run when the id was invalid or the load failed. Each one binds
            ' only if its own Load succeeds, so in that case its list or grid stays unbound.
            LoadLevels()
            LoadCountries()
            LoadNOTCountries()
            LoadRegions()
            LoadNOTRegions()
        End If
    End Sub

    ''' <summary>
    ''' Leaves without saving. Restriction and level edits on this page were already written by
    ''' their own handlers, so Cancel does not undo them.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        Response.Redirect("configuration_shipping.aspx", True)
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        ' Clears any earlier message so that only this attempt's errors or warnings are shown.
        Me.msg.Clear()

        Dim MyMethod As New TorriTra.IXNOTRO.Core.Shipping.ShipMethod
        Try
            ' The method is reloaded by the saved id rather than kept from an earlier request.
            ' Only the fields set below are changed on the loaded record.
            If MyMethod.Load(Me.ViewState("EditID")) Then
                ' The selected value is the numeric string written by PopulateMethodTypes. CInt
                ' turns it back into a number, which is then assigned to the ShippingMethodType2
                ' variable.
                Dim shipType As TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2 = CInt(Me.lstType.SelectedValue)
                MyMethod.Name = Me.inName.Text.Trim
                MyMethod.Type = shipType
                ' Non-numeric text such as "abc" makes CDec throw. The Catch below shows the
                ' exception, and nothing is saved. A value like "2.50" becomes 2.5D.
                MyMethod.Adjustment = CDec(Me.AdjustmentField.Text)
                MyMethod.AdjustmentType = Me.AdjustmentTypeField.SelectedValue
                ' Validation runs after the fields are copied but before Update. If it fails,
                ' nothing is written, and MethodValid's warning stays on the page.
                If MethodValid(MyMethod.Type) = True Then
                    If MyMethod.Update() Then
                        ' The redirect happens only after a successful Update. If it fails, the
                        ' user stays on the page with the error message.
                        Response.Redirect("configuration_shipping.aspx", True)
                    Else
                        Me.msg.ShowError("Error while saving ship method!")
                    End If
                End If
            Else
                Me.msg.ShowError("Couldn't load ship method for update!")
            End If
        Catch ex As Exception
            ' Covers conversion failures and exceptions thrown from Load or Update, showing them
            ' through msg instead of an error page.
            Me.msg.ShowException(ex)
        End Try

        MyMethod = Nothing
    End Sub

    ''' <summary>
    ''' Each selected entry in inNOTCountries is passed to DelCountryRestriction. All four lists are
    ''' then rebound so they show the stored state.
    ''' </summary>
    Private Sub btnAddCountry_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAddCountry.Click
        Dim li As System.Web.UI.WebControls.ListItem
        Dim MyMethod As New TorriTra.IXNOTRO.Core.Shipping.ShipMethod
        If MyMethod.Load(Me.ViewState("EditID")) Then
            ' The item values are the country Code fields bound in LoadNOTCountries. If two items
            ' are selected, DelCountryRestriction is called twice, once per code.
            For Each li In Me.inNOTCountries.Items
                If li.Selected Then
                    MyMethod.DelCountryRestriction(li.Value)
                End If
            Next
        End If

        ' Rebinding clears the user's selection. Regions are reloaded here as well as countries.
        LoadCountries()
        LoadNOTCountries()
        LoadRegions()
        LoadNOTRegions()
        MyMethod = Nothing
    End Sub

    ''' <summary>
    ''' The mirror of btnAddCountry_Click. Each selected entry in inCountries is passed to
    ''' AddCountryRestriction, and then all four lists are rebound.
    ''' </summary>
    Private Sub btnDelCountry_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnDelCountry.Click
        Dim li As System.Web.UI.WebControls.ListItem
        Dim MyMethod As New TorriTra.IXNOTRO.Core.Shipping.ShipMethod
        If MyMethod.Load(Me.ViewState("EditID")) Then
            ' The values come from LoadCountries' Code field. If the load fails, no restriction
            ' changes, but the lists are still reloaded.
            For Each li In Me.inCountries.Items
                If li.Selected Then
                    MyMethod.AddCountryRestriction(li.Value)
                End If
            Next
        End If
        LoadCountries()
        LoadNOTCountries()
        LoadRegions()
        LoadNOTRegions()
        MyMethod = Nothing
    End Sub

    ''' <summary>
    ''' Each selected entry in inNOTRegions is passed to DelRegionRestriction by its region id. Only
    ''' the two region lists are rebound here.
    ''' </summary>
    Private Sub btnAddRegion_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAddRegion.Click
        Dim li As System.Web.UI.WebControls.ListItem
        Dim MyMethod As New TorriTra.IXNOTRO.Core.Shipping.ShipMethod
        If MyMethod.Load(Me.ViewState("EditID")) Then
            ' The item values are the "id" fields bound in LoadNOTRegions.
            For Each li In Me.inNOTRegions.Items
                If li.Selected Then
                    MyMethod.DelRegionRestriction(li.Value)
                End If
            Next
        End If

        LoadRegions()
        LoadNOTRegions()
        MyMethod = Nothing
    End Sub

    ''' <summary>
    ''' Each selected entry in inRegions is passed to AddRegionRestriction. The region lists are
    ''' rebound afterward.
    ''' </summary>
    Private Sub btnDelRegion_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnDelRegion.Click
        Dim li As System.Web.UI.WebControls.ListItem
        Dim MyMethod As New TorriTra.IXNOTRO.Core.Shipping.ShipMethod
        If MyMethod.Load(Me.ViewState("EditID")) Then
            For Each li In Me.inRegions.Items
                If li.Selected Then
                    MyMethod.AddRegionRestriction(li.Value)
                End If
            Next
        End If
        LoadRegions()
        LoadNOTRegions()
        MyMethod = Nothing
    End Sub

    ''' <summary>
    ''' The order of these Add calls is the display order of lstType. Each value is a
    ''' ShippingMethodType2 member converted to its numeric string. btnSave_Click and CheckMethodType
    ''' parse that string back with CInt.
    ''' </summary>
    Sub PopulateMethodTypes()
        ' Clearing first means a second call rebuilds the list instead of adding every type again.
        Me.lstType.Items.Clear()
        ' GetShippingMethodTypeName supplies the display text, and the enum member becomes the
        ' item's value string.
        Dim fixedRate As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FixedPrice), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FixedPrice)
        Me.lstType.Items.Add(fixedRate)
        Dim shipTotal As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.OrderTotal), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.OrderTotal)
        Me.lstType.Items.Add(shipTotal)
        Dim shipWeight As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.Weight), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.Weight)
        Me.lstType.Items.Add(shipWeight)
        Dim shipItem As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.ItemCount), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.ItemCount)
        Me.lstType.Items.Add(shipItem)
        Dim shipFedExDomestic As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExDomestic), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExDomestic)
        Me.lstType.Items.Add(shipFedExDomestic)
        Dim shipFedExInternational As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExInternational), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExInternational)
        Me.lstType.Items.Add(shipFedExInternational)
        Dim shipFedExEuroInt1stClass As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExEuroInt1stClass), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExEuroInt1stClass)
        Me.lstType.Items.Add(shipFedExEuroInt1stClass)
        Dim shipFedExDoorToDoor As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExEuroIntDoorToDoor), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExEuroIntDoorToDoor)
        Me.lstType.Items.Add(shipFedExDoorToDoor)
        Dim shipFedExIntPriority As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExEuroIntPriority), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExEuroIntPriority)
        Me.lstType.Items.Add(shipFedExIntPriority)
        Dim shipFedExIntDistPriority As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExEuroIntDistPriority), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExEuroIntDistPriority)
        Me.lstType.Items.Add(shipFedExIntDistPriority)
        Dim shipfedExIntDistEconomy As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExEuroIntDistEconomy), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExEuroIntDistEconomy)
        Me.lstType.Items.Add(shipfedExIntDistEconomy)
        Dim FedExExpress As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExExpress), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExExpress)
        Me.lstType.Items.Add(FedExExpress)
        Dim FedExExpressSaver As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExExpressSaver), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExExpressSaver)
        Me.lstType.Items.Add(FedExExpressSaver)
        Dim FedExPriorityOvernight As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExPriorityOvernight), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExPriorityOvernight)
        Me.lstType.Items.Add(FedExPriorityOvernight)
        Dim FedExStandardOvernight As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExStandardOvernight), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExStandardOvernight)
        Me.lstType.Items.Add(FedExStandardOvernight)
        Dim FedEx2Day As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedEx2Day), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedEx2Day)
        Me.lstType.Items.Add(FedEx2Day)
        Dim FedExGround As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExGround), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExGround)
        Me.lstType.Items.Add(FedExGround)
        Dim FedEx2DayAM As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedEx2DayAM), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedEx2DayAM)
        Me.lstType.Items.Add(FedEx2DayAM)
        Dim FedExFirstOvernight As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExFirstOvernight), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExFirstOvernight)
        Me.lstType.Items.Add(FedExFirstOvernight)
        Dim AvailableMethods As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPS1DayAir), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPS1DayAir)
        Me.lstType.Items.Add(AvailableMethods)
        Dim UPS1DayAirEarlyAM As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPS1DayAirEarlyAM), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPS1DayAirEarlyAM)
        Me.lstType.Items.Add(UPS1DayAirEarlyAM)
        Dim UPS1DayAirSaver As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPS1DayAirSaver), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPS1DayAirSaver)
        Me.lstType.Items.Add(UPS1DayAirSaver)
        Dim UPS2ndDayAirAM As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPS2ndDayAirAM), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPS2ndDayAirAM)
        Me.lstType.Items.Add(UPS2ndDayAirAM)
        Dim UPS2ndDayAir As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPS2ndDayAir), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPS2ndDayAir)
        Me.lstType.Items.Add(UPS2ndDayAir)
        Dim UPS3DaySelect As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPS3DaySelect), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPS3DaySelect)
        Me.lstType.Items.Add(UPS3DaySelect)
        Dim UPSGround As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSGround), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSGround)
        Me.lstType.Items.Add(UPSGround)
        Dim UPSWorldWideExpress As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSWorldWideExpress), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSWorldWideExpress)
        Me.lstType.Items.Add(UPSWorldWideExpress)
        Dim UPSStandardToCanada As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSStandardToCanada), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSStandardToCanada)
        Me.lstType.Items.Add(UPSStandardToCanada)
        Dim UPS3DaySelectCanada As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPS3DaySelectCanada), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPS3DaySelectCanada)
        Me.lstType.Items.Add(UPS3DaySelectCanada)
        Dim UPSWorldWideExpressPlus As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSWorldWideExpressPlus), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSWorldWideExpressPlus)
        Me.lstType.Items.Add(UPSWorldWideExpressPlus)
        Dim UPSWorldWideExpedited As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSWorldWideExpedited), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSWorldWideExpedited)
        Me.lstType.Items.Add(UPSWorldWideExpedited)
        Dim UPSChinaDomestic As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSChinaDomestic), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSChinaDomestic)
        Me.lstType.Items.Add(UPSChinaDomestic)
        Dim UPSJapanDomestic As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSJapanDomestic), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSJapanDomestic)
        Me.lstType.Items.Add(UPSJapanDomestic)
        Dim UPSMalaysian As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSMalaysian), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSMalaysian)
        Me.lstType.Items.Add(UPSMalaysian)
        Dim UPSPuertoRico As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSPuertoRico), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSPuertoRico)
        Me.lstType.Items.Add(UPSPuertoRico)
        Dim UPSSingaporeDomestic As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSSingaporeDomestic), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSSingaporeDomestic)
        Me.lstType.Items.Add(UPSSingaporeDomestic)
        Dim UPSThailandDomestic As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSThailandDomestic), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSThailandDomestic)
        Me.lstType.Items.Add(UPSThailandDomestic)
        Dim UPSSaver As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSSaver), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSSaver)
        Me.lstType.Items.Add(UPSSaver)
        Dim USPSLetters As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.USPSLetter), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.USPSLetter)
        Me.lstType.Items.Add(USPSLetters)
        Dim USPSFirstClassMail As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FirstClassMail), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FirstClassMail)
        Me.lstType.Items.Add(USPSFirstClassMail)
        Dim USPSFirstClassMailParcel As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FirstClassMailParcel), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FirstClassMailParcel)
        Me.lstType.Items.Add(USPSFirstClassMailParcel)
        Dim USPSPriorityMail As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.PriorityMail), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.PriorityMail)
        Me.lstType.Items.Add(USPSPriorityMail)
        Dim USPSPriorityMailFlatRate As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.PriorityMailCommercialFlatRate), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.PriorityMailCommercialFlatRate)
        Me.lstType.Items.Add(USPSPriorityMailFlatRate)
        Dim USPSPriorityMailSmallFlatRate As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.PriorityMailSmallFlatRate), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.PriorityMailSmallFlatRate)
        Me.lstType.Items.Add(USPSPriorityMailSmallFlatRate)
        Dim USPSPriorityMailLargeFlatRate As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.PriorityMailLargeFlatRate), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.PriorityMailLargeFlatRate)
        Me.lstType.Items.Add(USPSPriorityMailLargeFlatRate)
        Dim USPSMediaMail As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.MediaMail), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.MediaMail)
        Me.lstType.Items.Add(USPSMediaMail)
        Dim USPSExpressMail As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.ExpressMail), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.ExpressMail)
        Me.lstType.Items.Add(USPSExpressMail)
        Dim USPSExpressMailFlatRate As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.ExpressMailFlatRate), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.ExpressMailFlatRate)
        Me.lstType.Items.Add(USPSExpressMailFlatRate)
        Dim USPSExpressMailFlatSameDayAndFuture As New ListItem(TorriTra.IXNOTRO.Core.ShippingServices.GetShippingMethodTypeName(TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.ExpressMailSameDayAndFuture), TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.ExpressMailSameDayAndFuture)
        Me.lstType.Items.Add(USPSExpressMailFlatSameDayAndFuture)
    End Sub


    ''' <summary>
    ''' Selects the item by the stored type number, then runs CheckMethodType.
    ''' </summary>
    Sub SetMethodType(ByVal val As Integer)
        ' If no item has this value, lstType keeps its current selection, and CheckMethodType
        ' works from that.
        Me.lstType.SelectByValue(val)
        CheckMethodType()
    End Sub

    ''' <summary>
    ''' Binds the regions returned by GetRegions into inRegions, using "name" as the text and "id"
    ''' as the value. The region handlers send these ids back to the restriction methods.
    ''' </summary>
    Sub LoadRegions()
        Dim MyMethod As New TorriTra.IXNOTRO.Core.Shipping.ShipMethod
        If MyMethod.Load(Me.ViewState("EditID")) Then
            ' The list is cleared before DataBind so old items do not stay alongside the new rows.
            Me.inRegions.Items.Clear()
            Me.inRegions.DataSource = MyMethod.GetRegions
            Me.inRegions.DataTextField = "name"
            Me.inRegions.DataValueField = "id"
            Me.inRegions.DataBind()
        End If
        MyMethod = Nothing
    End Sub

    ''' <summary>
    ''' Binds the regions returned by GetNOTRegions into inNOTRegions with the same "name" and "id"
    ''' fields. These are the ids that btnAddRegion_Click reads.
    ''' </summary>
    Sub LoadNOTRegions()
        Dim MyMethod As New TorriTra.IXNOTRO.Core.Shipping.ShipMethod
        If MyMethod.Load(Me.ViewState("EditID")) Then
            Me.inNOTRegions.Items.Clear()
            Me.inNOTRegions.DataSource = MyMethod.GetNOTRegions
            Me.inNOTRegions.DataTextField = "name"
            Me.inNOTRegions.DataValueField = "id"
            Me.inNOTRegions.DataBind()
        End If
        MyMethod = Nothing
    End Sub

    ''' <summary>
    ''' Binds the countries returned by GetCountries into inCountries, using "DisplayName" as the
    ''' text and "Code" as the value. btnDelCountry_Click passes these codes to
    ''' AddCountryRestriction.
    ''' </summary>
    Sub LoadCountries()
        Dim MyMethod As New TorriTra.IXNOTRO.Core.Shipping.ShipMethod
        If MyMethod.Load(Me.ViewState("EditID")) Then
            Me.inCountries.Items.Clear()
            Me.inCountries.DataSource = MyMethod.GetCountries
            Me.inCountries.DataTextField = "DisplayName"
            Me.inCountries.DataValueField = "Code"
            Me.inCountries.DataBind()
        End If
        MyMethod = Nothing
    End Sub

    ''' <summary>
    ''' Binds the countries returned by GetNOTCountries into inNOTCountries, with "Code" as the
    ''' value that btnAddCountry_Click passes to DelCountryRestriction.
    ''' </summary>
    Sub LoadNOTCountries()
        Dim MyMethod As New TorriTra.IXNOTRO.Core.Shipping.ShipMethod
        If MyMethod.Load(Me.ViewState("EditID")) Then
            Me.inNOTCountries.Items.Clear()
            Me.inNOTCountries.DataSource = MyMethod.GetNOTCountries
            Me.inNOTCountries.DataTextField = "DisplayName"
            Me.inNOTCountries.DataValueField = "Code"
            Me.inNOTCountries.DataBind()
        End If
        MyMethod = Nothing
    End Sub
    ''' <summary>
    ''' Writes nothing to the database; the type is stored by btnSave_Click after MethodValid.
    ''' It hides the levels panel and shows it only for the four tiered types below.
    ''' </summary>
    Sub CheckMethodType()
        ' The panel is hidden first, so moving from a tiered type to any other type hides it. Only
        ' a matching Case below shows it again.
        Me.LevelsPanel.Visible = False
        ' The selected value is read as the Interfaces ShippingMethodType enum. If nothing is
        ' selected, SelectedValue is an empty string and CInt throws, which is why the list must
        ' be filled first.
        Dim SelectedType As TorriTra.IXNOTRO.Interfaces.ShippingMethodType = CInt(Me.lstType.SelectedValue)
        Select Case SelectedType
            Case TorriTra.IXNOTRO.Interfaces.ShippingMethodType.ByTotalWeight
                Me.LevelsPanel.Visible = True
                ' Column 0 holds the threshold and column 1 holds the charge. The same order is
                ' used by dgLevels_Update, which reads TotalBox from cell 0 and ChargeBox from
                ' cell 1.
                dgLevels.Columns(0).HeaderText = "When weight is greater than"
                dgLevels.Columns(1).HeaderText = "charge this amount"
            Case TorriTra.IXNOTRO.Interfaces.ShippingMethodType.ByOrderTotal
                Me.LevelsPanel.Visible = True
                dgLevels.Columns(0).HeaderText = "When order total is greater than"
                dgLevels.Columns(1).HeaderText = "charge this amount"
            Case TorriTra.IXNOTRO.Interfaces.ShippingMethodType.ByItemCount
                Me.LevelsPanel.Visible = True
                dgLevels.Columns(0).HeaderText = "When items ordered is greater than"
                dgLevels.Columns(1).HeaderText = "charge this amount"
            Case TorriTra.IXNOTRO.Interfaces.ShippingMethodType.ByItemCountMultiply
                Me.LevelsPanel.Visible = True
                dgLevels.Columns(0).HeaderText = "When items ordered is greater than"
                ' The same as ByItemCount except for this header, which tells the user the charge
                ' is applied per item.
                dgLevels.Columns(1).HeaderText = "charge this amount PER ITEM"
        End Select
    End Sub

#Region " Price Levels "

    ''' <summary>
    ''' Adds a placeholder level with total 0 and charge 0D. The admin then sets real values through
    ''' the grid's edit row.
    ''' </summary>
    Private Sub AddNewLevelButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles AddNewLevelButton.Click
        Dim MyMethod As New TorriTra.IXNOTRO.Core.Shipping.ShipMethod
        If MyMethod.Load(Me.ViewState("EditID")) Then
            MyMethod.CreateNewLevel(0, 0D)
        End If
        MyMethod = Nothing
        ' Rebinding shows the new row right away, since the grid shows only what GetLevels
        ' returns.
        LoadLevels()
    End Sub

    ''' <summary>
    ''' Binds the method's levels to dgLevels. DataBind rebuilds the rows from the new source, so
    ''' there is no separate Clear here.
    ''' </summary>
    Sub LoadLevels()
        Dim MyMethod As New TorriTra.IXNOTRO.Core.Shipping.ShipMethod
        If MyMethod.Load(Me.ViewState("EditID")) Then
            ' If the load fails, the grid keeps whatever rows it had from the last bind.
            dgLevels.DataSource = MyMethod.GetLevels
            dgLevels.DataBind()
        End If
        MyMethod = Nothing
    End Sub

    Private Sub dgLevels_Edit(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgLevels.EditCommand
        ' Puts the clicked row into edit mode. The grid has to be rebound so that row is drawn
        ' with its edit template's text boxes.
        dgLevels.EditItemIndex = e.Item.ItemIndex
        LoadLevels()
    End Sub

    Private Sub dgLevels_Cancel(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgLevels.CancelCommand
        ' An index of -1 ends edit mode without saving. The rebind draws every row as read-only
        ' again.
        dgLevels.EditItemIndex = -1
        LoadLevels()
    End Sub

    Private Sub dgLevels_Update(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgLevels.UpdateCommand
        ' The row's database key is taken from DataKeys by the row index. For example, the third
        ' row uses DataKeys(2).
        Dim v As String = CStr(dgLevels.DataKeys(e.Item.ItemIndex))
        Dim MyMethod As New TorriTra.IXNOTRO.Core.Shipping.ShipMethod
        If MyMethod.Load(Me.ViewState("EditID")) Then
            ' TotalBox and ChargeBox exist only in the edit row, and this handler runs only from
            ' that row's update command.
            Dim tot As TextBox = CType(e.Item.Cells(0).FindControl("TotalBox"), TextBox)
            Dim charg As TextBox = CType(e.Item.Cells(1).FindControl("ChargeBox"), TextBox)
            MyMethod.UpdateLevel(Convert.ToInt32(v), Convert.ToDouble(tot.Text), CDec(Convert.ToDouble(charg.Text)))
        End If
        MyMethod = Nothing

        ' Edit mode is closed and the grid is rebound, so the saved values show in the normal row.
        dgLevels.EditItemIndex = -1
        LoadLevels()
    End Sub

    Private Sub dgLevels_Delete(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgLevels.DeleteCommand
        ' The key comes from the same DataKeys lookup as in dgLevels_Update. If the grid was
        ' rebound between clicks, the row index could point to a different level.
        Dim v As String = CStr(dgLevels.DataKeys(e.Item.ItemIndex))
        Dim MyMethod As New TorriTra.IXNOTRO.Core.Shipping.ShipMethod
        If MyMethod.Load(Me.ViewState("EditID")) Then
            ' The level is deleted by key, and the rebind below removes its row from the grid.
            MyMethod.DeleteLevel(Convert.ToInt32(v))
        End If
        MyMethod = Nothing
        LoadLevels()
    End Sub

    ''' <summary>
    ''' Each type change updates the levels panel through CheckMethodType.
    ''' </summary>
    Private Sub lstType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstType.SelectedIndexChanged
        CheckMethodType()
    End Sub

    ''' <summary>
    ''' Formats each row's threshold label to match the selected type. Types that are not tiered
    ''' leave the label text as it was bound.
    ''' </summary>
    Private Sub dgLevels_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgLevels.ItemDataBound
        ' Only normal and alternating rows are formatted. Header, footer and the edit row (which
        ' uses text boxes) are skipped.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            ' This reads the type from lstType's current selection, so the labels follow the list
            ' even before the type is saved.
            Dim SelectedType As TorriTra.IXNOTRO.Interfaces.ShippingMethodType = CInt(Me.lstType.SelectedValue)
            Dim lbl As Label = CType(e.Item.Cells(0).FindControl("lblTotal"), Label)
            ' This check skips rows whose first cell has no lblTotal label.
            If Not lbl Is Nothing Then
                Select Case SelectedType
                    Case TorriTra.IXNOTRO.Interfaces.ShippingMethodType.ByTotalWeight
                        ' Weight is shown with two decimals, so 12.5 becomes "12.50".
                        lbl.Text = String.Format("{0:0.00}", e.Item.DataItem("Total"))
                    Case TorriTra.IXNOTRO.Interfaces.ShippingMethodType.ByOrderTotal
                        ' The "c" format uses the current culture's currency pattern. In en-US,
                        ' for example, 20 becomes "$20.00".
                        lbl.Text = String.Format("{0:c}", e.Item.DataItem("Total"))
                    Case TorriTra.IXNOTRO.Interfaces.ShippingMethodType.ByItemCount
                        ' A count is shown as a whole number. The format rounds, so 3 shows as "3"
                        ' and 2.6 shows as "3".
                        lbl.Text = String.Format("{0:######0}", e.Item.DataItem("Total"))
                    Case TorriTra.IXNOTRO.Interfaces.ShippingMethodType.ByItemCountMultiply
                        lbl.Text = String.Format("{0:######0}", e.Item.DataItem("Total"))
                End Select
            End If
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Returns False only when the chosen type belongs to one of three carrier groups whose
    ''' registration check fails. Every other type, such as the fixed, total, weight and item-count
    ''' types, returns True.
    ''' </summary>
    Private Function MethodValid(ByVal methodType As TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2) As Boolean
        Dim valid As Boolean = True
        ' Only one Case matches, so at most one warning is shown for each save attempt.
        Select Case methodType
            Case TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExDomestic, _
                 TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExInternational, _
                 TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExEuroInt1stClass, _
                 TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExEuroIntDistEconomy, _
                 TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExEuroIntDistPriority, _
                 TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExEuroIntDoorToDoor, _
                 TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExEuroIntPriority, _
                 TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedEx2Day, _
                 TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedEx2DayAM, _
                 TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExExpress, _
                 TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExExpressSaver, _
                 TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExFirstOvernight, _
                 TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExGround, _
                 TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExPriorityOvernight, _
                 TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FedExStandardOvernight
                ' This group of types needs its registration check to pass. If it fails, the
                ' warning explains where to register, and btnSave_Click does not call Update.
                If TorriTra.IXNOTRO.Core.ShippingServices.IsFedExRegistered() = False Then
                    valid = False
                    Me.msg.ShowWarning("You must register for a FedEx meter number through the FedEx settings page in the IXNOTRO admin before you can create FedEx shipping methods.")
                End If
            Case TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPS1DayAir, _
                  TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPS1DayAirEarlyAM, _
                  TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPS1DayAirSaver, _
                  TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPS2ndDayAir, _
                  TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPS2ndDayAirAM, _
                  TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPS3DaySelect, _
                  TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPS3DaySelectCanada, _
                  TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSChinaDomestic, _
                  TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSGround, _
                  TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSJapanDomestic, _
                  TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSMalaysian, _
                  TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSPuertoRico, _
                  TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSSaver, _
                  TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSSingaporeDomestic, _
                  TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSStandardToCanada, _
                  TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSThailandDomestic, _
                  TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSWorldWideExpedited, _
                  TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSWorldWideExpress, _
                  TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.UPSWorldWideExpressPlus
                ' This group works the same way as the previous one but uses IsUpsRegistered and
                ' its own warning text.
                If TorriTra.IXNOTRO.Core.ShippingServices.IsUpsRegistered() = False Then
                    valid = False
                    Me.msg.ShowWarning("You must register for a UPS meter number through the UPS settings page in the IXNOTRO admin before you can create UPS shipping methods.")
                End If
            Case TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.ExpressMail, _
                    TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.ExpressMailFlatRate, _
                    TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.ExpressMailSameDayAndFuture, _
                    TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FirstClassMail, _
                    TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.FirstClassMailParcel, _
                    TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.PriorityMail, _
                    TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.PriorityMailCommercialFlatRate, _
                    TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.PriorityMailLargeFlatRate, _
                    TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.PriorityMailSmallFlatRate, _
                    TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.MediaMail, _
                    TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.USPSLetter
                ' This group is checked with IsUSPostalRegistered. A failed check produces a
                ' warning about the missing username and password settings.
                If TorriTra.IXNOTRO.Core.ShippingServices.IsUSPostalRegistered() = False Then
                    valid = False
                    Me.msg.ShowWarning("You must enter your US Postal username/password on the US Postal settings page in the IXNOTRO admin before you can create US Postal shipping method.")
                End If

        End Select

        ' Stays True unless a matching Case's registration check has set it to False.
        Return valid

    End Function

End Class
