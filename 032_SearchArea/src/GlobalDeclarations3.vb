''' <summary>
''' Holds the search block type codes and the objects the search area shares. These are the history
''' and server tree handed in from outside, the saved-search list and result lists, and the document
''' comment, kind-of-document and autocomplete lists created with each instance. The SearchBlockType
''' codes are not contiguous: 11, 13 and 14 are absent, SavedSearch is 4096, and the Simple kinds
''' continue from 20.
''' </summary>
Public Class GlobalDeclarations3
    Public Enum SearchBlockType
        Phrase = 1
        IPC = 2
        Period = 3
        Applicant = 4
        Inventor = 5
        CountryCode = 6
        KindOfDoc = 7
        LegalStat = 8
        ResultSet = 9
        PublicSegment = 10
        LegalStatEval = 12
        Container = 15
        FamComment = 16
        DocComment = 17
        AddFldPub = 18
        Patentunit = 19
        SavedSearch = 4096
        SimplePhrase = 20
        SimpleIPC = 21
        SimplePeriod = 22
        SimpleApplicant = 23
        SimpleCountryCode = 24
        SimplePublicSegment = 25
        SimpleInventor = 26
        Task = 27
    End Enum


    Public SearchHistory As ISearchHistory
    Public SearchList As SavedSearchList
    Public ServerTreeList As SIPServerTreeWPF.ServerTree_Itf
    Public SvrDocCmt As New ServerDocComment
    Public ResultSet As VelneZa.ResultSet.ResultSetList
    Public KindOfDoc As New KindOfDocumentList
    Public AddFldAutoCompl As New AddFldAutoComplete

End Class
