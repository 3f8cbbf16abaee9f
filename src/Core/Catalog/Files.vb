Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.CatalogServices

    ''' <summary>
    ''' Files that come with products (bvc_ProductFile) and the download keys that give a buyer
    ''' access to them (bvc_ProductFileDownload). A file is stored in the site's files folder as
    ''' "productID_fileName.config", so the web server does not hand it out directly.
    ''' AvailableMinutes 0 and MaxDownloads 0 mean no limit.
    ''' </summary>
    Public Class Files

        ''' <summary>
        ''' Where the product's copy of the file is stored; "" outside the web site.
        ''' </summary>
        Friend Shared Function StoredFilePath(ByVal productID As String, ByVal fileName As String) As String
            Dim root As String = System.Web.Hosting.HostingEnvironment.ApplicationPhysicalPath
            If root Is Nothing Then Return ""
            Return System.IO.Path.Combine(System.IO.Path.Combine(root, "files"), productID & "_" & fileName & ".config")
        End Function

        ''' <summary>
        ''' Records a file of the product (the page has stored it already).
        ''' </summary>
        Public Shared Function AddNewFileDownload(ByVal productID As String, ByVal availableMinutes As Integer, ByVal maxDownloads As Integer, ByVal fileName As String, ByVal title As String) As Boolean
            Return Db.Insert("INSERT INTO bvc_ProductFile (ProductID, FileName, Title, AvailableMinutes, MaxDownloads) VALUES (@p0, @p1, @p2, @p3, @p4)", productID, fileName & "", title & "", availableMinutes, maxDownloads) > 0
        End Function

        ''' <summary>
        ''' Removes the product's file: its record, its download keys and its stored copy. False
        ''' when the product has no file with that ID.
        ''' </summary>
        Public Shared Function DeleteFileDownload(ByVal fileID As String, ByVal productID As String) As Boolean
            Dim r As DataRow = Db.GetRow("SELECT FileName FROM bvc_ProductFile WHERE ID = @p0 AND ProductID = @p1", fileID, productID)
            If r Is Nothing Then Return False
            Db.Execute("DELETE FROM bvc_ProductFileDownload WHERE FileID = @p0", fileID)
            Db.Execute("DELETE FROM bvc_ProductFile WHERE ID = @p0", fileID)
            Dim stored As String = StoredFilePath(productID, r("FileName") & "")
            Try
                If stored.Length > 0 AndAlso System.IO.File.Exists(stored) Then System.IO.File.Delete(stored)
            Catch ex As Exception
                EventLog.LogEvent(ex)
            End Try
            Return True
        End Function

        ''' <summary>
        ''' The product's files. Columns: ID, ProductID, FileName, Title, AvailableMinutes,
        ''' MaxDownloads. The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetDownloadsForProduct(ByVal productID As String) As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT ID, ProductID, FileName, Title, AvailableMinutes, MaxDownloads FROM bvc_ProductFile WHERE ProductID = @p0 ORDER BY ID", productID))
        End Function

        ''' <summary>
        ''' The file's name as given when it was added; "" for an unknown file.
        ''' </summary>
        Public Shared Function GetFileName(ByVal fileID As String) As String
            Return Db.Scalar("SELECT FileName FROM bvc_ProductFile WHERE ID = @p0", fileID) & ""
        End Function

        ''' <summary>
        ''' Gives the download key access to the file from now on; giving it twice changes nothing.
        ''' </summary>
        Public Shared Function CreateDownloadKey(ByVal downloadKey As String, ByVal fileID As String) As Boolean
            Db.Execute("INSERT IGNORE INTO bvc_ProductFileDownload (DownloadKey, FileID, DateCreated, DownloadCount) VALUES (@p0, @p1, @p2, 0)", downloadKey, fileID, DateTime.Now)
            Return True
        End Function

        ''' <summary>
        ''' The files the download key gives access to. Columns: ID (the file's), ProductID,
        ''' FileName, Title, AvailableMinutes, MaxDownloads, DownloadKey, DateCreated,
        ''' DownloadCount, LastDownload. The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetFilesForDownloadKey(ByVal downloadKey As String) As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT f.ID, f.ProductID, f.FileName, f.Title, f.AvailableMinutes, f.MaxDownloads, d.DownloadKey, d.DateCreated, d.DownloadCount, d.LastDownload FROM bvc_ProductFileDownload d JOIN bvc_ProductFile f ON f.ID = d.FileID WHERE d.DownloadKey = @p0 ORDER BY f.ID", downloadKey & ""))
        End Function

        ''' <summary>
        ''' Counts one download of the file under the key. False when the key does not give access
        ''' to the file, or no longer does: its AvailableMinutes have passed since the key was
        ''' made, or its MaxDownloads are used up.
        ''' </summary>
        Public Shared Function RecordDownload(ByVal downloadKey As String, ByVal fileID As String) As Boolean
            Return Db.Execute("UPDATE bvc_ProductFileDownload d JOIN bvc_ProductFile f ON f.ID = d.FileID SET d.DownloadCount = d.DownloadCount + 1, d.LastDownload = @p2 WHERE d.DownloadKey = @p0 AND d.FileID = @p1 AND (f.MaxDownloads = 0 OR d.DownloadCount < f.MaxDownloads) AND (f.AvailableMinutes = 0 OR DATE_ADD(d.DateCreated, INTERVAL f.AvailableMinutes MINUTE) >= @p2)", downloadKey, fileID, DateTime.Now) > 0
        End Function

    End Class

End Namespace
