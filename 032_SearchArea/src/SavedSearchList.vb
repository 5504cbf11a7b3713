' Keeps an in-memory table of saved searches keyed by their id and reloaded on demand from
' SearchIO. IsNameInList checks whether a name is already taken by comparing trimmed lowercase
' text, optionally limited to one location type, and hands back the id of the match.
Imports IxsaLix.Tools

Public Class SavedSearchList
    Inherits Hashtable

    Public Sub Refresh()
        Dim newsearches As Hashtable
        newsearches = SearchIO.GetSearchList()
        ' A Nothing result leaves the current entries untouched instead of clearing them.
        If Not newsearches Is Nothing Then
            Me.Clear()
            For Each search As IxsaLix.Types.Search.Object In newsearches.Values
                ' Hashtable.Add throws if two searches share an id.
                Me.Add(search.id, search)
            Next
        End If

    End Sub

    Public Function IsNameInList(ByVal inName As String) As Boolean
        Dim tmpOutId As Int64 = 0
        ' Discards the found id and ignores the location type.
        Return IsNameInList(inName, tmpOutId)
    End Function

    Public Function IsNameInList(ByVal inName As String, ByVal type As IxsaLix.Types.Search.Location, ByRef outId As Int64) As Boolean
        Dim bNameExists As Boolean = False

        For Each search As IxsaLix.Types.Search.Object In Me.Values
            ' E.g. " My Search " matches "my search". With duplicate names the returned id depends
            ' on Hashtable order, which is unspecified, and outId is left unchanged when nothing
            ' matches.
            If search.type = type AndAlso search.name.Trim.ToLower.Equals(inName.Trim.ToLower) Then
                bNameExists = True
                outId = search.id
                Exit For
            End If
        Next
        Return bNameExists
    End Function

    Public Function IsNameInList(ByVal inName As String, ByRef outId As Int64) As Boolean
        Dim bNameExists As Boolean = False

        For Each search As IxsaLix.Types.Search.Object In Me.Values
            If search.name.Trim.ToLower.Equals(inName.Trim.ToLower) Then
                bNameExists = True
                outId = search.id
                Exit For
            End If
        Next
        Return bNameExists
    End Function


End Class
