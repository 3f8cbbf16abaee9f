Imports System.Xml
Imports TorriTra.IXNOTRO.Core

Partial Public Class ConfigureDefault
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then
            ' Fills the field only on the first request, so text the user typed is not overwritten
            ' on postbacks. The appSettings key read here is the same "ConnectionString" key that
            ' WriteConnectionStringToXML rewrites.
            ConnectionStringField.Text = System.Configuration.ConfigurationSettings.AppSettings.Item("ConnectionString")
            ' The call is made so that lblConnectionString shows the test outcome on first load;
            ' the returned value is not used.
            If TestConnectionString() Then
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks the trimmed text of ConnectionStringField, shows the outcome in lblConnectionString,
    ''' and returns True only when a test connection succeeds. It works in three steps: empty text
    ''' gives an error, a failed test gives a different error, and a passed test gives success.
    ''' </summary>
    Private Function TestConnectionString() As Boolean
        Dim result As Boolean = False

        ' Whitespace-only text counts as empty, so no connection is attempted for it.
        If ConnectionStringField.Text.Trim.Length < 1 Then
            lblConnectionString.CssClass = "ErrorMessage"
            lblConnectionString.Text = "No Connection String was Found, please set the connection string."
        Else
            ' Each helper in this page makes its own SQLCreator, and no instance is shared between
            ' calls.
            Dim SQLUtility As New BVSoftware.SQLUtilities.SQLCreator
            SQLUtility.ConnectionString = ConnectionStringField.Text.Trim

            If Not SQLUtility.TestConnectionString Then
                lblConnectionString.CssClass = "ErrorMessage"
                lblConnectionString.Text = "A connection string was found but the test connection to the database failed. Please verify your connection string settings."
            Else
                lblConnectionString.CssClass = "SuccessMessage"
                lblConnectionString.Text = "Connection String Found. Test Passed."

                result = True
            End If

            SQLUtility = Nothing
        End If

        Return result
    End Function

    ''' <summary>
    ''' Saves to web.config only after the typed string passes a live connection test, so a string
    ''' that cannot connect is never written by this button.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If TestConnectionString() Then
            WriteConnectionStringToXML()
        End If
    End Sub

    ''' <summary>
    ''' Loads web.config from the application root and sets the value attribute of every appSettings
    ''' add entry whose key is "ConnectionString". Other entries are left as they were. If no entry
    ''' matches, the file is saved unchanged.
    ''' </summary>
    Private Sub WriteConnectionStringToXML()
        Dim _XMLFilePath As String = System.IO.Path.Combine(Request.PhysicalApplicationPath, "web.config")
        Dim dom As New XmlDocument()
        dom.Load(_XMLFilePath)
        Dim oXmlNode As XmlNode = dom.DocumentElement
        ' Because the XPath starts with //, it matches appSettings add elements at any depth in
        ' the document.
        Dim nodeList As XmlNodeList = oXmlNode.SelectNodes("//appSettings/add")
        For Each node As XmlNode In nodeList
            If node.Attributes("key").Value = "ConnectionString" Then
                node.Attributes("value").Value = ConnectionStringField.Text.Trim
            End If
        Next
        ' On a successful save the redirect starts a fresh, non-postback request, so Page_Load
        ' reads and retests the stored string. Any text set on this page's labels is therefore not
        ' shown afterwards.
        Try
            dom.Save(_XMLFilePath)
            Response.Redirect("ConfigureDefault.aspx")
        Catch ex1 As System.IO.IOException
            ' Whatever the save error is, the message is shown with advice to edit the file by
            ' hand, and the page is not redirected.
            lblError.Text = ex1.Message
            lblError.Text &= "<br> The system was unable to update the web.config file. This may be due to lack of permissions for the ASPNET account. You will need to manually update the connection string setting in your web.config file."
        Catch ex As Exception
            lblError.Text = ex.Message
            lblError.Text &= "<br> The system was unable to update the web.config file. This may be due to lack of permissions for the ASPNET account. You will need to manually update the connection string setting in your web.config file."
        End Try

        dom = Nothing
    End Sub

    '-------Database Installer
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Resets the label to the success style. Each later failure switches it to ErrorMessage
        ' and appends a line, so the label lists every step that was reached.
        lblCreateDatabaseResponse.Text = ""
        lblCreateDatabaseResponse.CssClass = "SuccessMessage"

        ' The first connection string has no database part, because the database does not exist
        ' yet and CreateDatabase runs against the server itself.
        Dim newDBconn As String = BuildNewDatabaseConnectionString()

        Dim SQLUtility As New BVSoftware.SQLUtilities.SQLCreator
        SQLUtility.ConnectionString = newDBconn

        If SQLUtility.CreateDatabase(SQLDatabaseName.Text.Trim) Then
            lblCreateDatabaseResponse.Text = "New Database Created"

            ' This must come before AddBVTables, AddBVStoredProcs and PopulateDatabase, because
            ' all three read ConnectionStringField. Setting it first points them at the newly
            ' created database.
            ConnectionStringField.Text = BuildCompletedDatabaseConnectionString()

            ' Each script runs only if the one before it succeeded: tables, then procedures, then
            ' data.
            If AddBVTables() Then
                lblCreateDatabaseResponse.Text &= "<br>Tables Created"

                If AddBVStoredProcs() Then
                    lblCreateDatabaseResponse.Text &= "<br>Stored Procedures Created"
                    If PopulateDatabase() Then
                        lblCreateDatabaseResponse.Text &= "<br>Database Populated"
                    Else
                        lblCreateDatabaseResponse.CssClass = "ErrorMessage"
                        lblCreateDatabaseResponse.Text &= "<br>Database Population failed"
                    End If
                Else
                    lblCreateDatabaseResponse.CssClass = "ErrorMessage"
                    lblCreateDatabaseResponse.Text &= "<br>Stored Procedures Creation failed"
                End If
            Else
                lblCreateDatabaseResponse.CssClass = "ErrorMessage"
                lblCreateDatabaseResponse.Text &= "<br>Tables Creation failed"
            End If

            ' Runs whenever the database was created, even if a later script failed, so web.config
            ' still points at the new database.
            WriteConnectionStringToXML()
        Else
            lblCreateDatabaseResponse.Text = "Failed to Create New Database"
        End If

        SQLUtility = Nothing
    End Sub

    ''' <summary>
    ''' Joins the trimmed server, user and password fields without a database part. For example,
    ''' server "DB1 " and user "shop" give "server=DB1;uid=shop;pwd=…;". The values are inserted as
    ''' typed, with no quoting.
    ''' </summary>
    Private Function BuildNewDatabaseConnectionString() As String
        Dim newDBConnectionString As String = ""

        newDBConnectionString = "server=" & SQLServerName.Text.Trim & ";"
        newDBConnectionString &= "uid=" & SQLUsername.Text.Trim & ";"
        newDBConnectionString &= "pwd=" & SQLPassword.Text.Trim & ";"

        Return newDBConnectionString
    End Function

    ''' <summary>
    ''' Gives the same result as BuildNewDatabaseConnectionString plus a database entry. For
    ''' example, database "Store" on server DB1 gives "server=DB1;database=Store;uid=…;pwd=…;".
    ''' </summary>
    Private Function BuildCompletedDatabaseConnectionString() As String
        Dim newDBConnectionString As String = ""

        newDBConnectionString = "server=" & SQLServerName.Text.Trim & ";"
        newDBConnectionString &= "database=" & SQLDatabaseName.Text.Trim & ";"
        newDBConnectionString &= "uid=" & SQLUsername.Text.Trim & ";"
        newDBConnectionString &= "pwd=" & SQLPassword.Text.Trim & ";"

        Return newDBConnectionString
    End Function

    ''' <summary>
    ''' Runs bvsql\CreateTables.sql, found under the application root, against whatever
    ''' ConnectionStringField currently holds, and returns the Boolean from RunSQLBatch.
    ''' </summary>
    Private Function AddBVTables() As Boolean
        Dim result As Boolean = False

        Dim _SQLFilePath As String = System.IO.Path.Combine(Request.PhysicalApplicationPath, "bvsql\CreateTables.sql")

        Dim SQLUtility As New BVSoftware.SQLUtilities.SQLCreator
        SQLUtility.ConnectionString = ConnectionStringField.Text.Trim

        result = SQLUtility.RunSQLBatch(_SQLFilePath)

        SQLUtility = Nothing

        Return result
    End Function

    ''' <summary>
    ''' Uses the same pattern as AddBVTables with bvsql\CreateProcs.sql, so it depends on the tables
    ''' already being there.
    ''' </summary>
    Private Function AddBVStoredProcs() As Boolean
        Dim result As Boolean = False

        Dim _SQLFilePath As String = System.IO.Path.Combine(Request.PhysicalApplicationPath, "bvsql\CreateProcs.sql")

        Dim SQLUtility As New BVSoftware.SQLUtilities.SQLCreator
        SQLUtility.ConnectionString = ConnectionStringField.Text.Trim

        result = SQLUtility.RunSQLBatch(_SQLFilePath)

        SQLUtility = Nothing

        Return result
    End Function

    ''' <summary>
    ''' Uses the same pattern with bvsql\Populate.sql, and is run last in the installer chain.
    ''' </summary>
    Private Function PopulateDatabase() As Boolean
        Dim result As Boolean = False

        Dim _SQLFilePath As String = System.IO.Path.Combine(Request.PhysicalApplicationPath, "bvsql\Populate.sql")

        Dim SQLUtility As New BVSoftware.SQLUtilities.SQLCreator
        SQLUtility.ConnectionString = ConnectionStringField.Text.Trim

        result = SQLUtility.RunSQLBatch(_SQLFilePath)

        SQLUtility = Nothing

        Return result
    End Function

    '-------Database checker
    Private Function CheckTables() As Boolean
        ' Uses the single table bvc_WishList as the test for whether the schema is present; no
        ' other table is checked.
        Dim result As Boolean = False

        Dim SQLTool As New BVSoftware.SQLUtilities.SQLCreator
        SQLTool.ConnectionString = ConnectionStringField.Text.Trim

        If SQLTool.DoesTableExist("bvc_WishList") Then
            result = True
        End If

        Return result
    End Function

    ''' <summary>
    ''' Checks for one object, bvc_WishList_i, as the test for whether the procedures were
    ''' installed.
    ''' </summary>
    Private Function CheckStoredProcedures() As Boolean
        Dim result As Boolean = False

        Dim SQLTool As New BVSoftware.SQLUtilities.SQLCreator
        SQLTool.ConnectionString = ConnectionStringField.Text.Trim

        If SQLTool.DoesObjectExist("bvc_WishList_i") Then
            result = True
        End If

        Return result
    End Function

    ''' <summary>
    ''' This button and the ones after it act on the current contents of ConnectionStringField,
    ''' including edits in this post that have not been saved.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        '   Add TABLES
        If AddBVTables() Then
            lblCheckResponse.CssClass = "SuccessMessage"
            lblCheckResponse.Text = "Tables Created"
        Else
            lblCheckResponse.CssClass = "ErrorMessage"
            lblCheckResponse.Text = "Table Creation Failed"
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        '   ADD STORED PROCEDURES
        If AddBVStoredProcs() Then
            lblCheckResponse.CssClass = "SuccessMessage"
            lblCheckResponse.Text = "Stored Procedures Created"
        Else
            lblCheckResponse.CssClass = "ErrorMessage"
            lblCheckResponse.Text = "Stored Procedure Creation Failed"
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        '   CHECK FOR TABLES
        If CheckTables() Then
            lblCheckResponse.CssClass = "SuccessMessage"
            lblCheckResponse.Text = "Tables Found!"
        Else
            lblCheckResponse.CssClass = "ErrorMessage"
            lblCheckResponse.Text = "Tables NOT Found!"
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        '   CHECK for PROCS
        If CheckStoredProcedures() Then
            lblCheckResponse.CssClass = "SuccessMessage"
            lblCheckResponse.Text = "Stored Procedures Found!"
        Else
            lblCheckResponse.CssClass = "ErrorMessage"
            lblCheckResponse.Text = "Stored Procedures NOT Found!"
        End If
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If PopulateDatabase() Then
            lblCheckResponse.CssClass = "SuccessMessage"
            lblCheckResponse.Text = "Data Created"

            Try
                ' Calls WebAppSettings.Load after data is created. Any exception it throws is
                ' discarded, so the success message above still stands.
                WebAppSettings.Load()
            Catch ex As Exception

            End Try
        Else
            lblCheckResponse.CssClass = "ErrorMessage"
            lblCheckResponse.Text = "Data Creation Failed"
        End If
    End Sub
End Class
