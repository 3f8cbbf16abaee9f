' Shows and saves the site's SSL switches and its standard and secure root URLs for
' administrators. Page_Load checks two role permissions and fills the form only on the first
' request. btnSave_Click assigns the SSL flags to WebAppSettings, adds a trailing slash to each
' URL, and passes the URLs to WriteWebConfigSetting, which rewrites the StandardURL and SecureURL
' entries of web.config on disk. Messages from every step go to the shared msg control.
Imports TorriTra.IXNOTRO.Core
Imports System.Xml

''' <summary>
''' Security Configuration
''' </summary>
Public Class configuration_security
    Inherits BaseAdminPage

#Region " Windows Form Designer generated code "

    Protected WithEvents inSiteStandardRoot As System.Web.UI.WebControls.TextBox
    Protected WithEvents inSiteSecureRoot As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkSSL As System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents FirstFocus1 As MetaBuilders.WebControls.FirstFocus
    Protected WithEvents DefaultButtons1 As MetaBuilders.WebControls.DefaultButtons
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents WebPageMessage1 As TorriTra.WebControls.WebPageMessage
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents chkSSLForAdmin As System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnSave As System.Web.UI.WebControls.ImageButton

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

        ' SiteConfiguration is checked before Advanced, and both checks run on every request,
        ' postbacks included.
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.SiteConfiguration)
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.Advanced)

        Me.RequiresSSL = False
        Me.RequiresSSLForCC = False

        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If


        ' Filling the controls only when the page is not a postback keeps what the user typed when
        ' Save posts back. Errors while reading the settings are shown in msg rather than thrown.
        If Not Page.IsPostBack Then
            Try
                chkSSL.Checked = WebAppSettings.UseSsl
                chkSSLForAdmin.Checked = WebAppSettings.UseSslForAdmin
                Me.inSiteStandardRoot.Text = WebAppSettings.SiteStandardRoot
                Me.inSiteSecureRoot.Text = WebAppSettings.SiteSecureRoot
            Catch exc As Exception
                msg.ShowException(exc)
            End Try
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        Response.Redirect("ADmindefault.aspx")
    End Sub

    ''' <summary>
    ''' The SSL flags are assigned before the file is written, so they stay changed even if the
    ''' web.config update fails.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        msg.Clear()
        Try
            WebAppSettings.UseSsl = chkSSL.Checked
            WebAppSettings.UseSslForAdmin = chkSSLForAdmin.Checked

            Dim standardURL As String = String.Empty
            standardURL = Me.inSiteStandardRoot.Text.Trim
            ' The stored roots always end in a slash: "abc" becomes "abc/", "abc/" is kept as is,
            ' and an empty box becomes "/".
            If Not standardURL.EndsWith("/") Then
                standardURL &= "/"
            End If

            Dim secureURL As String = String.Empty
            secureURL = Me.inSiteSecureRoot.Text.Trim
            If Not secureURL.EndsWith("/") Then
                secureURL &= "/"
            End If

            ' On failure, WriteWebConfigSetting has already put its own error text into msg, so
            ' nothing more is shown here.
            If WriteWebConfigSetting(standardURL, secureURL) Then
                msg.ShowOK("Changes Saved")
            End If

        Catch exc As Exception
            ' Exceptions that escape WriteWebConfigSetting, such as a failed load of web.config,
            ' are both shown and logged here.
            msg.ShowException(exc)
            EventLog.LogEvent(exc)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only if the save succeeds. Keys missing from appSettings are not added, so only
    ''' values that already exist can be changed. Errors while loading web.config are not caught
    ''' here and reach btnSave_Click's handler.
    ''' </summary>
    Private Function WriteWebConfigSetting(ByVal standardURL As String, ByVal secureURL As String) As Boolean
        Dim blnRtn As Boolean = False
        Dim webconfig As String = Request.PhysicalApplicationPath
        Dim webconfigPath As String = System.IO.Path.Combine(webconfig, "web.config")
        Dim theTask As XmlNode
        Dim xmlDoc As New XmlDocument
        xmlDoc.Load(webconfigPath)
        Dim xe As XmlElement = xmlDoc.DocumentElement()
        Dim tasknodes As XmlNodeList
        tasknodes = xe.SelectNodes("//appSettings/add")
        ' Every appSettings add element in the file is checked, so duplicate StandardURL or
        ' SecureURL keys all get the same new value.
        For Each theTask In tasknodes
            If theTask.Attributes("key").Value = "StandardURL" Then
                theTask.Attributes("value").Value = standardURL
            End If

            If theTask.Attributes("key").Value = "SecureURL" Then
                theTask.Attributes("value").Value = secureURL
            End If
        Next
        Try
            xmlDoc.Save(webconfigPath)
            blnRtn = True
        Catch ex As System.IO.IOException
            blnRtn = False
            Me.msg.ShowError(ex.Message)
            Me.msg.Message &= "<br> The system was unable to update the web.config file. " & _
                "This may be due to lack of permissions for the ASPNET account. You will need to " & _
                "manually update the connection string setting in your web.config file."
        Catch ex As Exception
            blnRtn = False
            Me.msg.ShowException(ex)
            Me.msg.Message &= "<br> The system was unable to update the web.config file. " & _
                "This may be due to lack of permissions for the ASPNET account. You will need to " & _
                "manually update the connection string setting in your web.config file."
        End Try

        xmlDoc = Nothing
        Return blnRtn
    End Function

End Class
