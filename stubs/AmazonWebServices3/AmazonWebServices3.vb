' Stand-in for Amazon's product search web service. Nothing is sent anywhere: every search runs
' against a small data file of its own, products.xml beside this file, which the build embeds in
' Stubs.dll as the resource "TorriTra.AmazonWebServices3.products.xml" (see Stubs.vbproj), so the
' site finds it wherever Stubs.dll is loaded from. Written from the store's callers.

Imports System.Collections.Generic
Imports System.Globalization
Imports System.Xml

Namespace TorriTra.AmazonWebServices3

    ''' <summary>
    ''' The searches of Amazon's product catalogue. Text is matched without regard to case: a
    ''' keyword search finds the items holding every word of the terms in their title, manufacturer
    ''' or people; a people or manufacturer search finds the items with a name holding every word of
    ''' the terms. The paged searches return PageSize items per page and report the number of pages
    ''' and items found. The associate ID and search type are taken as given and change nothing.
    ''' </summary>
    Public Class AmazonWebServices3

        ''' <summary>How many items one page of a paged search holds.</summary>
        Public Const PageSize As Integer = 5

        Private Const ResourceName As String = "TorriTra.AmazonWebServices3.products.xml"

        Private Shared ReadOnly Items As List(Of AmazonProduct) = LoadItems()

#Region " Product line lists "

        ''' <summary>The lines a keyword or browse node search can be limited to.</summary>
        Public Shared ReadOnly Property DisplayProductLine() As List(Of AmazonProductLineItem)
            Get
                Dim result As New List(Of AmazonProductLineItem)
                result.Add(New AmazonProductLineItem(AmazonProductLine.Books, "Books"))
                result.Add(New AmazonProductLineItem(AmazonProductLine.Music, "Popular Music"))
                result.Add(New AmazonProductLineItem(AmazonProductLine.ClassicalMusic, "Classical Music"))
                result.Add(New AmazonProductLineItem(AmazonProductLine.DVD, "DVD"))
                result.Add(New AmazonProductLineItem(AmazonProductLine.VHS, "VHS Video"))
                Return result
            End Get
        End Property

        ''' <summary>The lines an artist or UPC search can be limited to.</summary>
        Public Shared ReadOnly Property DisplayMusicProductLine() As List(Of AmazonProductLineItem)
            Get
                Dim result As New List(Of AmazonProductLineItem)
                result.Add(New AmazonProductLineItem(AmazonMusicProductLine.Music, "Popular Music"))
                result.Add(New AmazonProductLineItem(AmazonMusicProductLine.ClassicalMusic, "Classical Music"))
                Return result
            End Get
        End Property

        ''' <summary>The lines an actor or director search can be limited to.</summary>
        Public Shared ReadOnly Property DisplayVideoProductLine() As List(Of AmazonProductLineItem)
            Get
                Dim result As New List(Of AmazonProductLineItem)
                result.Add(New AmazonProductLineItem(AmazonVideoProductLine.DVD, "DVD"))
                result.Add(New AmazonProductLineItem(AmazonVideoProductLine.VHS, "VHS Video"))
                Return result
            End Get
        End Property

        ''' <summary>The lines a manufacturer search can be limited to.</summary>
        Public Shared ReadOnly Property DisplayManufacturerProductLine() As List(Of AmazonProductLineItem)
            Get
                Dim result As New List(Of AmazonProductLineItem)
                result.Add(New AmazonProductLineItem(AmazonManufacturerProductLine.Books, "Books"))
                result.Add(New AmazonProductLineItem(AmazonManufacturerProductLine.Music, "Popular Music"))
                result.Add(New AmazonProductLineItem(AmazonManufacturerProductLine.ClassicalMusic, "Classical Music"))
                result.Add(New AmazonProductLineItem(AmazonManufacturerProductLine.DVD, "DVD"))
                result.Add(New AmazonProductLineItem(AmazonManufacturerProductLine.VHS, "VHS Video"))
                Return result
            End Get
        End Property

#End Region

