' Turns a set of patent full-text sections into one RTF document and hands it to the view through
' ViewEvent. FullTextInfo holds at most one FullTextSection per FullTextType and lists them in a
' fixed order. FullTextHandler.Update walks that order and appends each section's caption,
' language and source-number tags. The body is then merged in one of three ways: as family RTF, as
' RTF with search words marked, or as escaped plain text. Colour indices from embedded RTF are
' remapped into the document's own colour table before insertion. SetDocNo builds a separate small
' RTF for the document-number box.
Imports VelneZa
Imports IxsaLix
Imports IxsaLix.Controls
Imports IxsaLix.Data
Imports IxsaLix.Diagnostics
Imports IxsaLix.Types
Imports LngSelect


Public Class FullTextHandler

    ''' <summary>
    ''' Raised with a TextChangeValue naming the target control ("txtPatentInfo" or "txtDocNo"), the
    ''' RTF text and its links.
    ''' </summary>
    Event ViewEvent(ByVal sender As Object, ByVal v As EventValue, ByVal t As EventType)

    ''' <summary>
    ''' Extra family columns; each one becomes a sort link after the fixed family columns. The
    ''' constructor starts it empty, so no extra links appear until SetAddFldList is called.
    ''' </summary>
    Private meAddFldLst As AdditionalFieldList

    Sub New()
        meAddFldLst = New AdditionalFieldList()
    End Sub

    Public Sub SetAddFldList(ByVal addFldLst As AdditionalFieldList)
        meAddFldLst = addFldLst
    End Sub

    ''' <summary>
    ''' Builds the RTF under a lock on this handler, then raises ViewEvent outside the lock. Any
    ''' exception is reported rather than thrown, so the view keeps its previous text.
    ''' </summary>
    Public Sub Update(ByVal inFT As FullTextInfo)
        Dim v As TextChangeValue
        Try
            v = New TextChangeValue("", "txtPatentInfo")
            SyncLock Me
                v.Text = CreateRTF(inFT, v.Links)
            End SyncLock
            RaiseEvent ViewEvent(Me, v, EventType.RTFChange)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Visits section slots 1 to Count in GetSection's order (title, family, comment, abstract,
    ''' claims, description) and skips empty slots. Every slot after the first is preceded by a
    ''' blank line, even when slot 1 is absent.
    ''' </summary>
    Private Function CreateRTF(ByVal inFT As FullTextInfo, ByVal linkList As SipFlatTextBox.LinkList)
        Dim rtfDoc As RTF.Document

        rtfDoc = New RTF.Document

        For i As Integer = 1 To inFT.Count
            If inFT.Contains(i) Then AppendRTFSection(rtfDoc, inFT.GetSection(i), i > 1, linkList)
        Next

        Return rtfDoc.RTF
    End Function

    Private Sub AppendRTFSection(ByVal rtfDoc As RTF.Document, _
                                ByVal ft As FullTextSection, _
                                ByVal newLine As Boolean, _
                                ByVal linkList As SipFlatTextBox.LinkList)
        Dim caption As String
        Dim cap As RTF.Text
        Dim DocNo As RTF.Text = Nothing
        Dim lg As RTF.Text = Nothing
        Dim docNoTxt As String

        ' The caption ends in "[-]" when the section is expanded and "[+]" when collapsed. When
        ' the section is not first, two line breaks come before it.
        caption = IIf(newLine, Environment.NewLine & Environment.NewLine, "") & ft.Caption & IIf(ft.Expanded, "[-]", "[+]")
        cap = New RTF.Text(caption, True)

        docNoTxt = ""
        ' A machine-translation marker is shown as it stands. A real source number is prefixed
        ' with the localized "of" text, e.g. "  (of XY123)".
        If ft.OrgDocNo.Equals(ExtendedInterface.MachineTranslation) Then
            docNoTxt = "  (" & ft.OrgDocNo & ")"
        Else
            docNoTxt = "  (" & ExtendedInterface.[Of] & " " & ft.OrgDocNo & ")"
        End If
        DocNo = New RTF.Text(docNoTxt)
        lg = New RTF.Text("  (" & ft.LG.ToUpper() & ")")

        cap.LineSpace = 300
        DocNo.LineSpace = 300
        lg.LineSpace = 300

        cap.Color = New RTF.Color(Color.FromArgb(255, 90, 90, 90))

        ' Captions are hidden for the title, and for the corporate comment when the user's TreeId
        ' is 0. Only a shown caption gets its language tag, its source-number tag and a
        ' SectionLink.
        If ft.ShowCaption AndAlso Not (GlobMain.Glob.User.TreeId = 0 And ft.Type = FullTextType.Comment) Then
            rtfDoc.Elements.Add(cap)
            If ft.LG.Length > 0 Then
                rtfDoc.Elements.Add(lg)
            End If
            If ft.OrgDocNo.Length > 0 Then
                rtfDoc.Elements.Add(DocNo)
            End If

            ' The link text is the caption trimmed of its leading line breaks, so it matches the
            ' visible caption including the [+]/[-] marker.
            linkList.Add(New SectionLink(ft.Type, caption.Trim))
        End If

        ' A collapsed section contributes only its caption; description still gets its trailing
        ' line break below.
        If ft.Expanded Then
            If ft.Type = FullTextType.Family Then
                Dim rtfText As String
                Dim bColor As Integer
                Dim bColorGray As Integer
                rtfText = ft.Text
                ' Embedded colours are first merged into the document table, then the family
                ' placeholders are turned into real indices. Blue and gray are added to the table
                ' when missing and looked up again for their index.
                ReplaceRTFColor(rtfText, rtfDoc)

                '### use word highlighting with the color table
                bColor = rtfDoc.ColorTable.GetColorIndex(Color.Blue)
                bColorGray = rtfDoc.ColorTable.GetColorIndex(Color.Gray)
                If bColor = -1 Then
                    rtfDoc.ColorTable.Add(RTF.Color.Blue)
                    bColor = rtfDoc.ColorTable.GetColorIndex(Color.Blue)
                End If
                If bColorGray = -1 Then
                    rtfDoc.ColorTable.Add(New RTF.Color(Color.Gray))
                    bColorGray = rtfDoc.ColorTable.GetColorIndex(Color.Gray)
                End If

                'Family Members in selected Color
                rtfText = rtfText.Replace("\##clrB1##", "\cf" & bColor.ToString).Replace("\##clrB0##", "\cf0")
                'not EP Family Members
                rtfText = rtfText.Replace("\##clrGRAY1##", "\cf" & bColorGray.ToString).Replace("\##clrGRAY0##", "\cf0")

                ' The fragment's own colour table is dropped because its indices now point into
                ' the document's table.
                RTF.Parser.RemoveBlock(rtfText, "colortbl")

                rtfDoc.Elements.Add(New RTF.Text(Environment.NewLine))
                rtfDoc.Elements.Add(New RTF.RTFSource(rtfText))
                ' One SortLink per fixed family column (id and label), followed by one per
                ' additional field, keyed by the field's Id.
                linkList.Add(New SortLink(10, "Document:"))
                linkList.Add(New SortLink(35, "App No:"))
                linkList.Add(New SortLink(20, "LS:", "Legal Status"))
                linkList.Add(New SortLink(40, "Published:"))
                linkList.Add(New SortLink(50, "Filed:"))

                Dim v As AdditionalField
                For Each v In meAddFldLst.Values
                    linkList.Add(New SortLink(v.Id, v.Name & ":"))
                Next

            Else
                ' Search-word marking runs only when the server option is on and the section is
                ' not a gray "not available" placeholder.
                If GlobMain.Glob.ServerOptions.ValBool("DownAreaMarkSrchWords") And _
                    Not ft.MakeGray Then
                    Dim rtfText As String
                    rtfText = MarkSearchWords(ft.Text)
                    ReplaceRTFColor(rtfText, rtfDoc)
                    If ft.Bold Then
                        ' For bold sections, bold is switched on after each \fs18 and every \b0
                        ' becomes \b, so the text stays bold. Each "\par}" becomes "\b0}", which
                        ' ends bold instead of adding a trailing paragraph.
                        rtfText = rtfText.Replace("\fs18", "\fs18\b").Replace("\b0", "\b").Replace("\par}", "\b0}")
                    Else
                        ' Each "\par}" loses its \par, so the fragment adds no extra empty
                        ' paragraph.
                        rtfText = rtfText.Replace("\par}", "}")
                    End If

                    RTF.Parser.RemoveBlock(rtfText, "colortbl")

                    rtfDoc.Elements.Add(New RTF.Text(Environment.NewLine))
                    rtfDoc.Elements.Add(New RTF.RTFSource(rtfText))

                Else
                    Dim t As String
                    Dim rt As RTF.Text

                    t = ft.Text
                    ' CRLF and LFCR pairs are converted before single LF or CR. This way a Windows
                    ' line break yields one \par instead of two.
                    t = t.Replace(Chr(13) & Chr(10), "\par ").Replace(Chr(10) & Chr(13), "\par ").Replace(Chr(10), "\par ").Replace(Chr(13), "\par ")
                    ' The body starts on a new line only when a caption precedes it.
                    rt = New RTF.Text((IIf(ft.ShowCaption, Environment.NewLine, "") & t), ft.Bold)
                    rt.LineSpace = 300
                    If ft.MakeGray Then
                        rt.Color = New RTF.Color(System.Drawing.Color.Gray)
                    End If
                    rtfDoc.Elements.Add(rt)

                End If
            End If
        End If
        ' Appended whether or not the description is expanded.
        If ft.Type = FullTextType.Description Then rtfDoc.Elements.Add(New RTF.Text(Environment.NewLine))
    End Sub

    ''' <summary>
    ''' Remaps \cfN and \highlightN indices in inText to the indices of the same colours in rtfDoc's
    ''' table, adding colours that are missing. Both passes go from the highest source index down,
    ''' ending when Previous yields Nothing. Replacing \cf1 first would also hit \cf12, which is why
    ''' the highest index goes first.
    ''' </summary>
    Private Sub ReplaceRTFColor(ByRef inText As String, ByVal rtfDoc As RTF.Document)
        Dim SearchBmp As RTF.Color
        Dim ct As RTF.ColorTable = RTF.Parser.GetColorTable(inText)
        Dim srtList As IxsaLix.Collections.SortedList =
            New IxsaLix.Collections.SortedList(ct.Values, "Index", IxsaLix.Collections.SortedList.AttributeType.Numeric)
        'first rename colors
        SearchBmp = CType(srtList.Last, RTF.Color)
        Do While SearchBmp IsNot Nothing
            Dim rtfColor As String
            Dim rtfColorReplacement As String
            Dim rtfBgColor As String
            Dim rtfBgColorReplacement As String

            rtfColor = "\cf" & SearchBmp.Index.ToString
            rtfColorReplacement = "\cf#" & SearchBmp.Index.ToString & "#"

            rtfBgColor = "\highlight" & SearchBmp.Index.ToString
            rtfBgColorReplacement = "\highlight#" & SearchBmp.Index.ToString & "#"

            inText = inText.Replace(rtfColor, rtfColorReplacement) _
                           .Replace(rtfBgColor, rtfBgColorReplacement)

            SearchBmp = CType(srtList.Previous, RTF.Color)
        Loop

        'now add to colortable and replace numbers
        SearchBmp = CType(srtList.Last, RTF.Color)
        Do While SearchBmp IsNot Nothing
            If Not rtfDoc.ColorTable.ContainsKey(SearchBmp.Color) Then
                rtfDoc.ColorTable.Add(New RTF.Color(SearchBmp.Color))
            End If

            Dim nc As Integer
            Dim rtfColor As String
            Dim rtfColorReplacement As String
            Dim rtfBgColor As String
            Dim rtfBgColorReplacement As String

            nc = rtfDoc.ColorTable.GetColorIndex(SearchBmp.Color)

            rtfColor = "\cf#" & SearchBmp.Index.ToString & "#"
            rtfColorReplacement = "\cf" & nc.ToString

            rtfBgColor = "\highlight#" & SearchBmp.Index.ToString & "#"
            rtfBgColorReplacement = "\highlight" & nc.ToString
            inText = inText.Replace(rtfColor, rtfColorReplacement) _
                           .Replace(rtfBgColor, rtfBgColorReplacement)

            SearchBmp = CType(srtList.Previous, RTF.Color)
        Loop
    End Sub

    ''' <summary>
    ''' Returns the RTF produced by the highlighter for inText, with previous results cleared and a
    ''' new search forced. It returns "" when no highlighter exists.
    ''' </summary>
    Private Function MarkSearchWords(ByRef inText As String) As String
        Dim ret As String
        Dim s As SIP.TextHighlighting.SearchFormattedTextWS

        ret = ""

        s = New SIP.TextHighlighting.SearchFormattedTextWS
        If s IsNot Nothing Then
            s.Text = inText
            s.ClearResults(True)
            s.NeedResearch = True
            ret = s.GetRtf()
        End If
        If ret.Length = 0 Then ret = ""
        Return ret
    End Function

    ''' <summary>
    ''' Shows the full document number in blue, linked to DocId. The "(status: text)" suffix, in the
    ''' legal-status colour, is added only when LsText is not blank.
    ''' </summary>
    Public Sub SetDocNo(ByVal d As DocNoValue)
        Dim newRTF As RTF.Document
        Dim docNo As RTF.Text
        Dim docTxt As RTF.Text
        Dim docLs As RTF.Text
        Dim docP As RTF.Text
        Dim v As TextChangeValue

        newRTF = New RTF.Document
        docNo = New RTF.Text(d.FullDocNo, RTF.Color.Blue)
        docTxt = New RTF.Text("   (" & ExtendedInterface.PatentStatus & ": ")
        docLs = New RTF.Text(d.LsText, New RTF.Color(d.LsColor), True)
        docP = New RTF.Text(")")
        newRTF.Elements.Add(docNo)
        If d.LsText.Trim.Length <> 0 Then
            newRTF.Elements.Add(docTxt)
            newRTF.Elements.Add(docLs)
            newRTF.Elements.Add(docP)
        End If

        v = New TextChangeValue(newRTF.RTF, "txtDocNo")
        v.AddLink(d.DocId, d.FullDocNo)

        RaiseEvent ViewEvent(Me, v, EventType.RTFChange)
    End Sub

End Class

''' <summary>
''' Holds at most one section per FullTextType. It exposes them by type, or by a fixed 1-based slot
''' for rendering.
''' </summary>
Public Class FullTextInfo

    Private TextList As Dictionary(Of FullTextType, FullTextSection)

    Sub New()
        TextList = New Dictionary(Of FullTextType, FullTextSection)
    End Sub

    Public Sub SetText(ByVal inText As String, ByVal t As FullTextType)
        SetText(inText, "", t)
    End Sub

    ''' <summary>
    ''' Blank input marks the section gray and, in most cases, turns it into a localized "not
    ''' available" text. For comments that text reads "kein ..." in German and "no ..." otherwise.
    ''' </summary>
    Public Sub SetText(ByVal inText As String, ByVal orgDocNo As String, ByVal t As FullTextType)
        Dim notAvailableText As String
        Dim textLength As Integer = inText.Trim.Length
        notAvailableText = ""
        Dim makeGray As Boolean = False

        If textLength = 0 Then
            makeGray = True
        End If

        If t = FullTextType.Comment Then
            notAvailableText = IIf(LocalisationDb.SelectedLng.ToUpper() = "DE", "kein ", "no ") + ExtendedInterface.CorporateAbstract
        Else
            notAvailableText = ExtendedInterface.NotAvailable
        End If

        ' An existing section takes non-blank text. Blank input replaces its text only when that
        ' text is itself blank or the "Loading . . ." placeholder, so loaded text is never wiped
        ' by a later empty result.
        If TextList.ContainsKey(t) Then
            If textLength > 0 Then
                TextList(t).Text = inText
                TextList(t).OrgDocNo = orgDocNo
                TextList(t).MakeGray = makeGray
            ElseIf TextList(t).Text.Trim.Length = 0 Or TextList(t).Text.Equals("Loading . . .") Then
                TextList(t).Text = notAvailableText
                TextList(t).OrgDocNo = ""
                TextList(t).MakeGray = makeGray
            End If
        Else
            If textLength = 0 Then
                inText = notAvailableText
                orgDocNo = ""
            End If
            TextList.Add(t, New FullTextSection(inText, orgDocNo, t, makeGray))
        End If
    End Sub

    Public Function GetText(ByVal t As FullTextType) As String
        If TextList.ContainsKey(t) Then
            Return TextList(t).Text
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Creates an empty, non-gray section when none exists. A later blank SetText then fills it
    ''' with the "not available" text.
    ''' </summary>
    Public Sub SetLG(ByVal lg As String, ByVal t As FullTextType)
        If Not TextList.ContainsKey(t) Then
            TextList.Add(t, New FullTextSection("", "", t, False))
        End If
        TextList(t).LG = lg
    End Sub

    Public Function GetLG(ByVal t As FullTextType) As String
        If TextList.ContainsKey(t) Then
            Return TextList(t).LG
        End If
        Return ""
    End Function

    Public Sub SwitchExpanded(ByVal t As FullTextType)
        If TextList.ContainsKey(t) Then
            SetExpanded(t, Not TextList(t).Expanded)
        End If
    End Sub

    Public Sub SetExpanded(ByVal t As FullTextType, ByVal isExpanded As Boolean)
        If TextList.ContainsKey(t) Then
            TextList(t).Expanded = isExpanded
        End If
    End Sub

    Public Function GetExpanded(ByVal t As FullTextType) As Boolean
        Return TextList.ContainsKey(t) AndAlso TextList(t).Expanded
    End Function

    ''' <summary>
    ''' Only Text is cleared; language, expansion and source number are kept. With excludeFamText
    ''' set, the family section is left untouched.
    ''' </summary>
    Public Sub ClearFullText(ByVal excludeFamText As Boolean)
        Dim sec As FullTextSection
        For Each sec In TextList.Values
            If excludeFamText And sec.Type = FullTextType.Family Then
            Else
                sec.Text = ""
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fixed at 6 to match the slots GetSection maps. It does not reflect how many sections are
    ''' stored.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Return 6
        End Get
    End Property

    Public Function Contains(ByVal idx As Integer) As Boolean
        Return Not (GetSection(idx) Is Nothing)
    End Function

    ''' <summary>
    ''' Unknown slots map to FullTextType.None and return Nothing unless a None section was stored.
    ''' </summary>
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

''' <summary>
''' A single section's text and display state. Caption, visibility, boldness and the starting
''' expansion all follow from Type.
''' </summary>
Public Class FullTextSection

    Public Text As String = ""
    Public OrgDocNo As String = ""
    Public LG As String = ""
    Public Type As FullTextType = FullTextType.None
    Public MakeGray As Boolean = False
    Private meExpanded As Boolean = False

    Sub New(ByVal inText As String, ByVal inType As FullTextType)
        SubNew(inText, "", inType, False)
    End Sub

    Sub New(ByVal inText As String, ByVal inOrgDocNo As String, ByVal inType As FullTextType)
        SubNew(inText, inOrgDocNo, inType, False)
    End Sub

    Sub New(ByVal inText As String, ByVal inOrgDocNo As String, ByVal inType As FullTextType, ByVal inMakeGray As Boolean)
        SubNew(inText, inOrgDocNo, inType, inMakeGray)
    End Sub

    Private Sub SubNew(ByVal inText As String, ByVal inOrgDocNo As String, ByVal inType As FullTextType, ByVal inMakeGray As Boolean)
        Text = inText
        OrgDocNo = inOrgDocNo
        Type = inType
        MakeGray = inMakeGray
        ' Only the abstract starts expanded.
        meExpanded = (inType = FullTextType.Abstract)
    End Sub

    Public ReadOnly Property Caption() As String
        Get
            Select Case Type
                Case FullTextType.Title
                    Return ""
                Case FullTextType.Abstract
                    Return ExtendedInterface.Abstract
                Case FullTextType.Claims
                    Return ExtendedInterface.Claims
                Case FullTextType.Description
                    Return ExtendedInterface.Description
                Case FullTextType.Comment
                    Return ExtendedInterface.CorporateAbstract
                Case FullTextType.Family
                    Return ExtendedInterface.PatentFamily
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Public Property Expanded() As Boolean
        Get
            ' The title always reports expanded, whatever was set.
            If Type = FullTextType.Title Then Return True
            Return meExpanded
        End Get
        Set(ByVal value As Boolean)
            meExpanded = value
        End Set
    End Property

    Public ReadOnly Property ShowCaption() As Boolean
        Get
            Return Not (Type = FullTextType.Title)
        End Get
    End Property

    Public ReadOnly Property Bold() As Boolean
        Get
            Return Type = FullTextType.Title
        End Get
    End Property

End Class
