Imports System.Xml
Imports System.Globalization
Imports System.Collections.Generic
Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core

    Partial Public Class DataTransferServices

        ''' <summary>
        ''' The tables of each kind of data (the XMLExportRequest property Export[Kind]), and which
        ''' of their rows belong to it ("" for all).
        ''' </summary>
        Private Shared ReadOnly _Tables As String(,) = { _
            {"Categories", "bvc_Category", ""}, _
            {"Products", "bvc_Product", ""}, _
            {"Products", "bvc_ProductXCategory", ""}, _
            {"Products", "bvc_ProductXChoice", ""}, _
            {"Products", "bvc_ProductChoice", "IsShared = 0"}, _
            {"Products", "bvc_ProductChoiceItem", "ChoiceID IN (SELECT ID FROM bvc_ProductChoice WHERE IsShared = 0)"}, _
            {"Products", "bvc_ProductInventory", ""}, _
            {"Products", "bvc_ProductImage", ""}, _
            {"Products", "bvc_ProductVolumeDiscount", ""}, _
            {"Products", "bvc_ProductRelatedItem", ""}, _
            {"Products", "bvc_ProductPropertyValue", ""}, _
            {"Products", "bvc_ProductFile", ""}, _
            {"Products", "bvc_ProductReview", ""}, _
            {"SharedChoices", "bvc_ProductChoice", "IsShared = 1"}, _
            {"SharedChoices", "bvc_ProductChoiceItem", "ChoiceID IN (SELECT ID FROM bvc_ProductChoice WHERE IsShared = 1)"}, _
            {"ProductTypes", "bvc_ProductType", ""}, _
            {"ProductTypes", "bvc_ProductProperty", ""}, _
            {"ProductTypes", "bvc_ProductPropertyChoice", ""}, _
            {"ProductTypes", "bvc_ProductTypeXProductProperty", ""}, _
            {"Manufacturers", "bvc_Manufacturer", ""}, _
            {"Vendors", "bvc_Vendor", ""}, _
            {"Affiliates", "bvc_Affiliate", ""}, _
            {"Affiliates", "bvc_AffiliateReferral", ""}, _
            {"Discounts", "bvc_Discount", ""}, _
            {"Discounts", "bvc_DiscountXProduct", ""}, _
            {"Sales", "bvc_Sale", ""}, _
            {"Sales", "bvc_SaleXProduct", ""}, _
            {"Sales", "bvc_SaleXCategory", ""}, _
            {"MailingLists", "bvc_MailingList", ""}, _
            {"MailingLists", "bvc_MailingListMember", ""}, _
            {"Orders", "bvc_Order", ""}, _
            {"Orders", "bvc_LineItem", ""}, _
            {"Users", "bvc_User", ""}, _
            {"Users", "bvc_UserRole", ""}, _
            {"SiteContent", "bvc_Policy", ""}, _
            {"SiteContent", "bvc_CustomPage", ""}, _
            {"SiteContent", "bvc_HomepageBlock", ""}, _
            {"SiteContent", "bvc_HomepageBlockItem", ""}, _
            {"SiteContent", "bvc_SiteTerm", ""}, _
            {"SiteSettings", "bvc_WebAppSetting", ""}}

        ''' <summary>
        ''' The store data the request asks for as XML text:
        ''' &lt;Export&gt;&lt;Table Name="bvc_Product"&gt;&lt;Row&gt;&lt;ID&gt;...&lt;/ID&gt;...&lt;/Row&gt;&lt;/Table&gt;...&lt;/Export&gt;,
        ''' one Row per table row and one element per column (none for a null value).
        ''' </summary>
        Public Shared Function ExportXML(ByVal req As DataTransfer.XMLExportRequest) As String
            Dim sb As New System.Text.StringBuilder
            Dim settings As New XmlWriterSettings
            settings.Indent = True
            settings.OmitXmlDeclaration = True
            Using w As XmlWriter = XmlWriter.Create(sb, settings)
                w.WriteStartElement("Export")
                ' Tables are written in the order of _Tables. bvc_ProductChoice and
                ' bvc_ProductChoiceItem appear under both Products and SharedChoices with opposite
                ' filters, so asking for both kinds gives two Table elements of the same name,
                ' each holding its own share of the rows.
                For i As Integer = 0 To _Tables.GetUpperBound(0)
                    ' Reads the request property named "Export" plus the kind, e.g. "Products"
                    ' reads ExportProducts, so every kind in _Tables must match a property of
                    ' XMLExportRequest.
                    If CBool(CallByName(req, "Export" & _Tables(i, 0), CallType.Get)) Then
                        Dim sql As String = "SELECT * FROM " & _Tables(i, 1)
                        ' The third column becomes the WHERE clause, e.g. "SELECT * FROM
                        ' bvc_ProductChoice WHERE IsShared = 1" for shared choices; an empty
                        ' filter takes every row.
                        If _Tables(i, 2).Length > 0 Then sql &= " WHERE " & _Tables(i, 2)
                        Dim dt As DataTable = Db.GetTable(sql)
                        w.WriteStartElement("Table")
                        w.WriteAttributeString("Name", _Tables(i, 1))
                        For Each r As DataRow In dt.Rows
                            w.WriteStartElement("Row")
                            For Each c As DataColumn In dt.Columns
                                ' A null column writes no element, so on import that column is
                                ' left out of the INSERT and an existing row keeps its current
                                ' value for it.
                                If Not IsDBNull(r(c)) Then
                                    ' Dates use a fixed invariant pattern, so the text does not
                                    ' depend on the server's culture and can go back into a
                                    ' datetime column as a string.
                                    If TypeOf r(c) Is Date Then
                                        w.WriteElementString(c.ColumnName, CDate(r(c)).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture))
                                    Else
                                        ' Invariant culture keeps numbers such as 12.5 with a dot
                                        ' whatever the server's locale, so they read back the same
                                        ' on import.
                                        w.WriteElementString(c.ColumnName, Convert.ToString(r(c), CultureInfo.InvariantCulture))
                                    End If
                                End If
                            Next
                            w.WriteEndElement()
                        Next
                        w.WriteEndElement()
                    End If
                Next
                ' The Using block disposes the writer before the StringBuilder is read, which
                ' flushes any output still buffered.
                w.WriteEndElement()
            End Using
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Writes each row of the XML (ExportXML's format) into its table: a row whose key the
        ''' table holds already is updated, any other is added. Imported settings are reloaded.
        ''' False when the text is not that XML or names a table or column that ExportXML does not
        ''' write (the rest is still imported).
        ''' </summary>
        Public Shared Function ImportXML(ByVal req As DataTransfer.XMLImportRequest) As Boolean
            Dim doc As New XmlDocument
            Try
                ' Text that does not parse returns False before anything is written.
                doc.LoadXml(req.XML)
            Catch ex As XmlException
                Return False
            End Try
            If doc.DocumentElement Is Nothing OrElse doc.DocumentElement.Name <> "Export" Then Return False

            ' Only table names listed in _Tables are accepted, since the name from the XML is put
            ' straight into the SQL text below.
            Dim known As New List(Of String)
            For i As Integer = 0 To _Tables.GetUpperBound(0)
                known.Add(_Tables(i, 1))
            Next

            Dim success As Boolean = True
            For Each te As XmlElement In doc.DocumentElement.SelectNodes("Table")
                Dim table As String = te.GetAttribute("Name")
                If Not known.Contains(table) Then
                    success = False
                    Continue For
                End If
                ' LIMIT 0 returns no rows but gives the table's columns, used to check each
                ' element name against the real schema.
                Dim columns As DataColumnCollection = Db.GetTable("SELECT * FROM " & table & " LIMIT 0").Columns
                For Each re As XmlElement In te.SelectNodes("Row")
                    Dim names As New List(Of String)
                    Dim values As New List(Of Object)
                    For Each ce As XmlElement In re.SelectNodes("*")
                        ' An element that is not a column sets success to False, but the row's
                        ' other columns are still written. The column's own name, quoted in
                        ' backticks, is used in the SQL.
                        If columns.Contains(ce.Name) Then
                            names.Add("`" & columns(ce.Name).ColumnName & "`")
                            ' Values go in as text and the database converts them to each column's
                            ' type.
                            values.Add(ce.InnerText)
                        Else
                            success = False
                        End If
                    Next
                    ' A row with no known columns has nothing to insert and is skipped.
                    If names.Count = 0 Then Continue For
                    Dim params As New List(Of String)
                    Dim updates As New List(Of String)
                    ' Parameter @pj matches values(j). Each update reads "col = VALUES(col)", so a
                    ' row whose key already exists (e.g. ID 7 present) gets its columns
                    ' overwritten instead of failing on the duplicate key.
                    For j As Integer = 0 To names.Count - 1
                        params.Add("@p" & j)
                        updates.Add(names(j) & " = VALUES(" & names(j) & ")")
                    Next
                    Db.Execute("INSERT INTO " & table & " (" & String.Join(", ", names.ToArray) & ") VALUES (" & String.Join(", ", params.ToArray) & _
                        ") ON DUPLICATE KEY UPDATE " & String.Join(", ", updates.ToArray), values.ToArray)
                Next
                ' Settings are reloaded once their whole table has been written, so the running
                ' store uses the imported values.
                If table = "bvc_WebAppSetting" Then WebAppSettings.Load()
            Next
            ' False when any table or column was rejected, even though everything else was
            ' imported.
            Return success
        End Function

    End Class

End Namespace
