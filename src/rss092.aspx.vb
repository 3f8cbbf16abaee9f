Imports System
Imports System.Web.UI
Imports TorriTra.IXNOTRO.Core
Imports System.Xml
Imports System.Environment
Imports System.IO


''' <summary>
''' Writes every product as an RSS 0.92 feed. It inherits Page directly rather than BaseAdminPage
''' and makes no CheckThisPage call.
''' </summary>
Public Class RSS092
    Inherits System.Web.UI.Page

#Region " Windows Form Designer generated code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents RSSFeed As System.Web.UI.WebControls.Literal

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
        Me.WriteRSS(TorriTra.IXNOTRO.Core.CatalogServices.Products.ListAllProducts)
    End Sub

    ''' <summary>
    ''' source must have name, description and id columns. CStr of a DBNull name or description
    ''' throws and the page fails. An empty table gives a channel with no items.
    ''' </summary>
    Public Sub WriteRSS(ByVal source As DataTable)
        ' Holds only the elements, because the writer never writes an XML declaration, so one is
        ' prefixed by hand at the end.
        Dim rssBuild As String = ""
        Dim sw As StringWriter = New StringWriter()
        Dim xmlW As XmlTextWriter = New XmlTextWriter(sw)

        ' Use Indenting and 3 character spacing to make the XML easier to read.
        xmlW.Formatting = Formatting.Indented
        xmlW.Indentation = 3

        ' Begin the RSS element
        xmlW.WriteStartElement("rss")


        ' Add the RSS Version to the Attributes collection
        xmlW.WriteAttributeString("version", "0.92")

        ' Begin the channel element
        xmlW.WriteStartElement("channel")

        ' Add the standard channel nodes.
        xmlW.WriteElementString("language", "en-us")
        xmlW.WriteElementString("title", WebAppSettings.SiteName & " Products")
        xmlW.WriteElementString("description", WebAppSettings.SiteName & " Products")
        xmlW.WriteElementString("link", Path.Combine(WebAppSettings.SiteStandardRoot, "RSS092.aspx"))

        ' Closed before the first item so that items sit directly inside channel.
        xmlW.WriteStartElement("image")
        xmlW.WriteElementString("url", Path.Combine(WebAppSettings.SiteStandardRoot, ImageHelper.GetLogoImageURL()))
        xmlW.WriteElementString("title", WebAppSettings.SiteName)
        xmlW.WriteElementString("link", WebAppSettings.SiteStandardRoot)
        xmlW.WriteEndElement()

        ' Add the RSS Items
        Dim Row As DataRow
        For i As Integer = 0 To source.Rows.Count - 1
            Row = source.Rows(i)

            ' Write the opening item element
            xmlW.WriteStartElement("item")

            xmlW.WriteElementString("title", CStr(Row("name")))
            xmlW.WriteElementString("description", CStr(Row("description")))

            ' The id is appended after "productid=", so id 42 ends the link in
            ' "productinfo.aspx?productid=42".
            xmlW.WriteElementString("link", CStr(Path.Combine(WebAppSettings.SiteStandardRoot, "productinfo.aspx?productid=") & Row("id")))

            ' Close the Item Element
            xmlW.WriteEndElement()
            Row = Nothing
        Next i

        ' Close the "channel" and "rss" elements
        xmlW.WriteEndElement()
        ' Closes rss, and end calls must stay paired with the start calls above.
        xmlW.WriteEndElement()

        ' Flush all data held in the Writer object to the output
        xmlW.Flush()

        ' Close the Writer which in turn closes the stream passed to the Writer
        xmlW.Close()

        ' Retrieve the generated XML
        rssBuild = sw.ToString()

        xmlW = Nothing

        ' Display the XML
        RSSFeed.Text = "<?xml version=""1.0"" ?>" & NewLine & rssBuild

    End Sub


End Class
