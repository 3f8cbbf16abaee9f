Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core

''' <summary>
''' The files of the order that the download key (query value key) belongs to, each downloaded
''' with its original name once the order is paid (CatalogServices.Files.RecordDownload keeps the
''' file's download limits). An unknown key shows a message.
''' </summary>
Public Class downloadFiles
    Inherits BaseStorePage

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents CSSTag1 As TorriTra.WebControls.CSSTag
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents dgFiles As DataGrid

    Private ReadOnly Property DownloadKey() As String
        Get
            ' Appending an empty string turns a missing key into "", so the lookups below never
            ' get Nothing.
            Return Request.QueryString("key") & ""
        End Get
    End Property

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Page.IsPostBack Then Return
        MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
        MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        CSSTag1.StyleSheetURL = PersonalizationServices.GetPersonalizedStyleSheet
        PageTitle = "Download Files"
        ' The checks run in order. A key with no files gets a warning, a known key whose order is
        ' unpaid gets a notice, and only a paid key has its files listed.
        Dim files As DataTable = CatalogServices.Files.GetFilesForDownloadKey(DownloadKey)
        If files.Rows.Count = 0 Then
            msg.ShowWarning("No files were found for this download key.")
        ElseIf Not OrderServices.IsDownloadKeyPaid(DownloadKey) Then
            msg.ShowInformation("Your files can be downloaded here once payment for the order has been received.")
        Else
            dgFiles.DataSource = files
            dgFiles.DataBind()
        End If
    End Sub

    Private Sub dgFiles_ItemCommand(ByVal source As Object, ByVal e As DataGridCommandEventArgs) Handles dgFiles.ItemCommand
        ' DataKeys give the clicked row's file ID, which is compared as text with each row's ID
        ' below.
        Dim fileID As String = dgFiles.DataKeys(e.Item.ItemIndex).ToString
        ' Payment is checked again at click time. OrElse means RecordDownload runs only for a paid
        ' key, and a False from either call stops the download.
        If Not OrderServices.IsDownloadKeyPaid(DownloadKey) OrElse Not CatalogServices.Files.RecordDownload(DownloadKey, fileID) Then
            msg.ShowWarning("This file can no longer be downloaded.")
            Return
        End If
        ' The file list is read again to find the clicked ID. Its FileName names the download and,
        ' with ProductID, locates the stored file. Response.End stops the request once the file is
        ' written, and an ID with no matching row sends nothing.
        For Each r As DataRow In CatalogServices.Files.GetFilesForDownloadKey(DownloadKey).Rows
            If r("ID").ToString = fileID Then
                Response.Clear()
                Response.ContentType = "application/octet-stream"
                Response.AddHeader("Content-Disposition", "attachment; filename=""" & r("FileName").ToString & """")
                Response.WriteFile(CatalogServices.Files.StoredFilePath(r("ProductID").ToString, r("FileName").ToString))
                Response.End()
            End If
        Next
    End Sub

End Class
