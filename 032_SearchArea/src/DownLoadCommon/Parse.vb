' Turns a free-text search expression into structured search XML held in the xmlSrch field, and
' returns that XML through GetSource, Source and ToString. CreateSrchXml is the main path. It
' clears usingNot and flattens line breaks and repeated spaces. It then splits the text into
' tokens with GetStr and hands each token to xmlSrch as a value, operator, bracket or
' near-function, throwing localized exceptions on malformed input. The isAss flag keeps §, & and +
' inside terms. CreateXmlEty and CreateAssInvXml write a root entry or a single column directly
' without parsing, and SetSource loads existing XML instead.
Option Explicit On
Option Strict On

Imports BaseDataClass.BaseData
Imports LngSelect

Namespace DownLoadCommon
Public Class Parse

    ''' <summary>
    ''' Set True when the expression contained a "not" operator, and reset at the start of each
    ''' CreateSrchXml call, so callers can inspect it afterwards.
    ''' </summary>
    Public usingNot As Boolean
    Public xmlSrch As New xmlSearch

    Private stpWrdMsgDone As Boolean
    ''' <summary>
    ''' When True, RemoveSpecChar leaves §, &amp; and + inside terms instead of turning them into
    ''' spaces.
    ''' </summary>
    Public isAss As Boolean
    ''' <summary>
    ''' Result slot written by FindQoute; CrtSrch reads this field, not FindQoute's return value.
    ''' </summary>
    Private dblQoute As Boolean

    Public Sub CreateXmlEty(ByVal etyNme As String)
        ' The entity name is lower-cased first, so names differing only in case create the same
        ' root entry.
        etyNme = LCase(etyNme)
        xmlSrch.CreateRootEntry(etyNme)
    End Sub

    ''' <summary>
    ''' Adds one column holding txt as a single value with default comparison, skipping tokenizing,
    ''' stop-word checks and special-character removal.
    ''' </summary>
    Public Sub CreateAssInvXml(ByVal txt As String, ByVal colName As String)
        xmlSrch.AddCol(colName, 0, xmlSearch.compareType.xsDefault)
        xmlSrch.AddVal(txt, 1, xmlSearch.compareType.xsDefault)
        xmlSrch.CloseCol()
    End Sub


    ''' <summary>
    ''' Each listed punctuation character becomes a space, so "a.b" turns into "a b" inside one
    ''' value.
    ''' </summary>
    Private Function RemoveSpecChar(ByVal txt As String) As String

        txt = Replace(txt, ",", " ")
        txt = Replace(txt, "!", " ")

        If Not isAss Then
            txt = Replace(txt, "§", " ")
        End If

        txt = Replace(txt, "$", " ")

        If Not isAss Then
            txt = Replace(txt, "&", " ")
        End If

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

        If Not isAss Then
            txt = Replace(txt, "+", " ")
        End If

        Return txt
    End Function

    Public Function GetSource() As String
        Return xmlSrch.GetSource
    End Function

    Public Sub SetSource(ByVal xmlSrc As String)
        xmlSrch.SetSource(xmlSrc)
    End Sub

    Private Function ReplaceWildcard(ByRef txt As String) As String
        ' The order matters: literal underscores become spaces first, then each ? becomes _. So
        ' "te?t_x" yields "te_t x", and only wildcard positions keep an underscore. txt is ByRef,
        ' so the caller's variable changes too.
        txt = RemoveSpecChar(txt)
        txt = Replace(txt, "?", "_")

        Return txt
    End Function

    ''' <summary>
    ''' Checks that quote characters come in pairs. It finds the first pair and recurses on the text
    ''' after it, and the deepest call decides dblQoute. Example: "a" "b has a pair, then the
    ''' recursion on  "b finds a lone quote, so dblQoute ends False. Text with no quotes, or only
    ''' complete pairs, leaves it True.
    ''' </summary>
    Private Function FindQoute(ByVal txt As String, ByVal qoute As String) As Boolean
        dblQoute = True
        Dim pos1, pos2 As Integer
        pos1 = InStr(txt, qoute)

        If pos1 = 0 Then
            dblQoute = True 'If there is no qoutes
            Return False
        End If

        pos2 = InStr(pos1 + 1, txt, qoute)
        If pos2 = 0 Then
            dblQoute = False
            Return False
        End If
        ' The recursive call's return value is discarded; its outcome reaches the caller through
        ' dblQoute.
        FindQoute(Mid(txt, pos2 + 1), qoute)

        Return dblQoute
    End Function

#Region " Standard code "
    Public ReadOnly Property Source() As String
        Get
            Return GetSource()
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return GetSource()
    End Function
#End Region

    Public Function GetFirstFieldXml() As String
        Return xmlSrch.GetFirstFieldXml
    End Function


    Public Enum SearchType
        srchBool = 1
        srchEasy = 2
    End Enum


    Public Sub CreateSrchXml(ByVal txt As String, _
                                    ByVal colName As String, _
                                    ByVal srchType As Parse.SearchType, _
                                    Optional ByVal cmpType As xmlSearch.compareType = xmlSearch.compareType.xsDefault, _
                                    Optional ByVal ignoreStopWrd As Boolean = False)

        usingNot = False
        txt = preparseSrch_Reintroduced(txt)
        CrtSrch_Reintroduced(txt, colName, cmpType, ignoreStopWrd)

    End Sub


    '===================================================================================='
    Private Function preparseSrch_Reintroduced(ByVal txt As String) As String
        Dim strTexten As String

        strTexten = txt
        strTexten = Replace(strTexten, Microsoft.VisualBasic.vbCrLf, " ")
        strTexten = Replace(strTexten, Microsoft.VisualBasic.vbCr, " ")
        strTexten = Replace(strTexten, Microsoft.VisualBasic.vbLf, " ")


        ' Repeats until no double space remains, because one Replace pass turns three spaces into
        ' two. Trimming afterwards means GetStr never meets leading or trailing blanks.
        While InStr(1, strTexten, "  ") > 0
            strTexten = Replace(strTexten, "  ", " ")
        End While

        strTexten = Trim$(strTexten)

        Return strTexten
    End Function

    '===================================================================================='
    Private Sub CrtSrch_Reintroduced(ByVal txt As String, _
         ByVal colName As String, _
         Optional ByVal cmpType As xmlSearch.compareType = xmlSearch.compareType.xsDefault, _
         Optional ByVal ignoreStopWrd As Boolean = False)

        Dim inbrack As Boolean
        Dim bracCnt As Long
        Dim firstVal As Boolean



        Dim txtNew As New Collection
        Dim crLf As String = Microsoft.VisualBasic.vbCrLf
        Dim vbLf As String = Microsoft.VisualBasic.vbLf


        ' A zero comparison type is treated as xsLike, so terms match by pattern unless the caller
        ' passes another non-zero type.
        If cmpType = 0 Then
            cmpType = xmlSearch.compareType.xsLike
        End If

        Dim paramAnd As String = " " & "and"
        Dim paramOr As String = " " & "or"
        Dim paramNot As String = " " & "not"
        Dim lwrCase As String = LCase(txt)


        ' Rejects expressions ending in a dangling operator, e.g. "cat and". Each suffix includes
        ' the leading space (4 chars for and/not, 3 for or), so a word such as "band" does not
        ' match.
        If Microsoft.VisualBasic.Right(lwrCase, 4) = paramAnd _
        Or Microsoft.VisualBasic.Right(lwrCase, 3) = paramOr _
        Or Microsoft.VisualBasic.Right(lwrCase, 4) = paramNot Then
            Throw New System.Exception(LocalisationDb.GetLng(1798))
        End If

        FindQoute(txt, """")
        If dblQoute = False Then
            Throw New System.Exception(LocalisationDb.GetLng(1799))
        End If

        ' Pre-scan: any explicit and/or/not token turns bondOk False, and then no implicit "and"
        ' is inserted. Otherwise each token after the first gets an "and" before it, so "cat dog"
        ' becomes cat and dog.
        Dim bondOk As Boolean = True
        Dim tmpSrchCriteria As String
        Dim srchPos As Integer = 1
        While srchPos <= Len(lwrCase)
            tmpSrchCriteria = GetStr(lwrCase, srchPos)
            If tmpSrchCriteria = "and" Or tmpSrchCriteria = "or" Or tmpSrchCriteria = "not" Then bondOk = False
        End While

        txt = Replace(txt, crLf, " ")
        txt = Replace(txt, vbLf, " ")

        txt = LCase(txt)
        Dim curPos As Long = 0
        Dim pos As Integer = 1
        Dim val As String
        xmlSrch.AddCol(colName, 0, xmlSearch.compareType.xsDefault)

        Dim brackWasClosed As Boolean

        While pos <= Len(txt)
            ' Reset for each token, so after the loop it reflects only the last one. It is True
            ' only for a term or a closing bracket.
            brackWasClosed = False
            val = GetStr(txt, pos)
            val = Replace(val, "'", "''")
            ' Commas are kept as tokens because RemoveSpecChar would turn them into spaces.
            If val <> "," Then val = ReplaceWildcard(val)

            If val Is Nothing Then Continue While
            ' curPos counts tokens already processed, so an operator as the very first token is
            ' refused.
            If curPos = 0 And (val = "and" Or val = "or" Or val = "not") Then
                Throw New System.Exception(LocalisationDb.GetLng(1800))
            End If
            If curPos <> 0 And bondOk = True Then  'add bond between 2 terms
                xmlSrch.AddOp("and", pos)
            End If
            curPos = curPos + 1

            Select Case val
                Case "("
                    ' bracCnt counts only inside a near function, to find the bracket that closes
                    ' it. Example: near (a (b) c) counts 1, 2, back to 1, then 0, and the final )
                    ' calls CloseFct.
                    If inbrack Then
                        bracCnt += 1
                    End If
                    xmlSrch.AddBrk(pos, "")
                    Continue While
                Case ")"
                    brackWasClosed = True
                    xmlSrch.CloseBrk()
                    If inbrack = True Then
                        bracCnt -= 1
                        If bracCnt = 0 Then
                            xmlSrch.CloseFct()
                            inbrack = False
                        End If
                    End If
                    Continue While
                Case "and", "not", "or", ","
                    If val = "not" Then usingNot = True
                    xmlSrch.AddOp(val, pos)
                    Continue While
                Case "near"
                    inbrack = True
                    xmlSrch.AddFct(val, pos)
                    Continue While

                Case Else
                    brackWasClosed = True
                    ' Rejects two-character terms containing a star, such as "a*".
                    If Len(val) = 2 And InStr(val, "*") >= 1 Then
                        Throw New System.Exception(LocalisationDb.GetLng(379) & " " & ControlChars.CrLf & "> " & val & " <")
                    End If
                    ' Stop words are refused unless the caller set ignoreStopWrd or the term sits
                    ' inside a near function.
                    If Not ignoreStopWrd And StoppWordList.IsStpWrd(val) And Not inbrack Then
                        Throw New System.Exception(LocalisationDb.GetLng(381) & val & LocalisationDb.GetLng(382))
                    End If
                    xmlSrch.AddVal(val, pos, cmpType)
                    Continue While
            End Select
        End While

        xmlSrch.CloseCol()

        ' An expression whose last token is an operator, comma, ( or near is rejected here, after
        ' the column has been closed.
        If brackWasClosed = False Then
            Throw New System.Exception(LocalisationDb.GetLng(383) & " " & LocalisationDb.GetLng(384))
        End If

    End Sub


    ''' <summary>
    ''' Returns the next token of cond from pos and advances pos past it. Leading spaces are
    ''' skipped, and a quoted phrase comes back without its quotes as one token. Otherwise a token
    ''' ends at a space, and (, ) and , are tokens of their own. Example: "a(b" gives "a" with pos
    ''' left on "(", then "(", then "b".
    ''' </summary>
    Private Function GetStr(ByVal cond As String, ByRef pos As Integer) As String

        Dim retStr As String = ""
        Dim i As Integer
        While Mid$(cond, pos, 1) = " "
            pos += 1
        End While
        If Mid$(cond, pos, 1) = """" Then
            i = InStr(pos + 1, cond, """")
            If i = 0 Then i = Len(cond)
            retStr = Mid$(cond, pos + 1, i - pos - 1)
            pos = i + 1
            Return retStr
        End If
        For i = pos To Len(cond)
            Select Case Mid$(cond, i, 1)
                Case " "
                    retStr = Mid$(cond, pos, i - pos)
                    retStr = Trim$(retStr)
                    pos = i + 1
                    Return retStr
                Case "(", ")", ","
                    If i = pos Then
                        retStr = Mid$(cond, pos, 1)
                        pos = i + 1
                    Else
                        retStr = Mid$(cond, pos, i - pos)
                        ' pos stays on the delimiter so the next call returns it as its own token.
                        pos = i
                    End If
                    retStr = Trim$(retStr)
                    Return retStr
            End Select
        Next
        retStr = Trim$(retStr)
        ' No delimiter was found, so the rest of cond is the token. i is then Len(cond)+1, so pos
        ' moves past the end and the caller's loop stops.
        retStr = Mid$(cond, pos)
        pos = i + 1
        Return retStr

    End Function

End Class
End Namespace
