' Lists the credit-card processor plugins found in the site's plugins\payment\CCProcessors folder
' as radio buttons, each labelled with its display name and an edit link, and stores the chosen
' one as the active processor. Page_Load checks permissions and fills the list only on the first
' request. PopulateProcessorPlugins preselects the item whose ComponentID matches
' WebAppSettings.CCProcessorID. The SelectedIndexChanged handler writes the newly chosen
' ComponentID back to that setting.
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core

Public Class configuration_payment_methods
    Inherits BaseAdminPage

    Protected WithEvents inSendMailTo As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkSendMail As System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents lstProcessorPlugins As System.Web.UI.WebControls.RadioButtonList

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'next two lines of code put in to validate security...Change role for access change as needed
        'Put user code to initialize the page here

        Dim p() As TorriTra.IXNOTRO.Core.Security.RolePermission = {TorriTra.IXNOTRO.Core.Security.RolePermission.LoginToAdmin}
        ' Each CheckThisPage call gets a single permission, so the page is checked first for admin
        ' login and then separately for payment-and-tax settings access.
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(p)
        p = New TorriTra.IXNOTRO.Core.Security.RolePermission() {TorriTra.IXNOTRO.Core.Security.RolePermission.PaymentAndTaxSettings}
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(p)

        If Not (Page.IsPostBack) Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If
        ' Filling the list only on the first request matters because PopulateProcessorPlugins
        ' clears the items and reselects the stored processor, which would undo the user's choice
        ' before the change handler reads it.
        If Not (Page.IsPostBack) Then
            Try
                PopulateProcessorPlugins()
            Catch ex As Exception
                ' A failure while listing plugins is shown on the page instead of ending the
                ' request.
                msg.ShowException(ex)
            End Try
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        Response.Redirect("configuration_Payment.aspx")
    End Sub


    Public Sub PopulateProcessorPlugins()
        Dim strPath As String
        Dim loader As TorriTra.IXNOTRO.Core.PlugInLoader
        Dim avc As TorriTra.IXNOTRO.Core.AvailablePlugIn()
        Dim pluginobj As TorriTra.IXNOTRO.Interfaces.TorriTraPlugin
        Dim b As Boolean

        Me.lstProcessorPlugins.Items.Clear()

        ' load the PlugIns
        strPath = Page.Request.PhysicalApplicationPath
        ' Adds a trailing separator before the folder is appended, so "D:\app" becomes
        ' "D:\app\plugins\payment\CCProcessors\".
        If Not strPath.EndsWith("\") Then
            strPath &= "\"
        End If
        strPath &= "plugins\payment\CCProcessors\"
        ' A result of Nothing or an empty array leaves the list empty.
        avc = TorriTra.IXNOTRO.Core.PlugInLoader.FindPlugIns(strPath, "TorriTra.IXNOTRO.Interfaces.ITorriTraPlugin")

        If Not avc Is Nothing AndAlso avc.Length > 0 Then
            For iPlugIn As Integer = 0 To avc.Length - 1
                ' The Try sits inside the loop, so a plugin that fails to load is logged and
                ' skipped while the rest are still listed.
                Try
                    pluginobj = CType(TorriTra.IXNOTRO.Core.PlugInLoader.CreateInstance(avc(iPlugIn)), TorriTra.IXNOTRO.Interfaces.TorriTraPlugin)
                    If Not pluginobj Is Nothing Then
                        ' The item value is the ComponentID, which both the selection loop and the
                        ' change handler compare against CCProcessorID.
                        Me.lstProcessorPlugins.Items.Add(New ListItem(pluginobj.DisplayName() + " " + BuildEditLink(pluginobj.ComponentID), pluginobj.ComponentID))
                    End If
                    pluginobj = Nothing
                Catch ex As Exception
                    TorriTra.IXNOTRO.Core.EventLog.LogEvent(ex)
                End Try
            Next
        End If

        'make a selection
        Me.lstProcessorPlugins.ClearSelection()
        ' The flag keeps the selection to the first matching item, even if two plugins report the
        ' same ComponentID.
        b = False
        For i As Integer = 0 To Me.lstProcessorPlugins.Items.Count - 1
            If Not b AndAlso _
              Me.lstProcessorPlugins.Items(i).Value = TorriTra.IXNOTRO.Core.WebAppSettings.CCProcessorID Then
                Me.lstProcessorPlugins.Items(i).Selected = True
                b = True
            End If
        Next
        ' if nothing is selected, select the first item in the list
        If lstProcessorPlugins.SelectedItem Is Nothing AndAlso lstProcessorPlugins.Items.Count > 0 Then
            ' This happens when no stored ID matches, for example when none has been saved yet. It
            ' only marks the item in the list and does not write CCProcessorID.
            lstProcessorPlugins.Items(0).Selected = True
        End If


        ' cleanup
        avc = Nothing
        loader = Nothing
    End Sub

    Private Function BuildEditLink(ByVal id As String) As String
        Dim link As String = ""
        ' The edit page receives the plugin's ID as the componentID query value.
        link = "<a href=""configuration_payment_methods_editccprocessor.aspx?componentID=" + id + """>Edit</a>"
        Return link
    End Function

    Public Sub lstProcessorPlugins_Change(ByVal sender As Object, ByVal e As EventArgs) Handles lstProcessorPlugins.SelectedIndexChanged
        ' Saves the choice as soon as the selection changes, with no separate save step.
        TorriTra.IXNOTRO.Core.WebAppSettings.CCProcessorID = Me.lstProcessorPlugins.SelectedValue
    End Sub

End Class
