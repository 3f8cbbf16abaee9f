Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Catalog

Namespace TorriTra.IXNOTRO.Core.CatalogServices

    Public Class Categories

        Private Const ListColumns As String = "ID, ParentID, Name, ImageURL, MenuOffImageURL, MenuOnImageURL, CustomPageOn, CustomPageURL, CustomPageNewWindow, ShowInTopMenu, Hidden, SortOrder"

        ''' <summary>
        ''' The category, or Nothing when there is no category with that ID.
        ''' </summary>
        Public Shared Function GetCategory(ByVal categoryID As Integer) As Category
            Dim r As DataRow = Db.GetRow("SELECT " & ListColumns & " FROM bvc_Category WHERE ID = @p0", categoryID)
            If r Is Nothing Then Return Nothing
            Dim c As New Category
            c.ID = CInt(r("ID"))
            c.ParentID = CInt(r("ParentID"))
            c.Name = r("Name") & ""
            c.ImageURL = r("ImageURL") & ""
            c.CustomPageOn = (CInt(r("CustomPageOn")) = 1)
            c.CustomPageURL = r("CustomPageURL") & ""
            c.CustomPageOpenInNewWindow = (CInt(r("CustomPageNewWindow")) = 1)
            Return c
        End Function

        ''' <summary>
        ''' The categories directly under parentID (0 for the top level), hidden ones included, in
        ''' their sort order. Columns: ID, ParentID, Name, ImageURL, MenuOffImageURL, MenuOnImageURL,
        ''' CustomPageOn, CustomPageURL, CustomPageNewWindow, ShowInTopMenu, Hidden (flags 1/0),
        ''' SortOrder. The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function ListChildCategories(ByVal parentID As Integer) As DataTable
            Return Db.InDataSet(ChildTable(parentID, "Children"))
        End Function

        ''' <summary>
        ''' Three tables around a category, with ListChildCategories' columns: Tables(0) "Parent"
        ''' holds its parent (no row at the top level), Tables(1) "Neighbors" the categories under
        ''' that same parent, itself included, and Tables(2) "Children" the categories under it. For
        ''' 0 or an unknown ID, the top level is both the neighbors and the children.
        ''' </summary>
        Public Shared Function ListNeighborCategories(ByVal categoryID As Integer) As DataSet
            Dim parentID As Integer = 0
            Dim o As Object = Db.Scalar("SELECT ParentID FROM bvc_Category WHERE ID = @p0", categoryID)
            If o IsNot Nothing Then parentID = CInt(o)
            Dim ds As New DataSet
            Dim parent As DataTable = Db.GetTable("SELECT " & ListColumns & " FROM bvc_Category WHERE ID = @p0", parentID)
            parent.TableName = "Parent"
            ds.Tables.Add(parent)
            ds.Tables.Add(ChildTable(parentID, "Neighbors"))
            ds.Tables.Add(ChildTable(If(o Is Nothing, 0, categoryID), "Children"))
            Return ds
        End Function

        Private Shared Function ChildTable(ByVal parentID As Integer, ByVal tableName As String) As DataTable
            Dim dt As DataTable = Db.GetTable("SELECT " & ListColumns & " FROM bvc_Category WHERE ParentID = @p0 ORDER BY SortOrder, ID", parentID)
            dt.TableName = tableName
            Return dt
        End Function

        ''' <summary>
        ''' An HTML link to the category: to its category.aspx page, or, when useCustomMode is 1 and a
        ''' custom URL is given, to that URL, in a new window when openInNewWindow is 1.
        ''' </summary>
        Public Shared Function GenerateCategoryLinkTag(ByVal categoryID As Integer, ByVal categoryName As String, ByVal useCustomMode As Integer, ByVal customURL As String, ByVal openInNewWindow As Integer) As String
            Return "<a " & LinkAttributes(categoryID, useCustomMode = 1, customURL, openInNewWindow = 1) & ">" & HttpUtility.HtmlEncode(categoryName & "") & "</a>"
        End Function

        ''' <summary>
        ''' The href (and target) attributes of a link to the category, as GenerateCategoryLinkTag
        ''' decides them.
        ''' </summary>
        Friend Shared Function LinkAttributes(ByVal categoryID As Integer, ByVal useCustomPage As Boolean, ByVal customURL As String, ByVal openInNewWindow As Boolean) As String
            If useCustomPage AndAlso (customURL & "").Trim.Length > 0 Then
                Return "href=""" & HttpUtility.HtmlAttributeEncode(customURL.Trim) & """" & If(openInNewWindow, " target=""_blank""", "")
            End If
            Return "href=""" & WebAppSettings.SiteStandardRoot & "category.aspx?categoryID=" & categoryID & """"
        End Function

    End Class

End Namespace
