''' <summary>
''' Forwards a dictionary of applicant entries to the search dialog's search object. Each entry
''' point first opens the dialog when it is hidden, then calls AddAppSearch with a fixed
''' AppSearchType: norm for the plain and EPO-standard calls, sipcls2 for the SIP-standard call and
''' nonstd for the original call.
''' </summary>
Public Class AddApplicantToSearch
  Implements InavBasics.IAddApplicantToSearch

  Public Sub AddtoSearch(ByVal lst As Dictionary(Of Integer, String)) Implements InavBasics.IAddApplicantToSearch.AddtoSearch
    ' The dialog is opened only when hidden, so a visible dialog is not reopened. The same guard
    ' comes before the AddAppSearch call in each method below.
    If Not MeGlob.Glob1.Search.Visible Then
      MeGlob.Glob1.Search.OpenSearchDialog(False, Nothing, False)
    End If
    MeGlob.Glob1.Search.SearchObject.AddAppSearch(lst, SearchArea.SBApplicant.AppSearchType.norm)
  End Sub

  Public Sub AddtoSipStdSearch(ByVal lst As Dictionary(Of Integer, String)) Implements InavBasics.IAddApplicantToSearch.AddtoSipStdSearch
    If Not MeGlob.Glob1.Search.Visible Then
      MeGlob.Glob1.Search.OpenSearchDialog(False, Nothing, False)
    End If
    MeGlob.Glob1.Search.SearchObject.AddAppSearch(lst, SearchArea.SBApplicant.AppSearchType.sipcls2)
  End Sub

  Public Sub AddToEpoStdSearch(ByVal lst As Dictionary(Of Integer, String)) Implements InavBasics.IAddApplicantToSearch.AddToEpoStdSearch
    If Not MeGlob.Glob1.Search.Visible Then
      MeGlob.Glob1.Search.OpenSearchDialog(False, Nothing, False)
    End If
    MeGlob.Glob1.Search.SearchObject.AddAppSearch(lst, SearchArea.SBApplicant.AppSearchType.norm)
  End Sub

  Public Sub AddToOriginalSearch(ByVal lst As Dictionary(Of Integer, String)) Implements InavBasics.IAddApplicantToSearch.AddToOriginalSearch
    If Not MeGlob.Glob1.Search.Visible Then
      MeGlob.Glob1.Search.OpenSearchDialog(False, Nothing, False)
    End If
    MeGlob.Glob1.Search.SearchObject.AddAppSearch(lst, SearchArea.SBApplicant.AppSearchType.nonstd)
  End Sub

End Class
