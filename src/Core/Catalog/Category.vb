Namespace TorriTra.IXNOTRO.Core.Catalog

    ''' <summary>
    ''' A category of the catalog (bvc_Category). ParentID 0 puts it at the top level.
    ''' </summary>
    Public Class Category
        Public Property ID As Integer
        Public Property ParentID As Integer
        Public Property Name As String = ""
        Public Property ImageURL As String = ""
        ''' <summary>When set, links to the category go to CustomPageURL instead of category.aspx.</summary>
        Public Property CustomPageOn As Boolean
        Public Property CustomPageURL As String = ""
        Public Property CustomPageOpenInNewWindow As Boolean
    End Class

End Namespace