#Region " Searches "

        ''' <summary>Films of the given line in which an actor's name holds the terms.</summary>
        Public Shared Function ActorSearch(ByVal actor As String, ByVal productLine As AmazonVideoProductLine, ByVal associateId As String, ByVal searchType As AmazonSearchType, ByVal page As Integer, ByRef totalPages As Integer, ByRef totalItems As Integer) As AmazonProductCollection
            Dim found As New List(Of AmazonProduct)
            For Each item As AmazonProduct In Items
                If item.ProductLine = productLine.ToString() AndAlso AnyNameMatches(item.Starring, actor) Then found.Add(item)
            Next
            Return GetPage(found, page, totalPages, totalItems)
        End Function

        ''' <summary>Recordings of the given line in which an artist's name holds the terms.</summary>
        Public Shared Function ArtistSearch(ByVal artist As String, ByVal productLine As AmazonMusicProductLine, ByVal associateId As String, ByVal searchType As AmazonSearchType, ByVal page As Integer, ByRef totalPages As Integer, ByRef totalItems As Integer) As AmazonProductCollection
            Dim found As New List(Of AmazonProduct)
            For Each item As AmazonProduct In Items
                If item.ProductLine = productLine.ToString() AndAlso AnyNameMatches(item.Artists, artist) Then found.Add(item)
            Next
            Return GetPage(found, page, totalPages, totalItems)
        End Function

        ''' <summary>The item whose ASIN or ISBN is the given one, if any (not paged).</summary>
        Public Shared Function AsinIsbnSearch(ByVal asin As String, ByVal associateId As String, ByVal searchType As AmazonSearchType) As AmazonProductCollection
            Dim result As New AmazonProductCollection
            For Each item As AmazonProduct In Items
                If SameCode(item.Asin, asin) OrElse SameCode(item.ISBN, asin) Then result.Add(item)
            Next
            Return result
        End Function

        ''' <summary>Books in which an author's name holds the terms.</summary>
        Public Shared Function AuthorSearch(ByVal author As String, ByVal associateId As String, ByVal searchType As AmazonSearchType, ByVal page As Integer, ByRef totalPages As Integer, ByRef totalItems As Integer) As AmazonProductCollection
            Dim found As New List(Of AmazonProduct)
            For Each item As AmazonProduct In Items
                If AnyNameMatches(item.Authors, author) Then found.Add(item)
            Next
            Return GetPage(found, page, totalPages, totalItems)
        End Function

        ''' <summary>A keyword search over every product line at once (not paged).</summary>
        Public Shared Function BlendedSearch(ByVal phrase As String, ByVal associateId As String, ByVal searchType As AmazonSearchType) As AmazonProductCollection
            Dim result As New AmazonProductCollection
            For Each item As AmazonProduct In Items
                If KeywordMatches(item, phrase) Then result.Add(item)
            Next
            Return result
        End Function

        ''' <summary>Items of the given line filed under the browse node.</summary>
        Public Shared Function BrowseNodeSearch(ByVal browseNode As Integer, ByVal productLine As AmazonProductLine, ByVal associateId As String, ByVal searchType As AmazonSearchType, ByVal page As Integer, ByRef totalPages As Integer, ByRef totalItems As Integer) As AmazonProductCollection
            Dim found As New List(Of AmazonProduct)
            For Each item As AmazonProduct In Items
                If item.ProductLine = productLine.ToString() AndAlso item.BrowseNodes.Contains(browseNode) Then found.Add(item)
            Next
            Return GetPage(found, page, totalPages, totalItems)
        End Function

        ''' <summary>Films of the given line in which a director's name holds the terms.</summary>
        Public Shared Function DirectorSearch(ByVal director As String, ByVal productLine As AmazonVideoProductLine, ByVal associateId As String, ByVal searchType As AmazonSearchType, ByVal page As Integer, ByRef totalPages As Integer, ByRef totalItems As Integer) As AmazonProductCollection
            Dim found As New List(Of AmazonProduct)
            For Each item As AmazonProduct In Items
                If item.ProductLine = productLine.ToString() AndAlso AnyNameMatches(item.Directors, director) Then found.Add(item)
            Next
            Return GetPage(found, page, totalPages, totalItems)
        End Function

        ''' <summary>Items of the given line whose title, manufacturer or people hold every word of the terms.</summary>
        Public Shared Function KeywordSearch(ByVal keywords As String, ByVal productLine As AmazonProductLine, ByVal associateId As String, ByVal searchType As AmazonSearchType, ByVal page As Integer, ByRef totalPages As Integer, ByRef totalItems As Integer) As AmazonProductCollection
            Dim found As New List(Of AmazonProduct)
            For Each item As AmazonProduct In Items
                If item.ProductLine = productLine.ToString() AndAlso KeywordMatches(item, keywords) Then found.Add(item)
            Next
            Return GetPage(found, page, totalPages, totalItems)
        End Function

        ''' <summary>Items of the given line whose manufacturer's name holds the terms.</summary>
        Public Shared Function ManufacturerSearch(ByVal manufacturer As String, ByVal productLine As AmazonManufacturerProductLine, ByVal associateId As String, ByVal searchType As AmazonSearchType, ByVal page As Integer, ByRef totalPages As Integer, ByRef totalItems As Integer) As AmazonProductCollection
            Dim found As New List(Of AmazonProduct)
            For Each item As AmazonProduct In Items
                If item.ProductLine = productLine.ToString() AndAlso AnyNameMatches(New String() {item.Manufacturer}, manufacturer) Then found.Add(item)
            Next
            Return GetPage(found, page, totalPages, totalItems)
        End Function

        ''' <summary>
        ''' Items filed under a browse node that the item with the given ASIN is filed under, that
        ''' item excepted (not paged). An unknown ASIN finds nothing.
        ''' </summary>
        Public Shared Function SimilaritySearch(ByVal asin As String, ByVal associateId As String, ByVal searchType As AmazonSearchType) As AmazonProductCollection
            Dim result As New AmazonProductCollection
            Dim source As AmazonProduct = FindAmazonProduct(asin, associateId)
            If source Is Nothing Then Return result
            For Each item As AmazonProduct In Items
                If Not item Is source Then
                    For Each node As Integer In item.BrowseNodes
                        If source.BrowseNodes.Contains(node) Then
                            result.Add(item)
                            Exit For
                        End If
                    Next
                End If
            Next
            Return result
        End Function

        ''' <summary>Recordings of the given line with the given UPC (not paged).</summary>
        Public Shared Function UPCSearch(ByVal upc As String, ByVal productLine As AmazonMusicProductLine, ByVal associateId As String, ByVal searchType As AmazonSearchType) As AmazonProductCollection
            Dim result As New AmazonProductCollection
            For Each item As AmazonProduct In Items
                If item.ProductLine = productLine.ToString() AndAlso SameCode(item.UPC, upc) Then result.Add(item)
            Next
            Return result
        End Function

        ''' <summary>The item with the given ASIN, or Nothing when there is none.</summary>
        Public Shared Function FindAmazonProduct(ByVal asin As String, ByVal associateId As String) As AmazonProduct
            For Each item As AmazonProduct In Items
                If SameCode(item.Asin, asin) Then Return item
            Next
            Return Nothing
        End Function

#End Region

#Region " Matching and paging "

        ''' <summary>Splits search terms into lower-case words.</summary>
        Private Shared Function Words(ByVal terms As String) As String()
            Return (terms & "").ToLowerInvariant().Split(New Char() {" "c, ControlChars.Tab, ","c}, StringSplitOptions.RemoveEmptyEntries)
        End Function

        ''' <summary>True when the text holds every word; terms without words match nothing.</summary>
        Private Shared Function HoldsAll(ByVal text As String, ByVal terms As String) As Boolean
            Dim list As String() = Words(terms)
            If list.Length = 0 Then Return False
            Dim lowered As String = (text & "").ToLowerInvariant()
            For Each word As String In list
                If lowered.IndexOf(word, StringComparison.Ordinal) < 0 Then Return False
            Next
            Return True
        End Function

        ''' <summary>True when one of the names holds every word of the terms.</summary>
        Private Shared Function AnyNameMatches(ByVal names As String(), ByVal terms As String) As Boolean
            If names Is Nothing Then Return False
            For Each name As String In names
                If HoldsAll(name, terms) Then Return True
            Next
            Return False
        End Function

        ''' <summary>True when the item's title, manufacturer and people together hold every word.</summary>
        Private Shared Function KeywordMatches(ByVal item As AmazonProduct, ByVal terms As String) As Boolean
            Dim text As New System.Text.StringBuilder
            text.Append(item.ProductName).Append(" ").Append(item.Manufacturer)
            For Each names As String() In New String()() {item.Authors, item.Artists, item.Starring, item.Directors}
                If Not names Is Nothing Then text.Append(" ").Append(String.Join(" ", names))
            Next
            Return HoldsAll(text.ToString(), terms)
        End Function

        ''' <summary>Compares two item codes (ASIN, ISBN, UPC) without regard to case or surrounding spaces.</summary>
        Private Shared Function SameCode(ByVal code As String, ByVal wanted As String) As Boolean
            If code Is Nothing Then Return False
            Return String.Compare(code, (wanted & "").Trim(), StringComparison.OrdinalIgnoreCase) = 0
        End Function

        ''' <summary>
        ''' The given page (counted from 1) of the items found, with the number of pages and items.
        ''' </summary>
        Private Shared Function GetPage(ByVal found As List(Of AmazonProduct), ByVal page As Integer, ByRef totalPages As Integer, ByRef totalItems As Integer) As AmazonProductCollection
            totalItems = found.Count
            totalPages = (found.Count + PageSize - 1) \ PageSize
            Dim result As New AmazonProductCollection
            For i As Integer = (page - 1) * PageSize To Math.Min(page * PageSize, found.Count) - 1
                If i >= 0 Then result.Add(found(i))
            Next
            Return result
        End Function

#End Region

#Region " Data file "

        ''' <summary>Reads every item of the embedded data file.</summary>
        Private Shared Function LoadItems() As List(Of AmazonProduct)
            Dim result As New List(Of AmazonProduct)
            Dim doc As New XmlDocument
            Using stream As IO.Stream = GetType(AmazonWebServices3).Assembly.GetManifestResourceStream(ResourceName)
                doc.Load(stream)
            End Using
            For Each node As XmlElement In doc.DocumentElement.SelectNodes("Item")
                Dim item As New AmazonProduct
                item.Asin = node.GetAttribute("Asin")
                item.ProductLine = node.GetAttribute("Line")
                item.ProductName = Text(node, "ProductName")
                item.Manufacturer = Text(node, "Manufacturer")
                item.ListPrice = Price(node, "ListPrice")
                item.OurPrice = Price(node, "OurPrice")
                item.ImageURLSmall = Text(node, "ImageURLSmall") & ""
                item.ImageURLMedium = Text(node, "ImageURLMedium") & ""
                item.ImageURLLarge = Text(node, "ImageURLLarge") & ""
                If Not Text(node, "AverageCustomerRating") Is Nothing Then
                    item.AverageCustomerRating = Double.Parse(Text(node, "AverageCustomerRating"), CultureInfo.InvariantCulture)
                End If
                item.TotalCustomerRating = Text(node, "TotalCustomerRating")
                item.Availability = Text(node, "Availability")
                item.ISBN = Text(node, "ISBN")
                item.UPC = Text(node, "UPC")
                item.Media = Text(node, "Media")
                item.Publisher = Text(node, "Publisher")
                item.SalesRank = Text(node, "SalesRank")
                item.ReleaseDate = Text(node, "ReleaseDate")
                item.TheatricalReleaseDate = Text(node, "TheatricalReleaseDate")
                item.ReadingLevel = Text(node, "ReadingLevel")
                item.MpaaRating = Text(node, "MpaaRating")
                item.EsrbRating = Text(node, "EsrbRating")
                item.Distributor = Text(node, "Distributor")
                item.AgeGroup = Text(node, "AgeGroup")
                item.Encoding = Text(node, "Encoding")
                item.Features = Texts(node, "Feature")
                item.Platforms = Texts(node, "Platform")
                item.Artists = Texts(node, "Artist")
                item.Authors = Texts(node, "Author")
                item.Directors = Texts(node, "Director")
                item.Starring = Texts(node, "Starring")
                For Each browseNode As XmlElement In node.SelectNodes("BrowseNode")
                    item.BrowseNodes.Add(Integer.Parse(browseNode.InnerText.Trim(), CultureInfo.InvariantCulture))
                Next
                For Each trackNode As XmlElement In node.SelectNodes("Track")
                    Dim track As New AmazonTrack
                    track.TrackName = trackNode.InnerText.Trim()
                    track.ByArtist = trackNode.GetAttribute("ByArtist")
                    item.Tracks.Add(track)
                Next
                result.Add(item)
            Next
            Return result
        End Function

        ''' <summary>The text of the named child element, or Nothing when there is none.</summary>
        Private Shared Function Text(ByVal node As XmlElement, ByVal name As String) As String
            Dim child As XmlNode = node.SelectSingleNode(name)
            If child Is Nothing Then Return Nothing
            Return child.InnerText.Trim()
        End Function

        ''' <summary>A price written with a decimal point; 0 when the element is missing.</summary>
        Private Shared Function Price(ByVal node As XmlElement, ByVal name As String) As Decimal
            Dim value As String = Text(node, name)
            If value Is Nothing Then Return 0D
            Return Decimal.Parse(value, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The texts of every child element of that name, or Nothing when there is none.</summary>
        Private Shared Function Texts(ByVal node As XmlElement, ByVal name As String) As String()
            Dim children As XmlNodeList = node.SelectNodes(name)
            If children.Count = 0 Then Return Nothing
            Dim result(children.Count - 1) As String
            For i As Integer = 0 To children.Count - 1
                result(i) = children(i).InnerText.Trim()
            Next
            Return result
        End Function

#End Region

    End Class

End Namespace
