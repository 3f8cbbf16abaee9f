Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.Content

    ''' <summary>
    ''' A page of the store's own text (shown by custom.aspx?id=N), optionally linked from the
    ''' footer menu under its MenuName. Stored in bvc_CustomPage.
    ''' </summary>
    Public Class CustomPage

        Private _ID As Integer = 0
        Private _Name As String = ""
        Private _Content As String = ""
        Private _MenuName As String = ""
        Private _ShowInBottomMenu As Integer = 1

        ''' <summary>
        ''' The page's id in bvc_CustomPage (0 until it is saved).
        ''' </summary>
        Public Property ID() As Integer
            Get
                Return _ID
            End Get
            Set(ByVal value As Integer)
                _ID = value
            End Set
        End Property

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
        ''' The page's link text in the footer menu.
        ''' </summary>
        Public Property MenuName() As String
            Get
                Return _MenuName
            End Get
            Set(ByVal value As String)
                _MenuName = value
            End Set
        End Property

        ''' <summary>
        ''' 1 when the footer menu links to the page, 0 when not.
        ''' </summary>
        Public Property ShowInBottomMenu() As Integer
            Get
                Return _ShowInBottomMenu
            End Get
            Set(ByVal value As Integer)
                _ShowInBottomMenu = value
            End Set
        End Property

        ''' <summary>
        ''' Fills this object from the stored page with the id. False when no page has it.
        ''' </summary>
        Public Function Load(ByVal id As Integer) As Boolean
            Dim r As DataRow = Db.GetRow("SELECT ID, Name, Content, MenuName, ShowInBottomMenu FROM bvc_CustomPage WHERE ID = @p0", id)
            If r Is Nothing Then Return False
            _ID = CInt(r("ID"))
            _Name = r("Name") & ""
            _Content = r("Content") & ""
            _MenuName = r("MenuName") & ""
            _ShowInBottomMenu = CInt(r("ShowInBottomMenu"))
            Return True
        End Function

        ''' <summary>
        ''' Stores this object as a new page and sets its ID.
        ''' </summary>
        Public Function Save() As Boolean
            _ID = Db.Insert("INSERT INTO bvc_CustomPage (Name, Content, MenuName, ShowInBottomMenu) VALUES (@p0, @p1, @p2, @p3)", _Name & "", _Content & "", _MenuName & "", _ShowInBottomMenu)
            Return _ID > 0
        End Function

        ''' <summary>
        ''' Writes this object over the stored page with its ID; False when no page has it.
        ''' </summary>
        Public Function Update() As Boolean
            Return Db.Execute("UPDATE bvc_CustomPage SET Name = @p0, Content = @p1, MenuName = @p2, ShowInBottomMenu = @p3 WHERE ID = @p4", _Name & "", _Content & "", _MenuName & "", _ShowInBottomMenu, _ID) > 0
        End Function

        ''' <summary>
        ''' Removes the stored page with the id (its menu image goes through DeleteCustomPageImage).
        ''' </summary>
        Public Function DeleteCustomPage(ByVal id As Integer) As Boolean
            Return Db.Execute("DELETE FROM bvc_CustomPage WHERE ID = @p0", id) > 0
        End Function

        ''' <summary>
        ''' Every custom page, in the order they were created: columns ID, Name, Content, MenuName,
        ''' ShowInBottomMenu (1 or 0).
        ''' </summary>
        Public Function GetAllToDataTable() As DataTable
            Return Db.GetTable("SELECT ID, Name, Content, MenuName, ShowInBottomMenu FROM bvc_CustomPage ORDER BY ID")
        End Function

        ' The extensions a page's uploaded menu image (images/CustomMenu{id}.ext) may have.
        Private Shared ReadOnly ImageExtensions() As String = {".jpg", ".gif", ".png", ".swf", ".svg"}

        Private Shared Function ImageFile(ByVal id As String, ByVal ext As String) As String
            Return System.IO.Path.Combine(HttpRuntime.AppDomainAppPath, "images", "CustomMenu" & CInt(id) & ext)
        End Function

        ''' <summary>
        ''' The site-relative URL of the page's uploaded menu image (images/CustomMenu{id}.ext), or
        ''' "" when it has none.
        ''' </summary>
        Public Shared Function GetCustomPageImageURL(ByVal id As String) As String
            For Each ext As String In ImageExtensions
                If System.IO.File.Exists(ImageFile(id, ext)) Then Return "images/CustomMenu" & (id & "").Trim & ext
            Next
            Return ""
        End Function

        ''' <summary>
        ''' Deletes the page's uploaded menu image, whatever its extension.
        ''' </summary>
        Public Shared Sub DeleteCustomPageImage(ByVal id As String)
            For Each ext As String In ImageExtensions
                If System.IO.File.Exists(ImageFile(id, ext)) Then System.IO.File.Delete(ImageFile(id, ext))
            Next
        End Sub

    End Class

End Namespace
