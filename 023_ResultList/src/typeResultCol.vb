''' <summary>
''' One result set as read by ResultList.Init; resColKey is the "N"-prefixed rstid used as its
''' collection key.
''' </summary>
Public Class TypeResultCol

    ' public containers for all necessary data structures to hold.
    Public resColNme As String
    Public resColLMod As String
    Public resColLModSvr As String
    Public resColCnt As Long
    Public resColKey As String
    Public resColFName As String
    Public resColPerm As Long
    Public resColOwner As String
    ''' <summary>
    ''' Init does not set resColObs, so it stays False there.
    ''' </summary>
    Public resColObs As Boolean
    Public resColPublishCount As Long
    Public resColHasPublications As Boolean

End Class
