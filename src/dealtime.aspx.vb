' Builds an XML product feed from every catalog product and writes it as text into the RSSFeed
' literal. WriteRSS streams through an indented XmlTextWriter into a StringWriter. It emits one
' item element per DataTable row, filled from the sku, Name, description, price, InventoryStatus,
' id and SmallImageName columns. Several feed fields are always written empty. The XML declaration
' is added by hand after the writer is closed, because the writer never calls WriteStartDocument.
#Region "Imports"
Imports System
Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports TorriTra.IXNOTRO.Core
Imports System.Xml
Imports System.IO
#End Region

Public Class Dealtime
    Inherits System.Web.UI.Page

#Region "FEED Header"

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents RSSFeed As System.Web.UI.WebControls.Literal

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region "Page Custom"

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
#End Region

#Region "Page Routines"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' There is no IsPostBack check, so the feed is rebuilt on every request.
        WriteRSS(CatalogServices.Products.ListAllProducts)
    End Sub


    ''' <summary>
    ''' The table must contain every column read below; DataRow.Item throws for a missing column
    ''' name.
    ''' </summary>
    Public Sub WriteRSS(ByVal source As DataTable)
        Dim strXml As String = ""
        Dim stw As New StringWriter()
        Dim rssWriter As New XmlTextWriter(stw)
        rssWriter.Formatting = Formatting.Indented
        rssWriter.Indentation = 3
        rssWriter.WriteStartElement("GarbeTorDealtimeFeed")
        rssWriter.WriteStartElement("Products")

        Dim key As Integer

        For key = 0 To source.Rows.Count - 1
            With source.Rows(key)
                rssWriter.WriteStartElement("item")
                rssWriter.WriteElementString("MPN", .Item("sku"))
                rssWriter.WriteElementString("UPC", "")
                rssWriter.WriteElementString("Manufacturer", "")
                rssWriter.WriteElementString("ProductName", .Item("Name"))
                rssWriter.WriteElementString("ProductDescription", .Item("description"))
                ' Formats with the current culture's currency pattern, e.g. 12.5 becomes $12.50
                ' under en-US.
                rssWriter.WriteElementString("ProductPrice", String.Format("{0:c}", .Item("price")))

                ' Codes 0 and 3 are reported unavailable and 1 and 2 available; any other value
                ' falls through to In Stock.
                Select Case .Item("InventoryStatus")
                    Case 0
                        rssWriter.WriteElementString("StockAvailability", "N")
                        rssWriter.WriteElementString("StockDescription", "Out of Stock")
                    Case 1
                        rssWriter.WriteElementString("StockAvailability", "Y")
                        rssWriter.WriteElementString("StockDescription", "In Stock")
                    Case 2
                        rssWriter.WriteElementString("StockAvailability", "Y")
                        rssWriter.WriteElementString("StockDescription", "Call For Pricing")
                    Case 3
                        rssWriter.WriteElementString("StockAvailability", "N")
                        rssWriter.WriteElementString("StockDescription", "Backordered")
                    Case Else
                        rssWriter.WriteElementString("StockAvailability", "Y")
                        rssWriter.WriteElementString("StockDescription", "In Stock")
                End Select

                ' The row id is appended after the query string key, e.g. the site root joined
                ' with productinfo.aspx?productid= followed by 42.
                rssWriter.WriteElementString("ProductURL", Path.Combine(WebAppSettings.SiteStandardRoot, "productinfo.aspx?productid=") & .Item("id"))
                ' The stored image name is passed through ImageHelper.GetValidImage before being
                ' joined with the site root.
                rssWriter.WriteElementString("ProductImageURL", (Path.Combine(WebAppSettings.SiteStandardRoot, ImageHelper.GetValidImage(CType(.Item("SmallImageName"), String)))))
                rssWriter.WriteElementString("ShippingInformation", "")
                rssWriter.WriteElementString("CategoryInformation", "")

                ' Closes this row's item element.
                rssWriter.WriteEndElement()
            End With

        Next
        ' Closes Products and then GarbeTorDealtimeFeed; this must mirror the order they were
        ' opened.
        rssWriter.WriteEndElement()
        rssWriter.WriteEndElement()
        ' Flushing and closing before reading stw ensures all buffered output is in the string.
        rssWriter.Flush()
        rssWriter.Close()
        strXml = stw.ToString()
        rssWriter = Nothing

        ' A Literal emits its text unencoded, so the XML reaches the response as raw markup.
        RSSFeed.Text = "<?xml version=""1.0"" ?>" & Environment.NewLine & strXml
    End Sub
#End Region

End Class
