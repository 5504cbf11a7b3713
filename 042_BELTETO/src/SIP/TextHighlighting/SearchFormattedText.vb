Imports System.Text
Imports System.Text.RegularExpressions
Imports SipTextSearch
Imports RTF = Common.Data.RTF

Namespace SIP.TextHighlighting

    ''' <summary>
    ''' A text with the synonyms of a highlighting schema found in it, written out as RTF in the
    ''' styles of their groups. Without a schema of its own it follows Schema.Default. A change of
    ''' the text or of the schema sets NeedResearch; the next GetRtf searches again.
    ''' </summary>
    Public Class SearchFormattedText
        Protected m_text As String = ""
        Protected m_schema As Schema
        Protected m_followDefault As Boolean = True
        Protected m_schemaChangeCount As Integer
        Protected m_found As New List(Of FormatSection)
        Protected m_needReformat As Boolean = True
        Protected m_needResearch As Boolean = True

        Public Property Text() As String
            Get
                Return m_text
            End Get
            Set(ByVal value As String)
                m_text = If(value, "")
                m_needResearch = True
            End Set
        End Property

        Public Property HlSchema() As Schema
            Get
                If m_followDefault AndAlso m_schema IsNot Schema.Default Then
                    m_schema = Schema.Default
                    m_needResearch = True
                End If
                Return m_schema
            End Get
            Set(ByVal value As Schema)
                m_followDefault = value Is Nothing
                m_schema = value
                m_needResearch = True
            End Set
        End Property

        Public Property NeedReformat() As Boolean
            Get
                Return m_needReformat
            End Get
            Set(ByVal value As Boolean)
                m_needReformat = value
            End Set
        End Property

        ''' <summary>
        ''' Also True once the schema has changed since the last search.
        ''' </summary>
        Public Property NeedResearch() As Boolean
            Get
                Dim sch As Schema = HlSchema
                Return m_needResearch OrElse (sch IsNot Nothing AndAlso sch.ChangeCount <> m_schemaChangeCount)
            End Get
            Set(ByVal value As Boolean)
                m_needResearch = value
                If Not value AndAlso m_schema IsNot Nothing Then m_schemaChangeCount = m_schema.ChangeCount
            End Set
        End Property

        ''' <summary>
        ''' Finds every visible synonym of the schema in the text.
        ''' </summary>
        Public Sub Search()
            Dim sch As Schema = HlSchema
            m_found.Clear()
            If sch IsNot Nothing Then
                For Each syn As Synonym In sch.GetSynonyms(True)
                    For Each m As Match In TextRegexSearcher.Search(m_text, syn, syn.ExpressionIsRegEx)
                        If m.Length = 0 Then Continue For
                        Dim sec As New FormatSectionFromSynonym(syn)
                        sec.FoundStart = m.Index
                        sec.FoundLenght = m.Length
                        m_found.Add(sec)
                    Next
                Next
            End If
            NeedResearch = False
            m_needReformat = True
        End Sub

        Public Sub SearchIfNeeded()
            If NeedResearch Then Search()
        End Sub

        ''' <summary>
        ''' Forgets what was found; with research True the next GetRtf searches again.
        ''' </summary>
        Public Sub ClearResults(ByVal research As Boolean)
            m_found.Clear()
            m_needResearch = research
            m_needReformat = True
        End Sub

        ''' <summary>
        ''' Drops the highlighting found so far; it comes back with the next search.
        ''' </summary>
        Public Sub RemoveAllFormats()
            m_found.Clear()
            m_needReformat = True
        End Sub

        Public Sub Reinit()
            m_found.Clear()
            m_schema = Nothing
            m_followDefault = True
            m_needResearch = True
            m_needReformat = True
        End Sub

        ''' <summary>
        ''' Sections laid on the text before the synonyms; none here.
        ''' </summary>
        Protected Overridable Function GetAdditionalSections() As List(Of FormatSection)
            Return New List(Of FormatSection)
        End Function

        Public Function GetSections() As FormatSection()
            Dim result As List(Of FormatSection) = GetAdditionalSections()
            result.AddRange(m_found)
            Return result.ToArray()
        End Function

        Public Function GetDelimiter() As FormatSectionDelimiter()
            Return GetDelimiter(GetSections())
        End Function

        ''' <summary>
        ''' Start and end of each section, by position; at one position the ends come first.
        ''' </summary>
        Protected Function GetDelimiter(ByVal sections As IEnumerable(Of FormatSection)) As FormatSectionDelimiter()
            Dim result As New List(Of FormatSectionDelimiter)
            For Each sec As FormatSection In sections
                Dim s As Long = Math.Max(0, Math.Min(sec.Start, m_text.Length))
                Dim e As Long = Math.Max(s, Math.Min(sec.End, m_text.Length))
                If e = s Then Continue For
                result.Add(New FormatSectionDelimiter(sec, s, True))
                result.Add(New FormatSectionDelimiter(sec, e, False))
            Next
            Return result.OrderBy(Function(d) d.Position).ThenBy(Function(d) d.IsStart).ToArray()
        End Function

        ''' <summary>
        ''' The text as RTF with the synonyms highlighted (searched first where needed).
        ''' </summary>
        Public Function GetRtf() As String
            SearchIfNeeded()
            Return BuildRtf(GetSections())
        End Function

        ''' <summary>
        ''' The text as RTF without the highlighting of synonyms.
        ''' </summary>
        Public Function GetConvertedRtf() As String
            Return BuildRtf(GetAdditionalSections())
        End Function

        Protected Function BuildRtf(ByVal sections As IList(Of FormatSection)) As String
            Dim doc As New RTF.Document
            Dim order As New Dictionary(Of FormatSection, Integer)
            For i As Integer = 0 To sections.Count - 1
                If Not order.ContainsKey(sections(i)) Then order.Add(sections(i), i)
            Next
            Dim delims As FormatSectionDelimiter() = GetDelimiter(sections)
            Dim active As New List(Of FormatSection)
            Dim pos As Integer = 0
            Dim d As Integer = 0
            While pos < m_text.Length
                While d < delims.Length AndAlso delims(d).Position <= pos
                    If delims(d).IsStart Then active.Add(delims(d).Section) Else active.Remove(delims(d).Section)
                    d += 1
                End While
                Dim nextPos As Integer = m_text.Length
                If d < delims.Length Then nextPos = CInt(delims(d).Position)
                AddRun(doc, m_text.Substring(pos, nextPos - pos), active.OrderBy(Function(s) s.Priority).ThenBy(Function(s) order(s)))
                pos = nextPos
            End While
            Return doc.RTF
        End Function

        ''' <summary>
        ''' One run of text in the styles of the sections over it, the last laid over the others:
        ''' a colour replaces the one below, bold and the like add up.
        ''' </summary>
        Private Sub AddRun(ByVal doc As RTF.Document, ByVal runText As String, ByVal sections As IEnumerable(Of FormatSection))
            Dim fore As Color = Color.Empty
            Dim back As Color = Color.Empty
            Dim strike As Boolean = False
            Dim height As Integer = -1
            Dim t As New RTF.Text(EscapeText(runText))
            For Each sec As FormatSection In sections
                If Not sec.Visible Then Continue For
                Dim st As FormatStyle = sec.Style
                If Not st.ForeColor.IsEmpty Then fore = st.ForeColor.WindowsColor
                If Not st.BackColor.IsEmpty Then back = st.BackColor.WindowsColor
                t.Bold = t.Bold Or st.Bold
                t.Italic = t.Italic Or st.Italic
                t.Unterlined = t.Unterlined Or st.Underlined
                strike = strike Or st.StrikeOut
                If st.LineSpace > -1 Then t.LineSpace = st.LineSpace
                If st.Height > -1 Then height = st.Height
            Next
            If Not fore.IsEmpty Then t.Color = New RTF.Color(fore)
            If Not back.IsEmpty Then t.Highlight = New RTF.Color(back)
            If height > -1 Then t.FontSize = CSng(height / 2)
            If strike Then doc.Elements.Add(New RTF.RTFSource("\strike "))
            doc.Elements.Add(t)
            If strike Then doc.Elements.Add(New RTF.RTFSource("\strike0 "))
        End Sub

        ''' <summary>
        ''' Escapes the RTF control characters; line breaks become \par, other characters beyond
        ''' ASCII \u escapes.
        ''' </summary>
        Private Shared Function EscapeText(ByVal s As String) As String
            Dim sb As New StringBuilder(s.Length)
            s = s.Replace(ControlChars.CrLf, ControlChars.Lf).Replace(ControlChars.Cr, ControlChars.Lf)
            For Each c As Char In s
                Select Case c
                    Case "\"c, "{"c, "}"c
                        sb.Append("\"c).Append(c)
                    Case ControlChars.Lf
                        sb.Append("\par ")
                    Case ControlChars.Tab
                        sb.Append("\tab ")
                    Case Else
                        If AscW(c) > 127 Then
                            sb.Append("\u").Append(CShort(AscW(c) - If(AscW(c) > 32767, 65536, 0))).Append("?"c)
                        Else
                            sb.Append(c)
                        End If
                End Select
            Next
            Return sb.ToString()
        End Function
    End Class

End Namespace
