''' <summary>
''' Documents of a process task or research task that carry one of the chosen statuses (SBTask).
''' </summary>
Public Class TaskSearch
    Inherits SearchBase

    Public SearchType As SIP.Core.Search.ViewModels.Blocks.Task.TaskSearchType
    Public TaskId As Long
    Public StatLst As New List(Of Integer)

    ''' <summary>
    ''' The same attributes as SBTask writes into a saved search: taskid, statlst, searchType.
    ''' </summary>
    Public Overrides Sub GetInavXML(searchXml As InavXMLCreator)
        searchXml.AddBrk("TaskSearch")
        searchXml.AddCol("TaskSearch", 0, 1)
        searchXml.AddColAttribute("taskid", TaskId.ToString)
        searchXml.AddColAttribute("statlst", StatLst)
        searchXml.AddColAttribute("searchType", CInt(SearchType))
        searchXml.AddColAttribute("wholefam", FullFamily)
    End Sub

    Public Overrides ReadOnly Property SearchName As String
        Get
            Return "TaskSearch"
        End Get
    End Property
End Class
