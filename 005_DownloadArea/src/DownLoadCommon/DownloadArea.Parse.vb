' Turns free-text search input into structured search XML by driving the shared xmlSrch builder.
' CreateSrchXml_AppInv_24Reintroduced is the main path: it resets usingNot, collapses line breaks
' and runs of spaces, then hands the text to CrtSrch_Reintroduced. CrtSrch_Reintroduced validates
' the query, splits it into tokens with GetStr and emits columns, operators, brackets,
' near-functions and values in query order. Callers then read the result through GetSource, Source
' or ToString. The isAss and dblQoute fields change how characters are stripped and record whether
' quotes are balanced.
Imports LngSelect

Namespace DownLoadCommon
Public Class Parse
  ''' <summary>
  ''' Set to True when a "not" operator is emitted. It is reset only at the start of
  ''' CreateSrchXml_AppInv_24Reintroduced, so it describes the most recent query built that way.
  ''' </summary>
  Public usingNot As Boolean
  ''' <summary>
  ''' All public methods write into or read from this one builder, so successive calls add to the
  ''' same XML.
  ''' </summary>
  Public xmlSrch As New xmlSearch
  Dim stpWrdMsgDone As Boolean
  Public isAss As Boolean										' if search is an assignee search
  ''' <summary>
  ''' Written by FindQoute: True when the text holds an even number of double quotes (zero
  ''' included), False when one quote is left unpaired.
  ''' </summary>
  Dim dblQoute As Boolean
  Enum SearchType
    srchBool = 1
    srchEasy = 2
  End Enum

  Public Sub CreateXmlEty(ByVal etyNme As String)
    ' The entity name is lowercased before the root entry is created, so "Patent" and "patent"
    ' give the same root.
    etyNme = LCase$(etyNme)
    xmlSrch.CreateRootEntry(etyNme)
  End Sub

  Public Sub CreateAssInvXml(ByVal txt As String, ByVal colName As String)
    ' Writes the whole text as one value at position 1 inside its own column, with no tokenising,
    ' operator handling or stop-word check.
    xmlSrch.AddCol(colName, 0, xmlSearch.compareType.xsDefault)
    xmlSrch.AddVal(txt, 1, xmlSearch.compareType.xsDefault)
    xmlSrch.CloseCol()
  End Sub

  Private Function RemoveSpecChar(ByVal txt As String) As String
    ' Each listed character becomes a space, so it splits a token instead of joining its
    ' neighbours, e.g. "a.b" becomes "a b".
    txt = Replace(txt, ",", " ")
    txt = Replace(txt, "!", " ")
    ' In an assignee search "§", "&" and "+" are kept, because they can be part of a name such as
    ' "A&B".
    If Not isAss Then
      txt = Replace(txt, "§", " ")
    End If
    txt = Replace(txt, "$", " ")
    If Not isAss Then txt = Replace(txt, "&", " ")
    txt = Replace(txt, "#", " ")
    txt = Replace(txt, "%", " ")
    txt = Replace(txt, "/", " ")
    txt = Replace(txt, "=", " ")
    txt = Replace(txt, "'", " ")
    txt = Replace(txt, "<", " ")
    txt = Replace(txt, ">", " ")
    txt = Replace(txt, "|", " ")
    txt = Replace(txt, ";", " ")
    txt = Replace(txt, ".", " ")
    txt = Replace(txt, ":", " ")
    txt = Replace(txt, "_", " ")
    If Not isAss Then txt = Replace(txt, "+", " ")
    Return txt
  End Function

  Public Function GetSource() As String
    Return xmlSrch.GetSource
  End Function

  Public Sub SetSource(ByVal xmlSrc As String)
    xmlSrch.SetSource((xmlSrc))
  End Sub

  Private Function ReplaceWildcard(ByRef txt As String) As String
    ' Punctuation is removed first, because RemoveSpecChar also turns "_" into a space; doing it
    ' the other way round would wipe out the "_" made from "?".
    txt = RemoveSpecChar(txt)
    txt = Replace(txt, "?", "_")
    Return txt
  End Function

  Private Function FindQoute(ByVal txt As String, ByVal qoute As String) As Boolean
    Dim cnt As Integer

    ' Works by pairing quotes: it finds a quote and its partner, then recurses on the text after
    ' the partner. E.g. "\"a\" \"b" pairs the first two, then the recursion finds a lone third
    ' quote and sets False. The recursive return value is ignored, so the final answer is carried
    ' in dblQoute.
    dblQoute = True
    cnt = InStr(txt, qoute)
    If cnt = 0 Then
      dblQoute = True
      Return False
    Else
      cnt = InStr(cnt + 1, txt, qoute)
      If cnt = 0 Then
        dblQoute = False
      Else
        FindQoute(Mid(txt, cnt + 1), qoute)
      End If
    End If
    Return dblQoute
  End Function

  Public ReadOnly Property Source() As String
    Get
      Return GetSource()
    End Get
  End Property

  Public Overrides Function ToString() As String
    Return GetSource()
  End Function

  Public Function GetFirstFieldXml() As String
    Return xmlSrch.GetFirstFieldXml()
  End Function

  Public Sub CreateSrchXml_AppInv_24Reintroduced(ByVal txt As String, ByVal colName As String, ByVal srchType As SearchType, Optional ByVal cmpType As xmlSearch.compareType = xmlSearch.compareType.xsDefault, Optional ByVal ignoreStopWrd As Boolean = False)
    Dim wrkTxt As String

    ' Resets the flag so a "not" from an earlier query does not carry over.
    usingNot = False
    wrkTxt = preparseSrch_Reintroduced(txt)

    CrtSrch_Reintroduced(wrkTxt, colName, cmpType, ignoreStopWrd)
  End Sub

  Private Function preparseSrch_Reintroduced(ByVal txt As String) As String
    Dim wrkTxt As String

    wrkTxt = txt

    wrkTxt = Replace(wrkTxt, vbCrLf, " ")
    wrkTxt = Replace(wrkTxt, vbCr, " ")
    wrkTxt = Replace(wrkTxt, vbLf, " ")

    ' Replace only halves each run of spaces per pass, so it loops until no double space is left;
    ' "a    b" needs two passes.
    Do While InStr(1, wrkTxt, "  ") > 0
      wrkTxt = Replace(wrkTxt, "  ", " ")
    Loop

    wrkTxt = Trim(wrkTxt)

    Return wrkTxt
  End Function

  Private Sub CrtSrch_Reintroduced(ByVal txt As String, ByVal colName As String, Optional ByVal cmpType As xmlSearch.compareType = xmlSearch.compareType.xsDefault, Optional ByVal ignoreStopWrd As Boolean = False)
    Dim isInFct As Boolean			' tells if we are in a function 
    Dim nbrBrk As Long					' nbr of brackets in function 
    Dim itPos As Integer				' points to the word 
    Dim newItm As String			' temp string containing the word 
    Dim nbrWrd As Long					' nbr of words in search 
    Dim stpWrd As Boolean
    Dim cols As New Collection
    Dim newln As String = vbCrLf
    Dim ln As String = vbLf

    ' With no explicit comparison, values are compared with xsLike.
    If cmpType = xmlSearch.compareType.xsDefault Then
      cmpType = xmlSearch.compareType.xsLike
    End If

    ' create and add the search fields 

    Dim cnd As String
    cnd = LCase$(txt)

    Dim andStr As String = String.Format(" {0}", "and")
    Dim orStr As String = String.Format(" {0}", "or")
    Dim notStr As String = String.Format(" {0}", "not")

    ' A query ending in an operator is rejected, e.g. "motor and" ends with " and". The leading
    ' space stops words such as "band" from matching.
    If Right$(cnd, 4) = andStr Or Right$(cnd, 3) = orStr Or Right$(cnd, 4) = notStr Then
      Throw New Exception(LngSelect.LocalisationDb.GetLng(1798))
    End If

    FindQoute(txt, Chr(34))
    If Not dblQoute Then
      Throw New Exception(LngSelect.LocalisationDb.GetLng(1799))
    End If

    ' If the query has any explicit "and", "or" or "not", appTmp becomes False and no implicit
    ' operators are added. Otherwise every word after the first gets an implicit "and": "motor
    ' pump" becomes motor and pump.
    Dim appTmp As Boolean = True
    Dim tmpPos As Integer = 1
    Do While tmpPos <= Len(cnd)
      Dim tmpStr As String = GetStr(cnd, tmpPos)
      If tmpStr = "and" Or tmpStr = "or" Or tmpStr = "not" Then
        appTmp = False
      End If
    Loop

    txt = Replace(txt, newln, " ")
    txt = Replace(txt, ln, " ")
    txt = LCase$(txt)

    nbrWrd = 0
    itPos = 1

    xmlSrch.AddCol(colName, 0, xmlSearch.compareType.xsDefault)
    Do While itPos <= Len(txt)
      stpWrd = False
      newItm = GetStr(txt, itPos)
      newItm = Replace(newItm, "'", "''")
      ' The comma is exempt because RemoveSpecChar would turn it into a space, and then it could
      ' no longer match the "," operator case below.
      If newItm <> "," Then newItm = ReplaceWildcard(newItm)
      If newItm IsNot Nothing Then
        ' An operator cannot be the first token, e.g. "or motor" throws.
        If nbrWrd = 0 And (newItm = "and" Or newItm = "or" Or newItm = "not") Then
          Throw New Exception(LngSelect.LocalisationDb.GetLng(1800))
        End If

        If nbrWrd <> 0 And appTmp Then
          xmlSrch.AddOp("and", itPos)
        End If

        nbrWrd = nbrWrd + 1
        Select Case newItm
          ' nbrBrk counts only brackets opened after "near". When the count returns to zero on
          ' ")", the function is closed: "near ( a b )" opens at "(" and closes at ")".
          Case "("					' we found a function 
            If isInFct Then
              nbrBrk = nbrBrk + 1
            End If
            xmlSrch.AddBrk(itPos, "")
          Case ")"					' end of function 
            stpWrd = True
            ' we are at the end of a function 
            ' handle the brackets 
            xmlSrch.CloseBrk()

            If isInFct Then
              nbrBrk = nbrBrk - 1
              If nbrBrk = 0 Then
                xmlSrch.CloseFct()
                isInFct = False
              End If
            End If
          Case "and", "not", "or", ","
            If newItm = "not" Then usingNot = True
            xmlSrch.AddOp(newItm, itPos)
          Case "near"
            isInFct = True
            xmlSrch.AddFct(newItm, itPos)
          Case Else
            stpWrd = True
            ' Rejects two-character tokens with a "*", e.g. "a*", and shows the token in the
            ' message.
            If Len(newItm) = 2 And InStr(newItm, "*") >= 1 Then
              Throw New Exception(LngSelect.LocalisationDb.GetLng(379) & " " & vbCr + vbLf + "> " & newItm & " <")
            End If
            ' Stop words are rejected unless the caller passes ignoreStopWrd or the word sits
            ' inside a near function. The text is already lowercased, which the list lookup needs.
            If Not ignoreStopWrd And StoppWordList.IsStpWrd(newItm) And Not isInFct Then
              Throw New Exception(LngSelect.LocalisationDb.GetLng(381) & newItm & LngSelect.LocalisationDb.GetLng(382))
            End If
            xmlSrch.AddVal(newItm, itPos, cmpType)
        End Select
      End If
    Loop

    xmlSrch.CloseCol()

    ' stpWrd is reset for each token, so after the loop it shows whether the last token was a
    ' value or ")". A query that ends in "(" or "," is rejected here.
    If Not stpWrd Then
      Throw New Exception(LngSelect.LocalisationDb.GetLng(383) & " " & LngSelect.LocalisationDb.GetLng(384))
    End If
  End Sub

  Private Function GetStr(ByVal cond As String, ByRef pos As Integer) As String
    Dim cnt As Integer
    Dim temp As String = ""

    ' Leading spaces are skipped, and pos is advanced past them because it is passed ByRef.
    While Mid(cond, pos, 1) = " "
      pos = pos + 1
    End While

    ' A quoted phrase comes back as one token without its quotes, and pos moves past the closing
    ' quote, e.g. "\"disc brake\" x" gives disc brake.
    If Mid(cond, pos, 1) = Chr(34) Then
      cnt = InStr(pos + 1, cond, Chr(34))
      If cnt = 0 Then
        cnt = Len(cond)
      End If
      temp = Mid(cond, pos + 1, cnt - pos - 1)
      pos = cnt + 1
      Return temp
    Else
      For cnt = pos To Len(cond)
        Dim newChar As String = Mid(cond, cnt, 1)
        If newChar = " " Then
          temp = Mid(cond, pos, cnt - pos)
          temp = Trim(temp)
          pos = cnt + 1
          Return temp
        ElseIf newChar = "(" OrElse newChar = ")" OrElse newChar = "," Then
          If cnt = pos Then
            temp = Mid(cond, pos, 1)
            pos = cnt + 1
          Else
            temp = Mid(cond, pos, cnt - pos)
            pos = cnt
          End If
          temp = Trim(temp)
          Return temp
        End If
      Next cnt

      temp = Trim(temp)
      ' With no delimiter before the end, the rest of the string is the token and pos moves past
      ' the end, which ends the caller's loop.
      temp = Mid(cond, pos)
      pos = cnt + 1
      Return temp
    End If
  End Function

End Class
End Namespace
