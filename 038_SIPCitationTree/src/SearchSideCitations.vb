''' <summary>
''' Sides of a citation search. The tree sends it as the citation level of the search
''' ("ordrCitation"); it links every citation straight to its root, so it asks for direct ones.
''' </summary>
Public Enum SearchSideCitations
    searchsidecitBOTH = 1
End Enum
