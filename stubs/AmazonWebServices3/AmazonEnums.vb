' Stand-in for Amazon's product search web service: the search modes, search type and product
' lines that the store's Amazon import page passes to it. Written from the store's callers.

Namespace TorriTra.AmazonWebServices3

    ''' <summary>
    ''' What a search looks for. The import page lists these by number and converts the number back,
    ''' so each member keeps its value.
    ''' </summary>
    Public Enum AmazonSearchMode
        Actor = 0
        Artist = 1
        Asin = 2
        Author = 3
        Blended = 4
        BrowseNodeNumber = 5
        Director = 6
        Keyword = 7
        Manufacturer = 8
        Similarity = 9
        UpcIsbn = 10
    End Enum

    ''' <summary>
    ''' How much detail a search returns. The stand-in always returns every field it has.
    ''' </summary>
    Public Enum AmazonSearchType
        Heavy = 1
    End Enum

    ''' <summary>
    ''' The product lines a keyword or browse node search is limited to. The same line has the same
    ''' number in every product line enum.
    ''' </summary>
    Public Enum AmazonProductLine
        Books = 0
        Music = 1
        ClassicalMusic = 2
        DVD = 3
        VHS = 4
    End Enum

    ''' <summary>The music lines an artist or UPC search is limited to.</summary>
    Public Enum AmazonMusicProductLine
        Music = 1
        ClassicalMusic = 2
    End Enum

    ''' <summary>The video lines an actor or director search is limited to.</summary>
    Public Enum AmazonVideoProductLine
        DVD = 3
        VHS = 4
    End Enum

    ''' <summary>The lines a manufacturer (publisher, label or studio) search is limited to.</summary>
    Public Enum AmazonManufacturerProductLine
        Books = 0
        Music = 1
        ClassicalMusic = 2
        DVD = 3
        VHS = 4
    End Enum

End Namespace
