' Renders the sections of a FullTextInfo as one RTF document and passes it to the view through
' ViewEvent, along with the links collected while building it. Update locks the handler, walks the
' section slots through CreateRTF and AppendRTFSection, then raises RTFChange for txtPatentInfo.
' Some RTF fragments carry their own color tables, namely the family table and the search-word
' markup. ReplaceRTFColor merges these into the shared document before they are inserted. SetDocNo
' separately sends a short document-number RTF for txtDocNo.
Imports VelneZa

Public Class FullTextHandler

  Event ViewEvent(ByVal sender As Object, ByVal v As EventValue, ByVal t As EventType)
  ''' <summary>
  ''' Starts empty so rendering works before SetAddFldList is called; each value adds a sort link
  ''' under the family section.
  ''' </summary>
  Private meAddFldLst As New AdditionalFieldList


  Public Sub SetAddFldList(addFldLst As AdditionalFieldList)
    meAddFldLst = addFldLst
  End Sub

  Public Sub Update(ByVal inFT As FullTextInfo)
    Try
      Dim v As New TextChangeValue("", "txtPatentInfo")
      ' Keeps concurrent Update calls on this handler from building at the same time; the event is
      ' raised only after the lock is released.
      SyncLock Me
        v.Text = CreateRTF(inFT, v.Links)
      End SyncLock

      RaiseEvent ViewEvent(Me, v, EventType.RTFChange)
    Catch ex As Exception
      ' Failures while building or raising are shown in a message box rather than passed to the
      ' caller.
      MsgBox("Error in invoke method FullTextHandler.Update: " & ex.Message, MsgBoxStyle.Critical)
    End Try
  End Sub

  Private Function CreateRTF(ByVal inFT As FullTextInfo, ByVal linkList As Common.Controls.LinkList) As String
    Dim rtfDoc As New Common.Data.RTF.Document

    ' Slots 1 to 6 come in a fixed order; missing ones are skipped, and every slot after the first
    ' gets leading line breaks even if slot 1 was absent.
    For i As Integer = 1 To inFT.Count
      If inFT.Contains(i) Then _
        Call AppendRTFSection(rtfDoc, inFT.GetSection(i), (i > 1), linkList)
    Next

    Return rtfDoc.RTF
  End Function

  Private Sub AppendRTFSection( _
    ByVal rtfDoc As Common.Data.RTF.Document, _
    ByVal ft As FullTextSection, _
    ByVal newLine As Boolean, _
    ByVal linkList As Common.Controls.LinkList _
  )
    ' E.g. a collapsed Claims section in slot 5 yields two line breaks, the Claims caption and
    ' "[+]".
    Dim txt As String
    If newLine Then
      txt = Environment.NewLine & Environment.NewLine & ft.Caption
    Else
      txt = ft.Caption
    End If
    If ft.Expanded Then
      txt &= "[-]"
    Else
      txt &= "[+]"
    End If

    Dim caption As New Common.Data.RTF.Text(txt, True)
    Dim OrgNr As Common.Data.RTF.Text = Nothing
    Dim stx As String = ""

    ' When OrgDocNo equals the localized machine translation text it is shown alone in brackets;
    ' otherwise the localized "of" word precedes the number.
    If ft.OrgDocNo.Equals(LngSelect.ExtendedInterface.MachineTranslation) Then
      stx = "  (" & ft.OrgDocNo & ")"
    Else
      stx = "  (" & LngSelect.ExtendedInterface.Of & " " & ft.OrgDocNo & ")"
    End If

    OrgNr = New Common.Data.RTF.Text(stx)


    'lg only if known (e.g. abstract is loading)
    Dim lang As New Common.Data.RTF.Text("  (" & ft.LG.ToUpper() & ")")

    caption.LineSpace = 300
    OrgNr.LineSpace = 300
    lang.LineSpace = 300

    caption.Color = New Common.Data.RTF.Color(System.Drawing.Color.FromArgb(255, 90, 90, 90))

    ' Title has no caption, and the Comment header is dropped when the active user has no Network.
    ' The link text is trimmed, so it reads like "Claims[+]" without the leading breaks.
    If ft.ShowCaption AndAlso Not (VelneZa.User.Login.ActiveUser.Network Is Nothing And ft.Type = FullTextType.Comment) Then
      rtfDoc.Elements.Add(caption)
      If Not ft.LG.Length = 0 Then rtfDoc.Elements.Add(lang)
      If Not ft.OrgDocNo.Length = 0 Then rtfDoc.Elements.Add(OrgNr)
      linkList.Add(New SectionLink(ft.Type, txt.Trim))
    End If

    If ft.Expanded Then
      If ft.Type = FullTextType.Family Then
        ' The family text is RTF with placeholder tags; its own colors are remapped into rtfDoc
        ' first, then blue and gray are ensured so the placeholders can point at them.
        Dim markedText As String = ft.Text

        ReplaceRTFColor(markedText, rtfDoc)

        Dim BlueIndex As Integer = rtfDoc.ColorTable.GetColorIndex(Color.Blue)
        Dim GrayIndex As Integer = rtfDoc.ColorTable.GetColorIndex(Color.Gray)

        ' -1 means the color is not in the table yet, so it is added and looked up again.
        If BlueIndex = -1 Then
          rtfDoc.ColorTable.Add(Common.Data.RTF.Color.Blue)
          BlueIndex = rtfDoc.ColorTable.GetColorIndex(Color.Blue)
        End If

        If GrayIndex = -1 Then
          rtfDoc.ColorTable.Add(New Common.Data.RTF.Color(Color.Gray))
          GrayIndex = rtfDoc.ColorTable.GetColorIndex(Color.Gray)
        End If

        ' E.g. with blue at index 3, \##clrB1## becomes \cf3 and \##clrB0## becomes \cf0, the
        ' default color.
        markedText = markedText.Replace("\##clrB1##", "\cf" & BlueIndex.ToString).Replace("\##clrB0##", "\cf0")
        markedText = markedText.Replace("\##clrGRAY1##", "\cf" & GrayIndex.ToString).Replace("\##clrGRAY0##", "\cf0")

        ' The fragment's own colortbl group is dropped because its indexes no longer match after
        ' remapping.
        Common.Data.RTF.Parser.RemoveBlock(markedText, "colortbl")

        rtfDoc.Elements.Add(New Common.Data.RTF.Text(Environment.NewLine))
        rtfDoc.Elements.Add(New Common.Data.RTF.RTFSource(markedText))

        linkList.Add(New SortLink(Column.Doc, "Document:"))
        linkList.Add(New SortLink(Column.AppNo, "App No:"))
        linkList.Add(New SortLink(Column.LS, "LS:", "Legal Status"))
        linkList.Add(New SortLink(Column.Pub, "Published:"))
        linkList.Add(New SortLink(Column.Filed, "Filed:"))

        For Each addFld As AdditionalField In meAddFldLst.Values
          linkList.Add(New AddFieldSortLink(addFld.Id, addFld.Name & ":"))
        Next

      Else

        ' Search-word marking depends on a server option, and gray placeholder text is never
        ' marked; it takes the plain branch.
        Dim g1Active As Boolean = MeGlob.Glob1.ServerOptions.ValBool("DownAreaMarkSrchWords")
        If g1Active And Not ft.MakeGray Then
          Dim markedText As String = MarkSearchWords(ft.Text)
          ReplaceRTFColor(markedText, rtfDoc)

          If ft.Bold Then
            ' Order matters: \b0 becomes \b before \par} becomes \b0}, so bold runs through the
            ' whole fragment and ends only at its closing brace, in place of the final paragraph
            ' mark.
            markedText = markedText.Replace("\fs18", "\fs18\b").Replace("\b0", "\b").Replace("\par}", "\b0}")
          Else
            markedText = markedText.Replace("\par}", "}")
          End If

          Common.Data.RTF.Parser.RemoveBlock(markedText, "colortbl")

          rtfDoc.Elements.Add(New Common.Data.RTF.Text(Environment.NewLine))
          rtfDoc.Elements.Add(New Common.Data.RTF.RTFSource(markedText))
        Else
          ' CRLF is replaced first so a Windows line break becomes one \par, not two.
          Dim markedText As String = ft.Text.Replace(vbCrLf, "\par ").Replace(vbLf & vbCr, "\par ").Replace(vbLf, "\par ").Replace(vbCr, "\par ")

          Dim fullText As Common.Data.RTF.Text
          If ft.ShowCaption Then
            fullText = New Common.Data.RTF.Text(Environment.NewLine & markedText, ft.Bold)
          Else
            fullText = New Common.Data.RTF.Text(markedText, ft.Bold)
          End If

          fullText.LineSpace = 300
          If ft.MakeGray Then fullText.Color = New Common.Data.RTF.Color(Color.Gray)
          rtfDoc.Elements.Add(fullText)
        End If
      End If
    End If

    If ft.Type = FullTextType.Description Then
      rtfDoc.Elements.Add(New Common.Data.RTF.Text(Environment.NewLine))
    End If

  End Sub

  ''' <summary>
  ''' Remaps \cf and \highlight indexes of an RTF fragment to the indexes of the same colors in
  ''' rtfDoc, adding missing colors. A temporary \cf#n# form stops remaps from chaining: mapping 1
  ''' to 3 and 3 to 5 directly would turn \cf1 into \cf5.
  ''' </summary>
  Private Sub ReplaceRTFColor(ByRef inText As String, ByVal rtfDoc As Common.Data.RTF.Document)
    Dim doctable As Common.Data.RTF.ColorTable = Common.Data.RTF.Parser.GetColorTable(inText)

    Dim colorList As New Common.Collections.SortedListOf(Of Common.Data.RTF.Color)(
      doctable.Values.ToArray, "Index", Common.Collections.SortedListOf.AttributeType.field
    )

    ' Higher indexes go first, so replacing \cf1 cannot cut into \cf12, which is already \cf#12#
    ' by then.
    Dim col = colorList.Last

    While col IsNot Nothing
      Dim ColorTagOld As String = "\cf" & col.Index.ToString
      Dim ColorTagNew As String = "\cf#" & col.Index.ToString & "#"
      Dim hiColorTagOld As String = "\highlight" & col.Index.ToString
      Dim hiColorTagNew As String = "\highlight#" & col.Index.ToString & "#"

      inText = inText.Replace(ColorTagOld, ColorTagNew).Replace(hiColorTagOld, hiColorTagNew)
      col = colorList.Previous
    End While

    col = colorList.Last
    While col IsNot Nothing
      If Not rtfDoc.ColorTable.ContainsKey(col.ColorObject) Then rtfDoc.ColorTable.Add(New Common.Data.RTF.Color(col.ColorObject))
      Dim newId As Integer = rtfDoc.ColorTable.GetColorIndex(col.ColorObject)
      Dim ColorTagOld As String = "\cf#" & col.Index.ToString & "#"
      Dim ColorTagNew As String = "\cf" & newId.ToString
      Dim hiColorTagOld As String = "\highlight#" & col.Index.ToString & "#"
      Dim hiColorTagNew As String = "\highlight" & newId.ToString

      inText = inText.Replace(ColorTagOld, ColorTagNew).Replace(hiColorTagOld, hiColorTagNew)
      col = colorList.Previous
    End While
  End Sub

  ''' <summary>
  ''' Loads the text into the highlighter, clears earlier results and requests a new search, then
  ''' returns its RTF with search words marked.
  ''' </summary>
  Private Function MarkSearchWords(ByRef inText As String) As String
    Dim Mark As String = ""
    Dim searchedText As New SIP.TextHighlighting.SearchFormattedTextWS

    If searchedText IsNot Nothing Then
      searchedText.Text = inText
      searchedText.ClearResults(True)
      searchedText.NeedResearch = True

      Mark = searchedText.GetRtf()
    End If

    If Mark.Length = 0 Then Mark = ""

    Return Mark
  End Function


  ''' <summary>
  ''' Sends the full document number in blue for txtDocNo, with a link from DocId to that number.
  ''' </summary>
  Public Sub SetDocNo(ByVal d As DocNoValue)

    Dim rtfDoc As New Common.Data.RTF.Document

    Dim txtDocNo As New Common.Data.RTF.Text(d.FullDocNo, Common.Data.RTF.Color.Blue)
    Dim txtBrStart As New Common.Data.RTF.Text("   (" & LngSelect.ExtendedInterface.PatentStatus & ": ")
    Dim lsText As New Common.Data.RTF.Text(d.LsText, New Common.Data.RTF.Color(d.LsColor), True)
    Dim txtBrEnd As New Common.Data.RTF.Text(")")

    rtfDoc.Elements.Add(txtDocNo)

    Dim v As New TextChangeValue(rtfDoc.RTF, "txtDocNo")
    v.AddLink(d.DocId, d.FullDocNo)

    RaiseEvent ViewEvent(Me, v, EventType.RTFChange)
  End Sub


End Class
