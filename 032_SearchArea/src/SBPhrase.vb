' Provides a full-text phrase search block. A syntax-highlighting editor holds the query text,
' check boxes pick the document sections to search, and radio buttons that depend on the licence
' pick separated, member or family search and how translations are handled. CreateControls must
' run before AddControls, because AddControls places and sizes the controls the first one created
' and reads their widths. The same control state is turned into three forms: MakeGlobXML writes an
' "ftfp" bracket with letter codes, OpenGlobal reads that back and hands "ft" brackets to
' OpenGlobalOld, and GetSearch builds a TextSearch whose Type is a set of bit flags. CheckIsValid
' checks the query before use, and the word-list window and drag-and-drop both append terms to the
' existing query.
Imports LngSelect.LocalisationDb
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Xml
Imports SipTextSearch

''' <summary>
''' Search block for free-text queries; most members below assume CreateControls has already built
''' the editor and check boxes.
''' </summary>
Public Class SBPhrase

    Inherits BaseSearchBlock


    ''' <summary>
    ''' One value per behaviour radio button; searchPatent belongs to chkSearchMember, and
    ''' SearchBehavoiur stores the current value.
    ''' </summary>
    Public Enum PhraseSearchBehavoiur
        searchSeperated
        searchPatent
        SearchFamily
    End Enum

    ''' <summary>
    ''' btnExplainPlan is only created when the user's TreeId is 4, so it stays Nothing otherwise
    ''' and AddControls checks for that.
    ''' </summary>
    Private WithEvents btnWordIndex As Common.Controls.SipSimpleButton
    Private WithEvents btnExplainPlan As Common.Controls.SipSimpleButton

    ''' <summary>
    ''' The editor comes from SyntaxHighlighting.Editor and sits inside ctrlPhrasePnl; the panel,
    ''' not the editor, is resized on layout.
    ''' </summary>
    Private WithEvents ctrlPhrase As ScintillaNET.Scintilla
    Private WithEvents ctrlPhrasePnl As Panel
    ''' <summary>
    ''' Section choices; MakeGlobXML maps them to the letters T, A, C and D, and GetSearch maps them
    ''' to the bits 1, 2, 4 and 8.
    ''' </summary>
    Private chkTitle As CheckBox
    Private chkAbst As CheckBox
    Private chkClm As CheckBox
    Private chkDsc As CheckBox
    ''' <summary>
    ''' Only created when the plus service is active; every method that reads translation options
    ''' first tests this panel for Nothing.
    ''' </summary>
    Private pnlTrans As Panel
    Private chkWithOutTrans, chkInclTrans, chkOnlyTrans As RadioButton

    Protected m_toolTip As ToolTip
    ''' <summary>
    ''' Created only for professional or premium licences, and chkSearchFamily only for premium, so
    ''' each use tests the field for Nothing.
    ''' </summary>
    Private WithEvents chkSearchSeperated As RadioButton
    Private WithEvents chkSearchMember As RadioButton
    Private WithEvents chkSearchFamily As RadioButton

    Public Sub New()
        MyBase.New(False)
    End Sub

    Public Overrides Sub InitBlock()
        MyBase.InitBlock()

        MyBase.meTitleExpand = LngSelect.LocalisationDb.GetLng(326)
        meTitleCollapsed = meTitleExpand
        Title = meTitleExpand

        MyBase.meHelpLinkKey = "G_Lnk_Help_SBPhrase"
    End Sub

    ''' <summary>
    ''' Returns an empty string before the editor exists, and a value set at that point is dropped
    ''' without error.
    ''' </summary>
    Public Property Phrase() As String
        Get
            If ctrlPhrase Is Nothing Then
                Return ""
            Else
                Return ctrlPhrase.Text
            End If
        End Get
        Set(ByVal Value As String)
            If Not ctrlPhrase Is Nothing Then ctrlPhrase.Text = Value
        End Set
    End Property

    Protected Overrides Sub CreateControls()
        ' With the plus service active the block is resized here, before any control exists; the
        ' translation panel built further down sits at y = 100.
        If MeGlob.Glob.User.IsPlusServiceActive Then SetSize(22, 150)


        m_toolTip = New ToolTip

        ' The Phrase
        ctrlPhrasePnl = MakeCtrl(New Panel, "ctrlPhrasePnl", New Size(450, 71), New Point(155, 4), 0)
        Dim newEdit As New SyntaxHighlighting.Editor
        ctrlPhrase = newEdit.GetNewEditor()
        ctrlPhrasePnl.Controls.Add(ctrlPhrase)

        chkTitle = MakeCtrl(New CheckBox, "chkTitle", New Size(120, 15), New Point(9, 4), 73)
        chkAbst = MakeCtrl(New CheckBox, "chkAbst", New Size(120, 15), New Point(9, 22), 81)
        chkClm = MakeCtrl(New CheckBox, "chkClm", New Size(120, 15), New Point(9, 40), 2137)
        chkDsc = MakeCtrl(New CheckBox, "chkDsc", New Size(120, 17), New Point(9, 58), 65)

        ' The locations given here are replaced in AddControls, which lines the buttons up using
        ' the measured AutoSize widths.
        If (IxsaLix.LicenceInfo.IsProfessional Or IxsaLix.LicenceInfo.IsPremium) Then
            chkSearchSeperated = MakeCtrl(New RadioButton, "chkSearchSeperated", New Size(20, 17), New Point(159, 81), 3003)
            chkSearchSeperated.AutoSize = True
            m_toolTip.SetToolTip(chkSearchSeperated, LngSelect.LocalisationDb.GetLng(3006))

            chkSearchMember = MakeCtrl(New RadioButton, "chkSearchMember", New Size(20, 17), New Point(299, 81), 3004)
            chkSearchMember.AutoSize = True
            m_toolTip.SetToolTip(chkSearchMember, LngSelect.LocalisationDb.GetLng(3007))

            If IxsaLix.LicenceInfo.IsPremium Then
                chkSearchFamily = MakeCtrl(New RadioButton, "chkSearchFamily", New Size(20, 17), New Point(439, 81), 3005)
                chkSearchFamily.AutoSize = True
                m_toolTip.SetToolTip(chkSearchFamily, LngSelect.LocalisationDb.GetLng(3008))
            End If
        End If

        ' With the Explain button present, the word index button is narrowed from 143 to 80 pixels
        ' so that both fit in the same row.
        If MeGlob.Glob.User.TreeId = 4 Then
            btnWordIndex = MakeCtrl(New Common.Controls.SipSimpleButton, "btnWordIndex", New Size(80, 20), New Point(9, 78), 2292)
            btnExplainPlan = MakeCtrl(New Common.Controls.SipSimpleButton, "btnExplainPlan", New Size(60, 20), New Point(92, 78), "Explain")
        Else
            btnWordIndex = MakeCtrl(New Common.Controls.SipSimpleButton, "btnWordIndex", New Size(143, 20), New Point(9, 78), 2292)
        End If

        ' The X positions here are placeholders: AddControls places chkInclTrans and chkOnlyTrans
        ' to the right of their neighbours once their widths are known.
        If MeGlob.Glob.User.IsPlusServiceActive Then
            chkWithOutTrans = MakeCtrl(New RadioButton, "chkWithOutTrans", New Size(20, 17), New Point(159, 1), 2859)
            chkWithOutTrans.AutoSize = True
            chkInclTrans = MakeCtrl(New RadioButton, "chkInclTrans", New Size(20, 17), New Point(20, 1), 2860)
            chkInclTrans.AutoSize = True
            chkOnlyTrans = MakeCtrl(New RadioButton, "chkOnlyTrans", New Size(20, 17), New Point(40, 1), 2861)
            chkOnlyTrans.AutoSize = True

            pnlTrans = MakeCtrl(New System.Windows.Forms.Panel, "pnlTrans", New Size(900, 17), New Point(0, 100), 0)
            pnlTrans.BackColor = Color.Transparent
            pnlTrans.Controls.Add(chkWithOutTrans)
            pnlTrans.Controls.Add(chkInclTrans)
            pnlTrans.Controls.Add(chkOnlyTrans)
        End If
        ' Title, abstract and claims start checked; description keeps the CheckBox default of
        ' unchecked.
        chkTitle.Checked = True
        chkAbst.Checked = True
        chkClm.Checked = True
        chkDsc.AutoSize = True
        chkClm.AutoSize = True
        chkAbst.AutoSize = True
        chkTitle.AutoSize = True

        chkAbst.Text = LngSelect.LocalisationDb.GetLng(81)

        ' Any localised abstract label that starts with "zusamm" in any letter case is replaced by
        ' the fixed abbreviation, whatever follows it.
        If chkAbst.Text.Trim.ToLower.StartsWith("zusamm") Then
            chkAbst.Text = "Zusammenf."
        End If
        ' Without AllowDrop, WinForms raises neither DragEnter nor DragDrop, so the two drop
        ' handlers below would never run.
        ctrlPhrase.AllowDrop = True


    End Sub

    ''' <summary>
    ''' The translation and behaviour buttons are placed in a chain, each one starting after the
    ''' previous one's width plus a gap. For example, if chkWithOutTrans sits at X = 159 and is 90
    ''' pixels wide, chkInclTrans goes to 274. When the translation row exists, chkSearchMember
    ''' reuses that same X and chkSearchFamily reuses chkOnlyTrans's X, so the two rows form
    ''' columns.
    ''' </summary>
    Protected Overrides Sub AddControls()
        AddControl(ctrlPhrasePnl)
        AddControl(chkTitle)
        AddControl(chkAbst)
        AddControl(chkClm)
        AddControl(chkDsc)

        ' The translation panel is only placed inside this licence branch, even though
        ' CreateControls builds it whenever the plus service is active.
        If IxsaLix.LicenceInfo.IsProfessional Or IxsaLix.LicenceInfo.IsPremium Then
            If MeGlob.Glob.User.IsPlusServiceActive Then
                AddControl(pnlTrans)
                chkWithOutTrans.Checked = True
                chkInclTrans.Location = New Point(chkWithOutTrans.Location.X + chkWithOutTrans.Width + 25, chkWithOutTrans.Location.Y)
                chkOnlyTrans.Location = New Point(chkInclTrans.Location.X + chkInclTrans.Width + 35, chkWithOutTrans.Location.Y)
            End If

            AddControl(chkSearchSeperated)
            chkSearchSeperated.Location = New Point(159, 81)
            AddControl(chkSearchMember)
            If pnlTrans Is Nothing Then
                chkSearchMember.Location = New Point(chkSearchSeperated.Location.X + chkSearchSeperated.Width + 25, chkSearchSeperated.Location.Y)
            Else
                chkSearchMember.Location = New Point(chkWithOutTrans.Location.X + chkWithOutTrans.Width + 25, chkSearchSeperated.Location.Y)
            End If
            ' Member search is the default; checking it raises CheckedChanged, which sets
            ' SearchBehavoiur and with it the whole-family check box.
            chkSearchMember.Checked = True
            If IxsaLix.LicenceInfo.IsPremium Then
                AddControl(chkSearchFamily)
                If pnlTrans Is Nothing Then
                    chkSearchFamily.Location = New Point(chkSearchMember.Location.X + chkSearchMember.Width + 25, chkSearchSeperated.Location.Y)
                Else
                    chkSearchFamily.Location = New Point(chkInclTrans.Location.X + chkInclTrans.Width + 35, chkSearchSeperated.Location.Y)
                End If
            End If


        End If

        AddControl(btnWordIndex)
        ' Only present for TreeId 4; see CreateControls.
        If Me.btnExplainPlan IsNot Nothing Then AddControl(btnExplainPlan)

    End Sub

    ''' <summary>
    ''' Every drop effect is offered; DragDrop decides what to do with the data by its format.
    ''' </summary>
    Private Sub ctrlPhrase_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ctrlPhrase.DragEnter
        e.Effect = DragDropEffects.All
    End Sub

    Private Sub ctrlPhrase_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ctrlPhrase.DragDrop
        ' Plain text replaces the whole query, while the custom "search_phrase" format is added to
        ' the existing query in brackets.
        If (e.Data.GetDataPresent(DataFormats.Text)) Then
            ctrlPhrase.Text = CType(e.Data.GetData(DataFormats.Text), String)
        ElseIf (e.Data.GetDataPresent("search_phrase")) Then
            Dim old As String = ctrlPhrase.Text
            old = old.Trim

            'If old is empty -> set value, else add "and" or "or" depending on last word
            If String.IsNullOrEmpty(old) Then
                ctrlPhrase.Text = "(" + e.Data.GetData("search_phrase") + ")"

            Else
                Dim and_or As String = " "
                ' The last word is whatever follows the last space, tab, line break or bracket;
                ' when there is none, LastIndexOfAny gives -1, so the whole string is taken. For
                ' example, "cat OR" gives "or", only a space is added, and the result is "cat OR
                ' (dog)". "cat" gives "cat AND (dog)", and "(a)" gives an empty last word, so AND
                ' is added.
                Dim lastWord As String = old.Substring(old.LastIndexOfAny(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf, "("c, ")"c}) + 1).ToLower()
                If (lastWord = "and" Or lastWord = "or") Then
                    'expression already has and/or at end
                Else 'add and
                    and_or = " AND "
                End If
                ctrlPhrase.Text = old + and_or + "(" + e.Data.GetData("search_phrase") + ")"
            End If
        End If
    End Sub


    Public Overrides Sub SetFocus()
        ctrlPhrase.Focus()
    End Sub

    ''' <summary>
    ''' Errors are reported and shown in a message box instead of propagating into the event loop.
    ''' </summary>
    Private Sub btnWordIndex_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnWordIndex.Click
        Try

            Me.ShowWordIndex()
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)

        End Try

    End Sub

    Private Sub btnExplainPlan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExplainPlan.Click
        Try
            Me.ExplainPlan()
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' The handler is removed before it is added, so clicking more than once on the shared form
    ''' does not attach it twice and does not insert the words twice.
    ''' </summary>
    Protected Sub ShowWordIndex()
        ' The shared Default form is used; its AddWordsToSearch event is connected to this block.
        Dim frm As FormWordList = FormWordList.Default
        RemoveHandler frm.AddWordsToSearch, AddressOf AddWordsToSearch
        AddHandler frm.AddWordsToSearch, AddressOf AddWordsToSearch
        Me._formWordList = frm
        frm.Show()
    End Sub
    ' The word list window (WPF); untyped, so the block also loads where WPF does not run.
    Private _formWordList As Object
    ''' <summary>
    ''' Joins the chosen words with OR and appends them to the current phrase without brackets. For
    ''' example, the phrase "motor" with the words ["heat pump", "valve"] becomes: motor OR "heat
    ''' pump" OR valve. An empty list returns before the phrase is touched.
    ''' </summary>
    Protected Sub AddWordsToSearch(ByVal wrdLst As System.Collections.Generic.List(Of String))
        Dim sb As New System.Text.StringBuilder

        If wrdLst.Count = 0 Then Return

        If Not String.IsNullOrEmpty(Me.Phrase) Then
            sb.Append(Me.Phrase)
            sb.Append(" OR ")
        End If

        For i As Integer = 0 To wrdLst.Count - 2
            sb.Append(EscapeWordIfNecessary(wrdLst(i)))
            sb.Append(" OR ")
        Next
        sb.Append(EscapeWordIfNecessary(wrdLst(wrdLst.Count - 1)))

        Me.Phrase = sb.ToString
    End Sub
    ''' <summary>
    ''' Wraps a word in double quotes as soon as it contains any listed separator or punctuation
    ''' character; "a-b" becomes "a-b" in quotes, while "valve" is returned unchanged.
    ''' </summary>
    Private Function EscapeWordIfNecessary(ByVal w As String) As String
        Dim speChars As String = " ,.;:-" + """" + "'" + "()/" + Chr(10) + Chr(13) + vbTab
        For Each c As Char In speChars.ToCharArray
            If w.Contains(c) Then
                Return """" + w + """"
            End If
        Next
        Return w

    End Function

    ''' <summary>
    ''' The phrase panel starts at X = 155, so subtracting 162 leaves it just short of the block's
    ''' right edge.
    ''' </summary>
    Protected Overrides Sub OnLayoutPerformed()
        MyBase.OnLayoutPerformed()
        If Not ctrlPhrasePnl Is Nothing Then
            ctrlPhrasePnl.Width = Me.Width - 162

        End If
        If Not ctrlPhrase Is Nothing Then
            ctrlPhrase.Text = ctrlPhrase.Text
        End If
    End Sub

    ''' <summary>
    ''' Walks the XML tree depth-first and builds text from it: val and op nodes append their val
    ''' attribute, and brk nodes wrap their children in brackets. For example, a brk holding val a,
    ''' op AND and val b produces " ( a AND b )". Each visited node must carry a val attribute,
    ''' because it is read before the node name is checked.
    ''' </summary>
    Private Sub MakeText(ByVal parNde As XmlNode, ByRef inText As String)
        Dim sNde As XmlNode
        Dim curVal As String = ""

        If parNde Is Nothing Then Exit Sub
        curVal = parNde.Attributes.GetNamedItem("val").Value
        If parNde.Name.ToLower = "val" Then
            inText = inText & " " & curVal
        ElseIf parNde.Name.ToLower = "op" Then
            inText = inText & " " & curVal
        ElseIf parNde.Name.ToLower = "brk" Then
            inText = inText & " ("
        End If

        For Each sNde In parNde

            MakeText(sNde, inText)
        Next

        If parNde.Name.ToLower = "brk" Then
            inText = inText & " )"
        End If
    End Sub

    ''' <summary>
    ''' The document's first node must be a bracket whose val is "ft" or "ftfp"; any other value
    ''' throws. In the "ftfp" form, the first child holds the query in d1, the letter codes in d2,
    ''' the translation code in d3, and optionally wholefam.
    ''' </summary>
    Protected Overrides Sub OpenGlobal(ByVal xDoc As XmlDocument, ByVal isSearchTest As Boolean)
        Dim strIn As String = ""
        Dim cNde As XmlNode
        Dim S, lastS As String
        Dim trans As String

        cNde = xDoc.FirstChild 'should be breaket
        S = cNde.Attributes("val").Value
        If S.Equals("ft") Then
            OpenGlobalOld(cNde)
            Return
        Else
            If Not S.Equals("ftfp") Then
                Throw New Exception("Cannot open Search " + S + " in TextSearchBlock")
            End If
        End If


        Dim attr As XmlAttribute

        'get if wholefam is on from XML
        attr = cNde.FirstChild.Attributes.GetNamedItem("wholefam")

        If Not attr Is Nothing Then
            ' When the wholefam attribute is missing, IncludeWholeFam keeps its current value.
            IncludeWholeFam = attr.Value.Equals("1")
        End If

        strIn = cNde.FirstChild.Attributes.GetNamedItem("d1").Value
        lastS = cNde.FirstChild.Attributes.GetNamedItem("d2").Value
        ' Each section is set from its letter; for example, d2 = "TAS" checks title and abstract,
        ' unchecks claims and description, and selects separated search below.
        chkTitle.Checked = lastS.Contains("T")
        chkAbst.Checked = lastS.Contains("A")
        chkClm.Checked = lastS.Contains("C")
        chkDsc.Checked = lastS.Contains("D")
        ' F is tested before S, and a code with neither letter falls back to member search, which
        ' is the case MakeGlobXML writes for member search.
        If lastS.Contains("F") Then
            If Not chkSearchFamily Is Nothing Then chkSearchFamily.Checked = True
        ElseIf lastS.Contains("S") Then
            If Not chkSearchSeperated Is Nothing Then chkSearchSeperated.Checked = True
        Else
            If Not chkSearchMember Is Nothing Then chkSearchMember.Checked = True
        End If

        ' d3 may be absent; the translation radios are then left as they are, and they are also
        ' skipped when the translation panel was never created.
        If Not cNde.FirstChild.Attributes.GetNamedItem("d3") Is Nothing Then
            trans = cNde.FirstChild.Attributes.GetNamedItem("d3").Value
            If Not Me.pnlTrans Is Nothing Then
                If trans.Contains("W") Then
                    If Not chkWithOutTrans Is Nothing Then chkWithOutTrans.Checked = True
                ElseIf trans.Contains("I") Then
                    If Not chkInclTrans Is Nothing Then chkInclTrans.Checked = True
                ElseIf trans.Contains("O") Then
                    If Not chkOnlyTrans Is Nothing Then chkOnlyTrans.Checked = True
                End If
            End If
        End If

        'set infos about search to controls

        ctrlPhrase.Text = strIn


    End Sub

    ''' <summary>
    ''' Reads the "ft" form, where each child column names one section in val and carries the query
    ''' in d1. Every column must carry identical text. An unknown section name throws, as does any
    ''' difference in text. The result always ends with separated search selected.
    ''' </summary>
    Private Sub OpenGlobalOld(ByVal parNde As XmlNode)
        Dim strIn As String = Nothing
        Dim foundT, foundA, foundC, foundD As Boolean
        Dim wholeFam As Boolean
        Dim newStr, newObj As String
        Dim i As XmlNode

        wholeFam = False
        foundA = False
        foundC = False
        foundD = False
        wholeFam = False
        For Each i In parNde.ChildNodes
            newStr = i.Attributes("d1").Value
            newObj = i.Attributes("val").Value
            If Not i.Attributes("wholefam") Is Nothing AndAlso i.Attributes("wholefam").Value.Equals("1") Then
                wholeFam = True
            End If

            If newObj.Equals("ntitle") Then
                foundT = True
            ElseIf newObj.Equals("nabst") Then
                foundA = True
            ElseIf newObj.Equals("nclm") Then
                foundC = True
            ElseIf newObj.Equals("ndsc") Then
                foundD = True
            Else
                Throw New Exception("Invalid search Type: " & newObj)
            End If

            ' The first column supplies the text, and every later column is compared to it.
            If strIn Is Nothing Then
                strIn = newStr
            Else
                If Not strIn.Equals(newStr) Then
                    Throw New System.InvalidOperationException("this search cannot be converted to new format. Please contact Contoso for further information")
                End If
            End If

        Next

        chkTitle.Checked = foundT
        chkAbst.Checked = foundA
        chkClm.Checked = foundC
        chkDsc.Checked = foundD

        ctrlPhrase.Text = strIn
        If Not Me.chkSearchSeperated Is Nothing Then Me.chkSearchSeperated.Checked = True
        Me.IncludeWholeFam = wholeFam
    End Sub

    ''' <summary>
    ''' Returns the d1 attribute of the last "col" child of the first XML node, or an empty string
    ''' when there is none. Any parse error is reported and also yields an empty string.
    ''' </summary>
    Public Shared Function GetTextFromXML(ByVal inXml As String) As String
        Try
            Dim xmlDoc As XmlDocument = New XmlDocument()
            Dim retVal As String = ""
      Dim xNode As XmlNode
      Dim Node As Object

            xmlDoc.LoadXml(inXml)
            xNode = xmlDoc.FirstChild
            For Each Node In xNode.ChildNodes
                If Node.Name = "col" Then
                    retVal = Node.Attributes.GetNamedItem("d1").Value
                End If
            Next
            Return retVal
        Catch Ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(Ex)
            Return ""

        End Try

    End Function

    ''' <summary>
    ''' Writes one "ftfp" bracket holding a single "text" column. For example, title and claims with
    ''' family search give the code "TCF", and member search adds no letter at all, which is the
    ''' case OpenGlobal treats as its default.
    ''' </summary>
    Protected Overrides Sub MakeGlobXML(ByVal prs As DownLoadCommon.Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
        prs.xmlSrch.AddBrk(pos, "ftfp")
        Dim searchType As String = ""
        If chkTitle.Checked Then searchType = searchType & "T"
        If chkAbst.Checked Then searchType = searchType & "A"
        If chkClm.Checked Then searchType = searchType & "C"
        If chkDsc.Checked Then searchType = searchType & "D"
        If Not chkSearchFamily Is Nothing Then
            If chkSearchFamily.Checked Then searchType = searchType & "F"
        End If
        If Not chkSearchSeperated Is Nothing Then
            If chkSearchSeperated.Checked Then searchType = searchType & "S"
        End If

        ' Defaults to "W"; it only changes when the translation panel and both of its other radio
        ' buttons exist.
        Dim transOption As String = "W"
        If Not pnlTrans Is Nothing Then
            If Not chkInclTrans Is Nothing And Not chkOnlyTrans Is Nothing Then
                If chkInclTrans.Checked Then transOption = "I"
                If chkOnlyTrans.Checked Then transOption = "O"
            End If
        End If

        ' The argument order places searchType in d2 and the query text in d1, which matches what
        ' OpenGlobal reads back.
        AddSrchAttribute(prs, "text", searchType, ctrlPhrase.Text, transOption)
        prs.xmlSrch.CloseBrk()
    End Sub

    ''' <summary>
    ''' Each checked option adds its own bit to Type: title 1, abstract 2, claims 4, description 8,
    ''' separated 16, family 32. For example, title, abstract and family add 1 + 2 + 32 = 35.
    ''' </summary>
    Public Overrides Function GetSearch() As SearchBase

        Dim retVal As TextSearch = New TextSearch()

        retVal.Text = ctrlPhrase.Text

        If chkTitle.Checked Then retVal.Type += 1
        If chkAbst.Checked Then retVal.Type += 2
        If chkClm.Checked Then retVal.Type += 4
        If chkDsc.Checked Then retVal.Type += 8

        retVal.FullFamily = Me.IncludeWholeFam

        If Not chkSearchFamily Is Nothing Then
            If chkSearchFamily.Checked Then
                retVal.Type += 32
                ' Family search clears FullFamily even when the whole-family option is set.
                retVal.FullFamily = False 'On family search the wholefam checkbox will be reseted
            End If
        End If

        If Not chkSearchSeperated Is Nothing Then
            If chkSearchSeperated.Checked Then retVal.Type += 16
        End If

        ' When the panel exists the default is onlyText, and a checked chkOnlyTrans wins because
        ' it is tested last. Without the panel, TranslationOptions is left untouched.
        If Not pnlTrans Is Nothing Then
            'Translation checkbox is set, so that it can be retrieved
            If Not chkInclTrans Is Nothing And Not chkOnlyTrans Is Nothing Then
                retVal.TranslationOptions = TextSearch.TransOptions.onlyText
                If Not chkInclTrans Is Nothing Then
                    If chkInclTrans.Checked Then retVal.TranslationOptions = TextSearch.TransOptions.both
                End If
                If Not chkOnlyTrans Is Nothing Then
                    If chkOnlyTrans.Checked Then retVal.TranslationOptions = TextSearch.TransOptions.translation
                End If
            End If
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Emits one column with the default compare type, the three data attributes and wholefam as
    ''' the number IncludeWholeFamNum.
    ''' </summary>
    Private Sub AddSrchAttribute(ByVal prs As DownLoadCommon.Parse, ByVal colName As String, ByVal textString As String, ByVal queryIn As String, ByVal addTrans As String)
        prs.xmlSrch.AddCol(colName, 1, xmlSearch.compareType.xsDefault)
        prs.xmlSrch.AddMoreAttribute("d1", queryIn)
        prs.xmlSrch.AddMoreAttribute("d2", textString)
        prs.xmlSrch.AddMoreAttribute("d3", addTrans)
        prs.xmlSrch.AddMoreAttribute("wholefam", IncludeWholeFamNum.ToString())
        prs.xmlSrch.CloseCol()
    End Sub

    ''' <summary>
    ''' Throws a localised message for empty text, or for text with no section checked. It then runs
    ''' the syntax check and the operator check. A syntax failure selects one character at the
    ''' reported position, and a bad operator selects its whole span, so the user can see where the
    ''' error is.
    ''' </summary>
    Protected Overrides Sub CheckIsValid()
        Dim addText As String = ""
        Dim pos As Long = 0
        Dim secondPos As Integer = 0
        Dim firstPos As Integer = 0

        If ctrlPhrase.Text.Trim.Length > 0 Then
            If Not (chkTitle.Checked Or chkAbst.Checked Or chkClm.Checked Or chkDsc.Checked) Then Throw New Exception(LngSelect.LocalisationDb.GetLng(2349))
        Else
            Throw New Exception(LngSelect.LocalisationDb.GetLng(2350))
        End If

        firstPos = 0
        secondPos = 0
        Dim wrongOperator As String = ""
        If SipQueryParser.CheckSyntax(ctrlPhrase.Text, pos, addText) Then
            If FullTextOperatorChecker.CheckOperator(ctrlPhrase.Text, wrongOperator, firstPos, secondPos) = False Then
                ctrlPhrase.Selection.Start = firstPos
                ctrlPhrase.Selection.Length = secondPos - firstPos
                ctrlPhrase.Focus()
                Throw New Exception(LngSelect.LocalisationDb.GetLng(2396) + " (" + """ ... " + wrongOperator + " ... """ + ")")
            End If
        Else
            ctrlPhrase.Selection.Start = pos
            ctrlPhrase.Selection.Length = 1
            Throw New Exception(addText)
        End If
    End Sub

    ''' <summary>
    ''' Always reports the block as not empty, so an empty query is caught by CheckIsValid instead.
    ''' </summary>
    Public Overrides Function CheckIsEmpty() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' The collapsed title is a summary built from the block's field XML; when that summary is
    ''' empty, the expanded title is used.
    ''' </summary>
    Protected Overrides Sub OnCollapse()
        MyBase.OnCollapse()
        meTitleCollapsed = SearchFieldParser.FullTextFP(GetFieldXML, True, True)

        If String.IsNullOrEmpty(meTitleCollapsed) Then
            meTitleCollapsed = meTitleExpand
        End If
        Title = meTitleCollapsed

    End Sub
    Protected Overrides Sub OnExpand()
        MyBase.OnExpand()

        ctrlPhrase.Focus()
    End Sub

    ''' <summary>
    ''' Passes the current text to a new SyntaxHighlighting.Editor instance through ShowEditor.
    ''' </summary>
    Private Sub ctrlPhrase_DoubleClick() Handles ctrlPhrase.DoubleClick
        Dim ed As New SyntaxHighlighting.Editor
        With Me.ctrlPhrase
            ed.ShowEditor(.Text)
        End With

    End Sub

    ''' <summary>
    ''' Only the query text is cleared; the section and behaviour choices keep their state.
    ''' </summary>
    Public Overrides Sub ClearBlock()
        ctrlPhrase.Text = ""
    End Sub

    Protected m_searchBehavoiur As PhraseSearchBehavoiur
    ''' <summary>
    ''' The setter keeps the radio buttons and the base class's chkWholeFam in step with the value.
    ''' Checking a radio button raises its handler, which calls this setter again with the same
    ''' value; the second pass changes no Checked state, so the chain stops there. Family search
    ''' forces whole-family on and locks it, and leaving family search unlocks it and clears it, but
    ''' only when it was locked.
    ''' </summary>
    Public Property SearchBehavoiur() As PhraseSearchBehavoiur
        Get
            Return m_searchBehavoiur
        End Get
        Set(ByVal value As PhraseSearchBehavoiur)
            m_searchBehavoiur = value

            If Not Me.chkSearchSeperated Is Nothing Then chkSearchSeperated.Checked = (value = PhraseSearchBehavoiur.searchSeperated)
            If Not Me.chkSearchMember Is Nothing Then chkSearchMember.Checked = (value = PhraseSearchBehavoiur.searchPatent)
            If Not Me.chkSearchFamily Is Nothing Then chkSearchFamily.Checked = (value = PhraseSearchBehavoiur.SearchFamily)

            If value = PhraseSearchBehavoiur.SearchFamily Then
                If chkWholeFam.Enabled Then
                    chkWholeFam.Checked = True
                    chkWholeFam.Enabled = False
                End If
            Else
                If Not chkWholeFam.Enabled Then
                    chkWholeFam.Enabled = True
                    chkWholeFam.Checked = False
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Each handler only acts when its button becomes checked, so the button losing its check
    ''' cannot overwrite the new behaviour.
    ''' </summary>
    Private Sub chkSearchSeperated_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSearchSeperated.CheckedChanged
        If chkSearchSeperated.Checked Then Me.SearchBehavoiur = PhraseSearchBehavoiur.searchSeperated
    End Sub
    Private Sub chkSearchMember_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSearchMember.CheckedChanged
        If chkSearchMember.Checked Then Me.SearchBehavoiur = PhraseSearchBehavoiur.searchPatent
    End Sub

    Private Sub chkSearchFamily_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSearchFamily.CheckedChanged
        If chkSearchFamily.Checked Then Me.SearchBehavoiur = PhraseSearchBehavoiur.SearchFamily
    End Sub

    ''' <summary>
    ''' Sends the query and the separated flag to the server's explain process, which returns a
    ''' SearchPlan document. That document is printed one line per entry: searches as "idx = query",
    ''' operators as "idx = r1 op r2" (for example "3 = 1 AND 2"), followed by any error texts. A
    ''' non-zero error code throws with the returned text as the message, and the button handler
    ''' shows that message.
    ''' </summary>
    Private Sub ExplainPlan()
        Dim XmlMgr As New Common.Data.XML.Manager
        XmlMgr.AddTable("info")
        XmlMgr.AddField("query")
        XmlMgr.AddField("searchSeperated")
        XmlMgr.AddNew()
        XmlMgr.ValStr("query") = Me.ctrlPhrase.Text
        ' True only for separated search; member and family search both send False.
        XmlMgr.ValBool("searchSeperated") = Me.SearchBehavoiur = PhraseSearchBehavoiur.searchSeperated
        Dim retXml As String = ""
        Dim err As Integer
        VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.Type.SRV_ExplainQuery, XmlMgr.ToString, retXml, err)
        If err = 0 Then
            Dim planStr As New System.Text.StringBuilder


            Dim xmlDoc As New System.Xml.XmlDocument
            xmlDoc.LoadXml(retXml)

            For Each srch As System.Xml.XmlNode In xmlDoc.SelectNodes("/SearchPlan/Search")
                Dim i As Integer = Integer.Parse(srch.SelectSingleNode("idx").InnerText)
                Dim q As String = srch.SelectSingleNode("query").InnerText
                planStr.AppendLine(i.ToString & " = " & q)
            Next

            For Each ops As System.Xml.XmlNode In xmlDoc.SelectNodes("/SearchPlan/Operator")
                Dim i As Integer = Integer.Parse(ops.SelectSingleNode("idx").InnerText)
                Dim r1 As String = ops.SelectSingleNode("r1").InnerText
                Dim r2 As String = ops.SelectSingleNode("r2").InnerText

                Dim op As String = ops.SelectSingleNode("operator").InnerText
                planStr.AppendLine(i.ToString & " = " & r1 & " " & op & " " & r2)
            Next
            For Each er As System.Xml.XmlNode In xmlDoc.SelectNodes("/SearchPlan/Error")
                Dim txt As String = er.InnerText
                planStr.AppendLine(txt)
            Next

            Dim frm As New Form
            Dim txtBox As New TextBox
            txtBox.Dock = DockStyle.Fill
            txtBox.Multiline = True
            frm.Controls.Add(txtBox)

            txtBox.Text = planStr.ToString
            ' ShowDialog blocks until the window is closed; the form is then disposed, because a
            ' form shown modally is not disposed automatically when it closes.
            frm.ShowDialog()
            frm.Dispose()

        Else
            Throw New Exception(retXml)

        End If

    End Sub

End Class
