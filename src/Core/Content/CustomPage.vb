Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.Content

    ''' <summary>
    ''' A page of the store's own text (shown by custom.aspx?id=N), optionally linked from the
    ''' footer menu under its MenuName. Stored in bvc_CustomPage.
    ''' </summary>
    Public Class CustomPage

        Private _Name As String = ""
        Private _Content As String = ""

        ''' <summary>
        ''' The page's name: its window title, heading and breadcrumb text.
        ''' </summary>
        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        ''' <summary>
        ''' The page's text, as HTML.
        ''' </summary>
        Public Property Content() As String
            Get
                Return _Content
            End Get
            Set(ByVal value As String)
                _Content = value
            End Set
        End Property

        ''' <summary>
        ''' Fills this object from the stored page with the id. False when no page has it.
        ''' </summary>
        Public Function Load(ByVal id As Integer) As Boolean
            Dim r As DataRow = Db.GetRow("SELECT Name, Content FROM bvc_CustomPage WHERE ID = @p0", id)
            If r Is Nothing Then Return False
            _Name = r("Name") & ""
            _Content = r("Content") & ""
            Return True
        End Function

        ''' <summary>
        ''' Every custom page, in the order they were created: columns ID, Name, Content, MenuName,
        ''' ShowInBottomMenu (1 or 0).
        ''' </summary>
        Public Function GetAllToDataTable() As DataTable
            Return Db.GetTable("SELECT ID, Name, Content, MenuName, ShowInBottomMenu FROM bvc_CustomPage ORDER BY ID")
        End Function

    End Class

End Namespace
