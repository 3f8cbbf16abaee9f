' Manages the downloadable files attached to one product on an admin page. Page_Load checks
' permissions, keeps the product id from the query string in ViewState("EditID"), binds the file
' grid and shows the product name. AddFileButton_Click stores a file in the application's files
' folder as "<EditID>_<name>.config", either by copying a file already there or by saving an
' upload. It then records the bare name through AddNewFileDownload and deletes the stored copy if
' that record is not added. The grid's Edit command rebuilds the same path and streams the file
' back as an attachment, while its Delete command passes the row key and EditID to
' DeleteFileDownload and rebinds. IsInFilesFolder checks every path built from user input before
' it is touched.
Imports System
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.IO

Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Catalog

''' <summary>
''' Every handler that builds a path or calls CatalogServices.Files reads the product being edited
''' from ViewState("EditID"), so that value must be set on the first load and carried across
''' postbacks.
''' </summary>
Public Class products_products_edit_files
    Inherits BaseAdminPage

    Protected WithEvents FileUpload1 As MetaBuilders.WebControls.FileUpload

    Protected WithEvents MaxDownloads As TextBox

    Protected WithEvents AvailableMinutes As DropDownList

    Protected WithEvents TitleField As TextBox

    Protected WithEvents dgFiles As DataGrid

    Protected WithEvents inEditID As TextBox

    Protected WithEvents AddFileButton As ImageButton

    Protected WithEvents DeleteButton As MetaBuilders.WebControls.ConfirmedImageButton

    Protected WithEvents FirstFocus1 As MetaBuilders.WebControls.FirstFocus

    Protected WithEvents DefaultButtons1 As MetaBuilders.WebControls.DefaultButtons

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag

    Protected WithEvents lblProductName As Label

    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage

    Protected WithEvents ExistingFile As TextBox

    Protected WithEvents rbUpload As RadioButton

    Protected WithEvents rbLocal As RadioButton

    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Sub Page_Load(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Load
        ''*** SECURITY CHECK THIS PAGE ***
        ''This Line Must Be Placed On All Admin Pages
        '''''''''''''''''''''''''''''''''''''''''''''''
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.IsSystemAdministrator)
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.ProductsEdit)


        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If

        If Not Page.IsPostBack Then
            ' This local shadows the inEditID TextBox field. Comparing a String with Nothing
            ' treats Nothing as "", so a missing or empty id is not stored, and LoadFiles then
            ' runs with no EditID.
            Dim inEditID As String = Request.Params("id")
            If inEditID <> Nothing Then
                Me.ViewState("EditID") = inEditID
            End If
            LoadFiles()
            SetProductName()
        End If
    End Sub

    ''' <summary>
    ''' Sets lblProductName.Text to ID and ProductName, if a product is found.
    ''' </summary>
    Private Sub SetProductName()
        Dim thisProduct As New Product
        ' The product is looked up from the request again rather than from ViewState.
        ' Request.Params lookups are case-insensitive, so "ID" reads the same value as "id" in
        ' Page_Load.
        thisProduct = CatalogServices.Products.GetProduct(Me.Request.Params("ID"))
        If Not thisProduct Is Nothing Then
            Me.lblProductName.Text = thisProduct.ID + " " + thisProduct.ProductName
        End If
        thisProduct = Nothing
    End Sub

    ''' <summary>
    ''' Loads the file datagrid
    ''' </summary>
    Public Sub LoadFiles()
        ' The grid is bound from ViewState rather than the query string, so rebinding after an add
        ' or delete on a postback lists the same product.
        Me.dgFiles.DataSource = CatalogServices.Files.GetDownloadsForProduct(ViewState("EditID"))
        Me.dgFiles.DataBind()
    End Sub

    ''' <summary>
    ''' Handles Delete clicks
    ''' </summary>
    ''' <param name="sender">Object sending the information</param>
    ''' <param name="e">Arguments to process</param>
    Public Sub dgFiles_Delete(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgFiles.DeleteCommand
        ' The clicked row's ItemIndex selects its record key from DataKeys, which holds the keys
        ' from the last binding.
        Dim ItemIndex As String = dgFiles.DataKeys(CType(e.Item.ItemIndex, Integer))
        CatalogServices.Files.DeleteFileDownload(ItemIndex, ViewState("EditID"))
        LoadFiles()
    End Sub
    ''' <summary>
    ''' Add a new file to the database
    ''' </summary>
    ''' <param name="sender">Object sending the information</param>
    ''' <param name="e">Arguments to process</param>
    Private Sub AddFileButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles AddFileButton.Click
        Me.msg.Clear()
        Dim fileName As String
        Dim apppath As String = Request.PhysicalApplicationPath
        If Me.rbLocal.Checked = True Then
            Try
                If Me.ExistingFile.Text.Trim.Length < 1 Then
                    Me.msg.ShowWarning("Enter a local file name first.")
                    Exit Sub
                End If
                ' Worked example: with EditID "42" and name "manual.pdf" this gives
                ' "<app>\files\42_manual.pdf.config". By default ASP.NET will not serve .config
                ' files over a URL.
                fileName = apppath & "\files\" & ViewState("EditID") & "_" & Me.ExistingFile.Text.Trim & ".config"
                ' Both the source and the destination must resolve inside the files folder, and
                ' the source must exist. File.Copy does not overwrite, so an existing destination
                ' makes it throw, and the outer Catch shows that error.
                If IsInFilesFolder(apppath & "\files\", apppath & "\files\" & Me.ExistingFile.Text.Trim) AndAlso IsInFilesFolder(apppath & "\files\", fileName) AndAlso System.IO.File.Exists(apppath & "\files\" & Me.ExistingFile.Text.Trim) = True Then
                    System.IO.File.Copy(apppath & "\files\" & Me.ExistingFile.Text.Trim, fileName)

                    If Not System.IO.File.Exists(fileName) Then
                        Me.msg.ShowWarning("The local file couldn't be renamed. Check file permissions.")
                    Else
                        ' The record keeps the bare name, and dgFiles_Edit rebuilds the stored
                        ' path from EditID and this name. A non-numeric MaxDownloads makes CInt
                        ' throw: the copy is removed and the outer Catch reports it.
                        Dim added As Boolean
                        Try
                            added = CatalogServices.Files.AddNewFileDownload(ViewState("EditID"), CInt(Me.AvailableMinutes.SelectedItem.Value), CInt(Me.MaxDownloads.Text.Trim), Me.ExistingFile.Text.Trim, Me.TitleField.Text.Trim)
                        Finally
                            ' The Finally block runs whether AddNewFileDownload returns False or
                            ' throws. Because added starts as False, the copy is removed in both
                            ' cases.
                            If Not added Then System.IO.File.Delete(fileName)
                        End Try
                        If added Then
                            Me.msg.ShowOK("File added!")
                            LoadFiles()
                            ' The source is deleted only after the record is added and the copy is
                            ' confirmed, so together the steps act as a move. A failed delete is
                            ' ignored, which leaves the record and the copy in place.
                            Try
                                If System.IO.File.Exists(fileName) Then
                                    System.IO.File.Delete(apppath & "\files\" & Me.ExistingFile.Text.Trim)
                                End If
                            Catch ex As Exception
                                ' Do Nothing
                            End Try
                        Else
                            Me.msg.ShowError("The file couldn't be added.")
                        End If
                    End If
                Else
                    'file didn't exist, show warning
                    Me.msg.ShowWarning("That local file couldn't be found. Please check your file name again.")
                End If

            Catch ex As Exception
                Me.msg.ShowException(ex)
            End Try
            ' UPLOAD A FILE
        Else
            ' Add to the server
            fileName = apppath & "\files\" & ViewState("EditID") & "_" & FileUpload1.FileName & ".config"
            ' The path is built before this check, so an empty upload name gives
            ' "<EditID>_.config", which is never saved because of this branch.
            If FileUpload1.FileName <> "" Then
                ' The upload name becomes part of the path, so the combined result is checked. Any
                ' name that resolves outside the files folder is refused.
                If Not IsInFilesFolder(apppath & "\files\", fileName) Then
                    Me.msg.ShowWarning("Please enter a valid file name.")
                    Exit Sub
                ElseIf System.IO.File.Exists(fileName) Then
                    Me.msg.ShowWarning("That file already exists!")
                    Exit Sub
                Else
                    FileUpload1.PostedFile.SaveAs(fileName)
                End If
            Else
                Me.msg.ShowWarning("Please enter a file name first.")
                Exit Sub
            End If
            ' A non-numeric MaxDownloads makes CInt throw: the message shows it and the saved file is
            ' removed as below.
            Dim added As Boolean
            ' Unlike the local branch, this Catch reports the exception itself, removes the file
            ' that was just saved and stops.
            Try
                added = CatalogServices.Files.AddNewFileDownload(ViewState("EditID"), CInt(Me.AvailableMinutes.SelectedItem.Value), CInt(Me.MaxDownloads.Text.Trim), FileUpload1.FileName, Me.TitleField.Text.Trim)
            Catch ex As Exception
                Me.msg.ShowException(ex)
                System.IO.File.Delete(fileName)
                Exit Sub
            End Try
            If added Then
                Me.msg.ShowOK("File added!")
                LoadFiles()
            Else
                Me.msg.ShowError("The file couldn't be added.")
                ' The saved file is removed so that a failed record leaves no orphaned copy in the
                ' folder.
                If System.IO.File.Exists(fileName) Then
                    System.IO.File.Delete(fileName)
                End If
                Exit Sub
            End If
        End If

    End Sub
    ''' <summary>
    ''' Handles Edit clicks
    ''' </summary>
    ''' <param name="sender">Object sending the information</param>
    ''' <param name="e">Arguments to process</param>
    Public Sub dgFiles_Edit(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgFiles.EditCommand

        Dim recID As String = dgFiles.DataKeys(CType(e.Item.ItemIndex, Integer))
        Dim extension As Object
        Dim fileName As String = CatalogServices.Files.GetFileName(recID)
        Dim fileNameActual As String
        Dim fileSize As Double
        Dim name As Object
        Dim apppath As String = Request.PhysicalApplicationPath
        ' The path is rebuilt with the same rule the add handler uses. A record name of
        ' "manual.pdf" for EditID "42" reads "42_manual.pdf.config", and the browser is offered
        ' "manual.pdf".
        fileNameActual = apppath & "\files\" & ViewState("EditID") & "_" & fileName & ".config"
        name = System.IO.Path.GetFileName(fileName)
        extension = System.IO.Path.GetExtension(fileName)
        fileSize = 0
        Dim contentType As String = ""

        ' GetExtension includes the leading dot, for example ".pdf". An empty content type leaves
        ' the response's default type unchanged.
        contentType = ContentServices.GetMimeTypeForExtension(extension)

        ' The record name comes from the database, but the rebuilt path is still confined to the
        ' files folder before it is read.
        If IsInFilesFolder(apppath & "\files\", fileNameActual) AndAlso System.IO.File.Exists(fileNameActual) Then
            Dim fi As FileInfo = New FileInfo(fileNameActual)
            If Not fi Is Nothing Then
                fileSize = fi.Length
            End If

            Response.Clear()
            Response.ClearContent()
            Response.ClearHeaders()
            If contentType <> "" Then Response.ContentType = contentType
            Response.AppendHeader("content-disposition", "attachment; filename=" + name)
            ' Content-Length is sent only for a non-empty file, so a zero-byte file goes out
            ' without that header.
            If fileSize > 0 Then Response.AddHeader("Content-Length", fileSize.ToString)

            Response.WriteFile(fileNameActual)
            Response.Flush()
            ' Response.End stops page processing after the flush, so the page markup is not
            ' rendered into the downloaded file.
            Response.End()
        Else
            Me.msg.ShowError("The file to download could not be found.")
        End If
    End Sub

    ''' <summary>
    ''' Both paths are normalised with GetFullPath, so ".." segments are resolved before the
    ''' comparison. For example, "C:\app\files\..\web.config" becomes "C:\app\web.config" and fails.
    ''' The root gets a trailing separator so that a sibling folder such as "files2" does not match.
    ''' The full path must be strictly longer than the root, which rejects the folder itself. The
    ''' prefix comparison ignores case. GetFullPath throws on an invalid path instead of returning
    ''' False.
    ''' </summary>
    Private Function IsInFilesFolder(ByVal filesFolder As String, ByVal filePath As String) As Boolean
        Dim root As String = System.IO.Path.GetFullPath(filesFolder)
        If Not root.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
            root = root & System.IO.Path.DirectorySeparatorChar.ToString()
        End If
        Dim full As String = System.IO.Path.GetFullPath(filePath)
        If full.Length <= root.Length Then Return False
        Return String.Compare(full, 0, root, 0, root.Length, True) = 0
    End Function

    ''' <summary>
    ''' Change DB value to user friendly after creation
    ''' </summary>
    ''' <param name="sender">Object sending the information</param>
    ''' <param name="e">Arguments to process</param>
    Public Sub dgFiles_ItemDataBound(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles dgFiles.ItemDataBound

        ' Cells(1) holds the availability in minutes. For example, 1440 is 24×60, shown as "1
        ' Day", and 43200 is 30×1440, shown as "30 days". Any value not listed, such as "120",
        ' stays as the raw number.
        If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then
            Dim InStr As String = e.Item.Cells(1).Text
            Select Case InStr
                Case "0"
                    e.Item.Cells(1).Text = "Unlimited"
                Case "15"
                    e.Item.Cells(1).Text = "15 Minutes"
                Case "30"
                    e.Item.Cells(1).Text = "30 Minutes"
                Case "60"
                    e.Item.Cells(1).Text = "60 Minutes"
                Case "1440"
                    e.Item.Cells(1).Text = "1 Day"
                Case "10080"
                    e.Item.Cells(1).Text = "1 Week"
                Case "43200"
                    e.Item.Cells(1).Text = "30 days"
            End Select
        End If

    End Sub

End Class
