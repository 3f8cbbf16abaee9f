Imports System.Text
Imports TorriTra.IXNOTRO.Core.CatalogServices

Namespace TorriTra.IXNOTRO.Core.UIControls

    ''' <summary>
    ''' A vertical menu of every visible category, as nested lists under the Categories title. A
    ''' hidden category is left out together with everything under it.
    ''' </summary>
    Public Class CategoryList
        Inherits Control

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            writer.Write("<div class=""CategoryList""><div class=""CategoryListTitle"">" & HttpUtility.HtmlEncode(Content.SiteTerms.GetTerm("Categories")) & "</div>")
            writer.Write(BuildList())
            writer.Write("</div>")
        End Sub

        Protected Overridable Function BuildList() As String
            Dim sb As New StringBuilder
            AppendTree(sb, 0)
            Return sb.ToString
        End Function

        Private Sub AppendTree(ByVal sb As StringBuilder, ByVal parentID As Integer)
            Dim rows As DataRow() = VisibleRows(Categories.ListChildCategories(parentID))
            If rows.Length = 0 Then Return
            sb.Append("<ul>")
            For Each r As DataRow In rows
                sb.Append("<li>").Append(Link(r))
                AppendTree(sb, CInt(r("ID")))
                sb.Append("</li>")
            Next
            sb.Append("</ul>")
        End Sub

        ''' <summary>The rows not marked Hidden, in their sort order.</summary>
        Protected Shared Function VisibleRows(ByVal dt As DataTable) As DataRow()
            Return dt.Select("Hidden <> 1", "SortOrder, ID")
        End Function

        Protected Shared Function Link(ByVal r As DataRow) As String
            Return Categories.GenerateCategoryLinkTag(CInt(r("ID")), r("Name") & "", CInt(r("CustomPageOn")), r("CustomPageURL") & "", CInt(r("CustomPageNewWindow")))
        End Function

    End Class

    ''' <summary>
    ''' A vertical menu around the current category (the categoryID of the request, else the last
    ''' category visited, else the top level): its visible siblings, with its own visible children
    ''' listed under it.
    ''' </summary>
    Public Class CategoryList2
        Inherits CategoryList

        Protected Overrides Function BuildList() As String
            Dim current As Integer = 0
            If Context.Request.Params("categoryID") IsNot Nothing Then
                Integer.TryParse(Context.Request.Params("categoryID"), current)
            ElseIf Context.Session IsNot Nothing AndAlso Context.Session("LastCategoryID") IsNot Nothing Then
                current = CInt(Context.Session("LastCategoryID"))
            End If
            Dim ds As DataSet = Categories.ListNeighborCategories(current)
            Dim sb As New StringBuilder("<ul>")
            For Each r As DataRow In VisibleRows(ds.Tables(1))
                If CInt(r("ID")) = current Then
                    sb.Append("<li><span class=""CurrentCategory"">").Append(Link(r)).Append("</span>")
                    Dim children As DataRow() = VisibleRows(ds.Tables(2))
                    If children.Length > 0 Then
                        sb.Append("<ul>")
                        For Each c As DataRow In children
                            sb.Append("<li><span class=""SubCategory"">").Append(Link(c)).Append("</span></li>")
                        Next
                        sb.Append("</ul>")
                    End If
                    sb.Append("</li>")
                Else
                    sb.Append("<li><span class=""OtherCategory"">").Append(Link(r)).Append("</span></li>")
                End If
            Next
            Return sb.Append("</ul>").ToString
        End Function

    End Class

End Namespace
