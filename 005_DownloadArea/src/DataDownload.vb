' Wraps an asynchronous document downloader: each public Download method combines
' DownloadParameter flags, wraps the ids in a DownloadDocument and starts DownloadAsync on one
' shared downloader instance. When that downloader raises DownloadReady, the handler takes the
' first returned document and ParseDownload runs a fixed sequence of checks, each raising a typed
' event for parts that were both requested and returned. The CompleteDownload flag, set only
' through DownloadComplete, makes ParseDownload finish with CompleteDownloadReady. The same flag
' is passed inverted as updateRtf to the full text, comment and family events.
Imports System.Collections.Generic
Imports VelneZa
Imports VelneZa.DocDataDownload


Public Class DataDownload
  ''' <summary>
  ''' The ready handler casts the returned base Document back to this type, so every request sent
  ''' through meDataDownoad is built from it.
  ''' </summary>
  Private Class DownloadDocument
    Inherits VelneZa.DocDataDownload.Document

    ''' <summary>
    ''' Stays False unless the four-argument constructor is used, which happens only in
    ''' DownloadComplete.
    ''' </summary>
    Public CompleteDownload As Boolean = False

    Sub New(inDocId As Integer, inMemId As Integer, inPar As DownloadParameter)
      MyBase.New(inDocId, inMemId, inPar)
    End Sub

    Sub New(inDocId As Integer, inMemId As Integer, inPar As DownloadParameter, isCompleteDownload As Boolean)
      MyBase.New(inDocId, inMemId, inPar)
      CompleteDownload = isCompleteDownload
    End Sub

  End Class

  ''' <summary>
  ''' Each dictionary is empty rather than Nothing when its part was not requested or not returned.
  ''' </summary>
  Public Event AppInvIpcReady(appLst As Dictionary(Of Long, String), invLst As Dictionary(Of Long, String),
                              ipcLst As Dictionary(Of Long, IPCValue.ClassificationValue))
  ''' <summary>
  ''' Any of the four texts not requested or not returned arrives as Nothing; updateRtf is False
  ''' only for a complete download.
  ''' </summary>
  Public Event FullTextReady(t As FullTextValue, a As FullTextValue, c As FullTextValue,
                             d As FullTextValue, updateRtf As Boolean)
  Public Event CommentReady(c As CommentValue, updateRtf As Boolean)
  Public Event BiblioReady(b As BiblioValue)
  ''' <summary>
  ''' For an image request this fires even when no image came back, carrying a placeholder picture
  ''' instead.
  ''' </summary>
  Public Event ImageReady(ImgChangeEventValue As ImageChangeValue)
  Public Event FamilyReady(patLst As Dictionary(Of Long, SipPatentMember), updateRtf As Boolean)
  Public Event FullTextLGReady(lgList As Dictionary(Of TextType, List(Of String)), requestedLng As String)

  ''' <summary>
  ''' Raised after every other event from the same complete download, so a listener can treat it as
  ''' the end of that batch.
  ''' </summary>
  Public Event CompleteDownloadReady()

  ''' <summary>
  ''' WithEvents connects this instance's DownloadReady to meDataDownoad_DownloadReady, the single
  ''' entry point for all results.
  ''' </summary>
  Private WithEvents meDataDownoad As New DocDataDownload_Itf

  Public Sub DownloadFullText(docId As Integer, memId As Integer, inLng As String, withLG As Boolean)
    Dim Parameter As DownloadParameter = DownloadParameter.Title Or DownloadParameter.Abstract _
                                         Or DownloadParameter.Claims Or DownloadParameter.Description
    ' For example, with withLG True, CheckForLG later raises FullTextLGReady and hands back the
    ' language passed here.
    If withLG Then Parameter = Parameter Or DownloadParameter.FullTextLG
    meDataDownoad.DownloadAsync(New DownloadDocument(docId, memId, Parameter), inLng, True)
  End Sub

  Public Sub DownloadComment(docId As Integer, memId As Integer)
    Dim Parameter As DownloadParameter = DownloadParameter.Comment
    ' This overload sends no language, unlike DownloadFullText and DownloadComplete.
    meDataDownoad.DownloadAsync(New DownloadDocument(docId, memId, Parameter), True)
  End Sub

  Public Sub DownloadBibAppInvIPCImgCmt(docId As Integer, memId As Integer)
    Dim Parameter As DownloadParameter = (DownloadParameter.Comment Or
                                          DownloadParameter.Image Or
                                          DownloadParameter.IPC Or
                                          DownloadParameter.Biblio Or
                                          DownloadParameter.Inventor Or
                                          DownloadParameter.Applicant)
    meDataDownoad.DownloadAsync(New DownloadDocument(docId, memId, Parameter), True)
  End Sub

  Public Sub DownloadFamDocCmtAddFld(docId As Integer, memId As Integer)
    Dim Parameter As DownloadParameter = (DownloadParameter.Family Or
                                          DownloadParameter.SegmentAssignment Or
                                          DownloadParameter.AddFields Or
                                          DownloadParameter.None)
    meDataDownoad.DownloadAsync(New DownloadDocument(docId, memId, Parameter), True)
  End Sub

  Public Sub DownloadRest(docId As Integer, memId As Integer)
    ' Like DownloadComplete minus full text, image and segment assignment; CompleteDownload stays
    ' False, so the events report updateRtf as True.
    Dim Parameter As DownloadParameter = (DownloadParameter.Comment Or
                                          DownloadParameter.Biblio Or
                                          DownloadParameter.Inventor Or
                                          DownloadParameter.Applicant Or
                                          DownloadParameter.IPC Or
                                          DownloadParameter.Family Or
                                          DownloadParameter.AddFields Or
                                          DownloadParameter.None)
    meDataDownoad.DownloadAsync(New DownloadDocument(docId, memId, Parameter), True)
  End Sub

  Public Sub DownloadImage(docId As Integer, memId As Integer)
    Dim Parameter As DownloadParameter = DownloadParameter.Image
    meDataDownoad.DownloadAsync(New DownloadDocument(docId, memId, Parameter), True)
  End Sub

  Public Sub DownloadComplete(docId As Integer, memId As Integer, inLng As String, bWithImage As Boolean)
    Dim Parameter As DownloadParameter = _
    (DownloadParameter.Family Or DownloadParameter.Abstract Or DownloadParameter.Applicant Or _
    DownloadParameter.Comment Or DownloadParameter.IPC Or DownloadParameter.SegmentAssignment Or _
    DownloadParameter.Inventor Or DownloadParameter.Claims Or DownloadParameter.Description Or _
    DownloadParameter.Title Or DownloadParameter.Biblio Or DownloadParameter.FullTextLG Or _
    DownloadParameter.AddFields Or DownloadParameter.None)
    If bWithImage Then Parameter = Parameter Or DownloadParameter.Image
    ' The extra True marks the request as complete, which switches updateRtf to False and adds
    ' CompleteDownloadReady at the end of parsing.
    Dim dd As New DownloadDocument(docId, memId, Parameter, True)
    meDataDownoad.DownloadAsync(dd, inLng, True)
  End Sub

  Private Sub meDataDownoad_DownloadReady(dd() As VelneZa.DocDataDownload.Document, requestedLng As String) _
  Handles meDataDownoad.DownloadReady
    ' Only the first returned document is parsed; an empty array raises no events at all.
    If dd.Length > 0 Then
      Dim Doc As DownloadDocument = DirectCast(dd(0), DownloadDocument)
      ParseDownload(Doc, requestedLng)
    End If
  End Sub

  ''' <summary>
  ''' The call order fixes the event order: full text, comment, applicant/inventor/IPC, biblio,
  ''' image, family, language variants, then completion.
  ''' </summary>
  Private Sub ParseDownload(d As DownloadDocument, requestedLng As String)
    CheckForFullText(d)
    CheckForComment(d)
    CheckForAppInvIpc(d)
    CheckForBiblio(d)
    CheckForImage(d)
    CheckForFamily(d)
    CheckForLG(d, requestedLng)

    If d.CompleteDownload Then RaiseEvent CompleteDownloadReady()
  End Sub

  Private Sub CheckForLG(doc As DownloadDocument, requestedLng As String)
    Dim checkPar As DownloadParameter = DownloadParameter.FullTextLG
    ' Both tests are needed; a flag that was requested but has no value in Values raises nothing.
    If (doc.Parameter And checkPar) = checkPar And doc.Values.ContainsKey(checkPar) Then
      Dim lgValue As FullTextLGValue = DirectCast(doc.Values(checkPar), FullTextLGValue)
      RaiseEvent FullTextLGReady(lgValue.LgList, requestedLng)
    End If
  End Sub

  Private Sub CheckForFamily(doc As DownloadDocument)
    Dim checkPar As DownloadParameter = DownloadParameter.Family
    If (doc.Parameter And checkPar) = checkPar And doc.Values.ContainsKey(checkPar) Then
      Dim familyValue As FamilyValue = DirectCast(doc.Values(checkPar), FamilyValue)
      ' A complete download reports False here, while a family-only request reports True.
      RaiseEvent FamilyReady(familyValue.List, Not doc.CompleteDownload)
    End If
  End Sub

  Private Sub CheckForImage(doc As DownloadDocument)
    Dim checkPar = DownloadParameter.Image
    'raiseEvent absolutely to avoid an empty space?......
    If (doc.Parameter And checkPar) = checkPar Then
      Dim ImgChangeEventValue As ImageChangeValue
      If doc.Values.ContainsKey(checkPar) Then
        Dim imageValue As ImageValue = DirectCast(doc.Values(checkPar), ImageValue)
        ' The last argument is True for a downloaded image and False for the placeholder built
        ' below.
        ImgChangeEventValue = New ImageChangeValue(imageValue.Image, 0, -1, True)
        RaiseEvent ImageReady(ImgChangeEventValue)
      Else
        ImgChangeEventValue = New ImageChangeValue(My.Resources.EmptyPicture, 0, -1, False)
        RaiseEvent ImageReady(ImgChangeEventValue)
      End If
    End If
  End Sub

  Private Sub CheckForBiblio(doc As DownloadDocument)
    Dim checkPar = DownloadParameter.Biblio
    If (doc.Parameter And checkPar) = checkPar And doc.Values.ContainsKey(checkPar) Then
      Dim biblioValue As BiblioValue = DirectCast(doc.Values(checkPar), BiblioValue)
      RaiseEvent BiblioReady(biblioValue)
    End If
  End Sub

  Private Sub CheckForAppInvIpc(doc As DownloadDocument)
    Dim checkPars() As DownloadParameter = New DownloadParameter() _
                      {DownloadParameter.Applicant, DownloadParameter.Inventor, DownloadParameter.IPC}
    ' These start empty so that a part which did not arrive is still passed as an empty
    ' dictionary.
    Dim appLst As Dictionary(Of Long, String) = New Dictionary(Of Long, String)
    Dim invLst As Dictionary(Of Long, String) = New Dictionary(Of Long, String)
    Dim ipcLst As Dictionary(Of Long, IPCValue.ClassificationValue) = _
        New Dictionary(Of Long, IPCValue.ClassificationValue)

    Dim dataArrived As Boolean = False

    For Each p As DownloadParameter In checkPars
      ' For example, if Applicant and IPC arrive but Inventor does not, the event still fires with
      ' invLst empty.
      If (doc.Parameter And p) = p And doc.Values.ContainsKey(p) Then
        If p = DownloadParameter.Applicant Then
          appLst = (DirectCast(doc.Values(p), AppInvValue)).List
        ElseIf p = DownloadParameter.Inventor Then
          invLst = (DirectCast(doc.Values(p), AppInvValue)).List
        ElseIf p = DownloadParameter.IPC Then
          ipcLst = (DirectCast(doc.Values(p), IPCValue)).List
        End If
        ' One arrived part is enough to raise the combined event once after the loop.
        dataArrived = True
      End If
    Next

    If dataArrived Then RaiseEvent AppInvIpcReady(appLst, invLst, ipcLst)
  End Sub

  Private Sub CheckForComment(doc As DownloadDocument)
    Dim checkPar As DownloadParameter = DownloadParameter.Comment
    ' A requested comment always produces an event; a missing value becomes an empty comment tied
    ' to this DocId.
    If (doc.Parameter And checkPar) = checkPar Then
      If doc.Values.ContainsKey(checkPar) Then
        Dim CommentValue As CommentValue = DirectCast(doc.Values(checkPar), CommentValue)
        RaiseEvent CommentReady(CommentValue, Not doc.CompleteDownload)
      Else
        Dim cv As New CommentValue
        cv.DocId = doc.DocId
        cv.Comment = ""
        RaiseEvent CommentReady(cv, Not doc.CompleteDownload)
      End If
    End If
  End Sub

  Private Sub CheckForFullText(doc As DownloadDocument)

    ' All four text parts are gathered first so that listeners receive them in a single
    ' FullTextReady call.
    Dim checkPars() As DownloadParameter = New DownloadParameter() _
                      {DownloadParameter.Title, DownloadParameter.Abstract,
                       DownloadParameter.Claims, DownloadParameter.Description}
    Dim hasFullText As Boolean = False
    Dim fullTextT As FullTextValue = Nothing
    Dim fullTextA As FullTextValue = Nothing
    Dim fullTextC As FullTextValue = Nothing
    Dim fullTextD As FullTextValue = Nothing
    For Each check In checkPars
      If (doc.Parameter And check) = check And doc.Values.ContainsKey(check) Then
        Dim fulltext As FullTextValue = DirectCast(doc.Values(check), FullTextValue)
        Dim cc As String
        Dim docNr As String
        Dim kindCode As String
        Dim strDocNr As String
        cc = fulltext.OrgCC
        docNr = fulltext.OrgDocNO
        kindCode = fulltext.OrgKD
        strDocNr = (cc & " " & docNr & " " & kindCode).Trim.ToUpper
        ' Each check matches exactly one of these tests, so every text slot is filled from its own
        ' flag or stays Nothing.
        If check = DownloadParameter.Title Then fullTextT = fulltext
        If check = DownloadParameter.Abstract Then fullTextA = fulltext
        If check = DownloadParameter.Claims Then fullTextC = fulltext
        If check = DownloadParameter.Description Then fullTextD = fulltext
        hasFullText = True
      End If
    Next

    ' No event is raised when none of the four texts arrived, even if some were requested.
    If hasFullText Then RaiseEvent FullTextReady(fullTextT, fullTextA, fullTextC, fullTextD, Not doc.CompleteDownload)
  End Sub
End Class
