' Stand-in for Amazon's product search web service: one item it returns, read from its own data
' file (products.xml). Written from the store's callers.

Imports System.Collections.Generic

Namespace TorriTra.AmazonWebServices3

    ''' <summary>
    ''' An item found by a search. Text fields the item does not have are Nothing, as are the lists
    ''' (Authors, Artists, ...) it has no entries for; prices are 0 when the data file gives none.
    ''' </summary>
    Public Class AmazonProduct

        ''' <summary>Amazon's item number; for a book it is the ISBN.</summary>
        Public Property Asin As String
        ''' <summary>The item's title.</summary>
        Public Property ProductName As String
        ''' <summary>The product line the item belongs to, by name (Books, Music, ClassicalMusic, DVD, VHS).</summary>
        Friend Property ProductLine As String
        ''' <summary>The publisher, label or studio.</summary>
        Public Property Manufacturer As String
        ''' <summary>The manufacturer's suggested price.</summary>
        Public Property ListPrice As Decimal
        ''' <summary>The price Amazon sells at.</summary>
        Public Property OurPrice As Decimal
        ''' <summary>Address of the small image; empty when there is none.</summary>
        Public Property ImageURLSmall As String = ""
        ''' <summary>Address of the medium image; empty when there is none.</summary>
        Public Property ImageURLMedium As String = ""
        ''' <summary>Address of the large image; empty when there is none.</summary>
        Public Property ImageURLLarge As String = ""

        ''' <summary>
        ''' Average rating from 1 to 5 as a Double, or Nothing when no one rated the item. Typed Object
        ''' so callers can both test it against Nothing and round it with Math.Ceiling.
        ''' </summary>
        Public Property AverageCustomerRating As Object
        ''' <summary>How many customers rated the item.</summary>
        Public Property TotalCustomerRating As String
        ''' <summary>Shipping availability, such as "Usually ships within 24 hours".</summary>
        Public Property Availability As String
        ''' <summary>The ISBN of a book.</summary>
        Public Property ISBN As String
        ''' <summary>The bar code number of a recording or film.</summary>
        Public Property UPC As String
        ''' <summary>The medium, such as "Paperback", "Audio CD" or "DVD".</summary>
        Public Property Media As String
        ''' <summary>The publisher of a book.</summary>
        Public Property Publisher As String
        ''' <summary>The item's place in Amazon's sales ranking, as text.</summary>
        Public Property SalesRank As String
        ''' <summary>When the item was published or released.</summary>
        Public Property ReleaseDate As String
        ''' <summary>When a film was first shown in cinemas.</summary>
        Public Property TheatricalReleaseDate As String
        ''' <summary>The readers a book is written for, such as "Ages 9-12".</summary>
        Public Property ReadingLevel As String
        ''' <summary>A film's rating, such as "PG".</summary>
        Public Property MpaaRating As String
        ''' <summary>A game's rating.</summary>
        Public Property EsrbRating As String
        ''' <summary>The distributor of a film.</summary>
        Public Property Distributor As String
        ''' <summary>The age group an item is meant for.</summary>
        Public Property AgeGroup As String
        ''' <summary>The video encoding, such as "NTSC".</summary>
        Public Property Encoding As String

        ''' <summary>Product features, one per entry.</summary>
        Public Property Features As String()
        ''' <summary>The platforms software runs on.</summary>
        Public Property Platforms As String()
        ''' <summary>The performers of a recording.</summary>
        Public Property Artists As String()
        ''' <summary>The authors of a book.</summary>
        Public Property Authors As String()
        ''' <summary>The directors of a film.</summary>
        Public Property Directors As String()
        ''' <summary>The actors.</summary>
        Public Property Starring As String()

        ''' <summary>The browse nodes (subject numbers) the item is filed under.</summary>
        Friend Property BrowseNodes As New List(Of Integer)

        ''' <summary>The tracks of a recording; empty for other items.</summary>
        Public Property Tracks As New List(Of AmazonTrack)

        ''' <summary>True when the item lists any tracks.</summary>
        Public ReadOnly Property HasTracks() As Boolean
            Get
                Return Tracks.Count > 0
            End Get
        End Property

        ''' <summary>
        ''' HTML for a link that buys the item at Amazon.com, crediting the given associate ID.
        ''' </summary>
        Public Function GetQuickBuyLink(ByVal associateId As String) As String
            Return "<a href=""http://www.amazon.com/dp/" & System.Web.HttpUtility.UrlEncode(Asin) & "?tag=" & System.Web.HttpUtility.UrlEncode(associateId & "") & """>Buy from Amazon.com</a>"
        End Function

    End Class

    ''' <summary>One track of a recording.</summary>
    Public Class AmazonTrack
        Public Property TrackName As String = ""
        Public Property ByArtist As String = ""
    End Class

    ''' <summary>The items a search returns, in the data file's order.</summary>
    Public Class AmazonProductCollection
        Inherits System.Collections.ObjectModel.Collection(Of AmazonProduct)
    End Class

    ''' <summary>
    ''' One entry of the product line lists (AmazonWebServices3.DisplayProductLine, ...): the text to
    ''' show and the line's number in its enum.
    ''' </summary>
    Public Class AmazonProductLineItem
        Public Property ID As Integer
        Public Property DisplayName As String = ""

        Public Sub New(ByVal id As Integer, ByVal displayName As String)
            Me.ID = id
            Me.DisplayName = displayName
        End Sub
    End Class

End Namespace
