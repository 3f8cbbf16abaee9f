' Lets an administrator edit store-wide shipping settings (handling fee and its type, tax on
' shipping, the no-methods message, the real-time rate provider) and manage the list of ship
' methods shown in a grid. Page_Load checks two permissions on every request, and only on the
' first request fills the controls from WebAppSettings and binds the grid. Every handler that acts
' on a method or leaves for another shipping page first calls SaveChanges, which writes the form
' back to WebAppSettings. SaveChanges reports its result through msg and returns whether it
' succeeded.
Option Explicit On
Option Strict On
Imports System
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.EventLog
Imports TorriTra.WebControls

Partial Class configuration_shipping
    Inherits BaseAdminPage



#Region "Form Code"

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' InitializeComponent is empty, so this handler does no other work.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This call is required by the ASP.NET Web Form Designer.
        InitializeComponent()
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both checks run on postbacks as well, so every handler below requires both permissions.
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.SiteManagement)
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.StoreSettings)
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription
        End If

        If Not Page.IsPostBack Then
            LoadMethods()

            'Shipping Configuration
            HandlingFee.Text = CStr(TorriTra.IXNOTRO.Core.WebAppSettings.HandlingFee)
            chkTax.Checked = TorriTra.IXNOTRO.Core.WebAppSettings.ChargeTaxOnShipping
            ' The list items are ordered percentage (0), fixed amount (1), per item (2); a stored
            ' type matching none of these leaves no item selected.
            Select Case TorriTra.IXNOTRO.Core.WebAppSettings.HandlingFeeType
                Case TorriTra.IXNOTRO.Core.Shipping.HandlingFeeType.FixedAmount
                    HandlingFeeType.Items(1).Selected = True
                Case TorriTra.IXNOTRO.Core.Shipping.HandlingFeeType.OrderPercentage
                    HandlingFeeType.Items(0).Selected = True
                Case TorriTra.IXNOTRO.Core.Shipping.HandlingFeeType.PerItem
                    HandlingFeeType.Items(2).Selected = True
            End Select
            ShippingNoAvailableMethodsMessageField.Text = TorriTra.IXNOTRO.Core.WebAppSettings.ShippingNoAvailableMethodsMessage
            'Realtime Methods 
            RealTimeProviderField.SelectByValue(CStr(CInt(TorriTra.IXNOTRO.Core.WebAppSettings.ShippingRealTimeProvider)))
        End If
    End Sub

