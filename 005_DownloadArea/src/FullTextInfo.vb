''' <summary>
''' Holds one FullTextSection per FullTextType and decides what text each section shows. SetText
''' stores incoming text but substitutes a localized gray placeholder for blank input. A blank
''' update never overwrites real text. GetSection maps the fixed slot numbers 1 to Count onto types,
''' which is how the handler walks the sections in display order.
''' </summary>
Public Class FullTextInfo
  Private TextList As New Dictionary(Of FullTextType, FullTextSection)

  Public Sub SetText(ByVal inText As String, ByVal t As FullTextType)
    If inText Is Nothing Then inText = ""
    SetText(inText, "", t)
  End Sub

  ''' <summary>
  ''' Expects non-null text; the two-argument overload turns Nothing into an empty string first.
  ''' </summary>
  Public Sub SetText(ByVal inText As String, ByVal orgDocNo As String, ByVal t As FullTextType)

    Dim len As Integer = inText.Trim.Length
    Dim newText As String = ""
    Dim makeGray As Boolean = False
    If len = 0 Then makeGray = True

    ' Comment gets "kein " or "no " before the corporate abstract caption, depending on the
    ' selected language; other types get the not-available text.
    If t = FullTextType.Comment Then
      newText = IIf(LngSelect.LocalisationDb.SelectedLng.ToUpper = "DE", "kein ", "no ").ToString & _
        LngSelect.ExtendedInterface.CorporateAbstract
    Else
      newText = LngSelect.ExtendedInterface.NotAvailable
    End If

    If TextList.ContainsKey(t) Then
      ' A blank update replaces only empty or "Loading . . ." text; e.g. a section already holding
      ' claims keeps them when a later call brings an empty string.
      If len > 0 Then
        TextList(t).Text = inText
        TextList(t).OrgDocNo = orgDocNo
        TextList(t).MakeGray = makeGray
      ElseIf ( _
        TextList(t).Text.Trim.Length = 0 Or _
        TextList(t).Text.Equals("Loading . . .") _
      ) Then
        TextList(t).Text = newText
        TextList(t).OrgDocNo = ""
        TextList(t).MakeGray = makeGray
      End If
    Else
      If len = 0 Then 'Abstract etc 
        inText = newText
        orgDocNo = ""
      End If
      TextList.Add(t, New FullTextSection(inText, orgDocNo, t, makeGray))
    End If
  End Sub

  Public Function GetText(ByVal t As FullTextType) As String
    If TextList.ContainsKey(t) Then Return TextList(t).Text
    Return ""
  End Function

  Public Sub SetLG(ByVal lg As String, ByVal t As FullTextType)
    ' Creates an empty, non-gray section if needed so LG can arrive before the text; a later blank
    ' SetText still sets the placeholder because that text is empty.
    If Not TextList.ContainsKey(t) Then TextList.Add(t, New FullTextSection("", "", t, False))
    TextList(t).LG = lg
  End Sub

  Public Function GetLG(ByVal t As FullTextType) As String
    If TextList.ContainsKey(t) Then Return TextList(t).LG
    Return ""
  End Function

  Public Sub SwitchExpanded(ByVal t As FullTextType)
    If TextList.ContainsKey(t) Then Call SetExpanded(t, Not TextList(t).Expanded)
  End Sub

  Public Sub SetExpanded(ByVal t As FullTextType, ByVal isExpanded As Boolean)
    If TextList.ContainsKey(t) Then TextList(t).Expanded = isExpanded
  End Sub

  Public Function GetExpanded(ByVal t As FullTextType) As Boolean
    If TextList.ContainsKey(t) Then Return TextList(t).Expanded
    Return False
  End Function

  ''' <summary>
  ''' Only the text is blanked; LG, OrgDocNo, MakeGray and Expanded stay, and the family text is
  ''' kept when excludeFamText is set.
  ''' </summary>
  Public Sub ClearFullText(ByVal excludeFamText As Boolean)
    For Each val As FullTextSection In TextList.Values
      If Not (excludeFamText And val.Type = FullTextType.Family) Then
        val.Text = ""
      End If
    Next
  End Sub


  ''' <summary>
  ''' Matches the six slots GetSection maps; any other index looks up FullTextType.None.
  ''' </summary>
  Public ReadOnly Property Count() As Integer
    Get
      Return 6
    End Get
  End Property

  Public Function Contains(ByVal idx As Integer) As Boolean
    Return GetSection(idx) IsNot Nothing
  End Function

  Public Function GetSection(ByVal idx As Integer) As FullTextSection
    Dim t As FullTextType = FullTextType.None
    If idx = 1 Then
      t = FullTextType.Title
    ElseIf idx = 2 Then
      t = FullTextType.Family
    ElseIf idx = 3 Then
      t = FullTextType.Comment
    ElseIf idx = 4 Then
      t = FullTextType.Abstract
    ElseIf idx = 5 Then
      t = FullTextType.Claims
    ElseIf idx = 6 Then
      t = FullTextType.Description
    End If

    If TextList.ContainsKey(t) Then
      Return TextList(t)
    End If

    Return Nothing
  End Function
End Class
