''' <summary>
''' Adds the given applicants (id and name) to a search: the current one, the standard searches or
''' the original search. The search area's applicant dialog hands its selection to it.
''' </summary>
Public Interface IAddApplicantToSearch
    Sub AddtoSearch(ByVal lst As Dictionary(Of Integer, String))
    Sub AddtoSipStdSearch(ByVal lst As Dictionary(Of Integer, String))
    Sub AddToEpoStdSearch(ByVal lst As Dictionary(Of Integer, String))
    Sub AddToOriginalSearch(ByVal lst As Dictionary(Of Integer, String))
End Interface