#Region "DataGrid"
    Private Sub LoadMethods()
        ' Rebinding replaces the grid rows, so DataKeys afterwards reflect the current method
        ' list.
        dgShipMethods.DataSource = TorriTra.IXNOTRO.Core.ShippingServices.GetAllShippingMethods
        dgShipMethods.DataBind()
    End Sub
    Private Sub dgShipMethods_Delete(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgShipMethods.DeleteCommand
        ' The row's ItemIndex picks its key from DataKeys; the key is passed on as a string.
        Dim lngID As String = CStr(dgShipMethods.DataKeys(e.Item.ItemIndex))
        ' The form's settings are stored first, because the grid reload that follows shows the
        ' current settings and the page edits.
        SaveChanges()
        Dim DeleteShipMethod As New TorriTra.IXNOTRO.Core.Shipping.ShipMethod
        DeleteShipMethod.DeleteMethod(lngID)
        LoadMethods()
    End Sub
    Private Sub dgShipMethods_Edit(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgShipMethods.EditCommand
        Dim lngID As String = CStr(dgShipMethods.DataKeys(e.Item.ItemIndex))
        SaveChanges()
        ' Passing True ends the response here, so nothing after this line runs.
        Response.Redirect("configuration_shipping_edit.aspx?id=" + lngID, True)
    End Sub
#End Region
    Private Sub btnAddShipMethod_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAddShipMethod.Click
        SaveChanges()
        Dim ShipMethod As New TorriTra.IXNOTRO.Core.Shipping.ShipMethod
        Try
            ' Only a positive ID returned by Save counts as a created method; -1 stays if Save
            ' never returns.
            Dim NewMethodID As Integer = -1
            ShipMethod.Name = "New Ship Method"
            ShipMethod.Type = TorriTra.IXNOTRO.Core.Shipping.ShippingMethodType2.PredeterminedAmount
            ShipMethod.Adjustment = 0
            ShipMethod.AdjustmentType = TorriTra.IXNOTRO.Core.Shipping.ShippingMethodAdjustmentType.Fixed
            ' Save returns the ID of the new record, which the edit page expects in its id query
            ' value.
            NewMethodID = ShipMethod.Save
            If NewMethodID > 0 Then
                'Take them to new shipping method page
                Response.Redirect("configuration_shipping_edit.aspx?id=" + CStr(NewMethodID), True)
            Else
                msg.ShowError("Couldn't Add New Ship Method")
            End If

        Catch ex As Exception
            msg.ShowException(ex)
        End Try
    End Sub
   
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        ' Cancel leaves without calling SaveChanges, so unsaved form edits are dropped.
        Response.Redirect("configuration_display.aspx")
    End Sub
    Private Function SaveChanges() As Boolean
        Dim success As Boolean = False
        Try
            ' CDec throws on a non-numeric entry; because this is the first assignment, such a
            ' failure saves none of the settings.
            TorriTra.IXNOTRO.Core.WebAppSettings.HandlingFee = CDec(String.Format("{0:0.00}", HandlingFee.Text))
            TorriTra.IXNOTRO.Core.WebAppSettings.ChargeTaxOnShipping = chkTax.Checked
            ' Values map "1" to fixed amount, "2" to order percentage, "3" to per item; any other
            ' value leaves the stored type as it was.
            Select Case HandlingFeeType.SelectedValue
                Case "1"
                    TorriTra.IXNOTRO.Core.WebAppSettings.HandlingFeeType = TorriTra.IXNOTRO.Core.Shipping.HandlingFeeType.FixedAmount
                Case "2"
                    TorriTra.IXNOTRO.Core.WebAppSettings.HandlingFeeType = TorriTra.IXNOTRO.Core.Shipping.HandlingFeeType.OrderPercentage
                Case "3"
                    TorriTra.IXNOTRO.Core.WebAppSettings.HandlingFeeType = TorriTra.IXNOTRO.Core.Shipping.HandlingFeeType.PerItem
            End Select
            TorriTra.IXNOTRO.Core.WebAppSettings.ShippingNoAvailableMethodsMessage = ShippingNoAvailableMethodsMessageField.Text
            ' The selected value must be an integer string; an empty selection makes CInt throw,
            ' leaving the earlier settings already saved.
            TorriTra.IXNOTRO.Core.WebAppSettings.ShippingRealTimeProvider = CType(CInt(RealTimeProviderField.SelectedValue), TorriTra.IXNOTRO.Core.Shipping.RealTimeProvider)
            msg.ShowOK("Changes Saved")
            success = True
        Catch ex As Exception
            msg.ShowException(ex)
            TorriTra.IXNOTRO.Core.EventLog.LogEvent(ex)
        End Try
        ' The result is False whenever any assignment above threw.
        Return success
    End Function

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        ' Clearing first means only this save's message is shown.
        msg.Clear()
        SaveChanges()
    End Sub

    ''' <summary>
    ''' The redirect happens whether or not SaveChanges succeeded.
    ''' </summary>
    Private Sub btnFedEx_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnFedEx.Click
        SaveChanges()
        Response.Redirect("configuration_shipping_FedEx.aspx")
    End Sub

    Private Sub btnUPS_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnUPS.Click
        SaveChanges()
        Response.Redirect("configuration_shipping_UPS.aspx")
    End Sub

    Private Sub btnUSPostal_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnUSPostal.Click
        SaveChanges()
        Response.Redirect("configuration_shipping_USPS.aspx")
    End Sub
End Class
