' A simple-search block where the user types a full-text phrase into a syntax-highlighting editor
' and ticks which text areas it applies to: title, abstract, claims and description.
' CreateControls builds the editor inside a panel, plus four checkboxes, and AddControls hands
' them to the base block, which then calls the overridden hooks. The phrase and the checkboxes are
' the state shared by the other methods. MakeGlobXML saves them as a "text" column holding d1 (the
' phrase), d2 (the area letters) and wholefam, and OpenGlobal reads the same attributes back.
' GetSearch turns the same state into a TextSearch with flag bits.
Imports SearchArea.Common
Imports Common.Diagnostics

Public Class SSBPhrase
    Inherits BaseSimpleSearchBlock
    Private WithEvents ctrlPhrase As ScintillaNET.Scintilla
    Private ctrlPhrasePnl As Panel
    Private chkTitle As CheckBox
    Private chkAbst As CheckBox
    Private chkClm As CheckBox
    Private chkDsc As CheckBox
    Private meQueryParser As Object = Nothing

    Public Overrides Sub InitBlock()
        MyBase.InitBlock()
        meTitleExpand = LngSelect.LocalisationDb.GetLng(326)
        meTitleCollapsed = meTitleExpand
        Me.Title = "Simple" & meTitleExpand
        Me.lblTitle.Text = meTitleExpand
        lblImg.Image = My.Resources.ui_text_area
        meHelpLinkKey = "G_Lnk_Help_SBPhrase"

    End Sub

    ''' <summary>
    ''' The example box goes inside the phrase panel and is brought to the front, so it lies over
    ''' the editor as a placeholder until the user clicks it.
    ''' </summary>
    Protected Overrides Sub SetExampleText(ctrlExampleText As TextBox)
        ctrlExampleText.AllowDrop = True
        ctrlExampleText.Size = New Size(64, 64)
        ctrlExampleText.Location = New Point(155, 28)
        ctrlExampleText.Text = "fuel and cell"
        Me.ctrlPhrasePnl.Controls.Add(ctrlExampleText)
        ctrlExampleText.BringToFront()
    End Sub

    ''' <summary>
    ''' Before CreateControls has run, the getter returns an empty string and the setter does
    ''' nothing.
    ''' </summary>
    Public Property Phrase() As String
        Get
            If ctrlPhrase Is Nothing Then
                Return ""
            End If

            Return ctrlPhrase.Text
        End Get
        Set(value As String)
            If Not ctrlPhrase Is Nothing Then
                ctrlPhrase.Text = value
            End If
        End Set
    End Property

    Protected Overrides Sub CreateControls()
        Dim e As SyntaxHighlighting.Editor
        ' The panel starts one pixel wide; OnLayoutPerformed later stretches it to the block width
        ' minus 162. For example, a block 700 wide gives a panel 538 wide.
        ctrlPhrasePnl = CType(MakeCtrl(New Panel, "ctrlPhrasePnl", New Size(1, 50), New Point(155, 28), 0), Panel)

        e = New SyntaxHighlighting.Editor
        ctrlPhrase = e.GetNewEditor

        Me.ctrlPhrasePnl.Controls.Add(ctrlPhrase)

        chkTitle = CType(MakeCtrl(New CheckBox, "chkTitle", New Size(120, 15), New Point(155, 8), 73), CheckBox)
        chkAbst = CType(MakeCtrl(New CheckBox, "chkAbst", New Size(120, 15), New Point(275, 8), 81), CheckBox)
        chkClm = CType(MakeCtrl(New CheckBox, "chkClm", New Size(120, 15), New Point(395, 8), 2137), CheckBox)
        chkDsc = CType(MakeCtrl(New CheckBox, "chkDsc", New Size(120, 15), New Point(495, 8), 65), CheckBox)
        ' Title, abstract and claims start checked and description does not, so a fresh block
        ' searches those three areas.
        chkTitle.Checked = True
        chkAbst.Checked = True
        chkClm.Checked = True
        chkDsc.AutoSize = True
        chkClm.AutoSize = True
        chkAbst.AutoSize = True
        chkTitle.AutoSize = True
        ' A label starting with "zusamm" (ignoring case and surrounding spaces) is replaced by the
        ' shorter "Zusammenf.".
        If chkAbst.Text.Trim.ToLower.StartsWith("zusamm") Then
            chkAbst.Text = "Zusammenf."
        End If
        ctrlPhrase.AllowDrop = True
    End Sub

    Protected Overrides Sub AddControls()
        AddControl(ctrlPhrasePnl)
        AddControl(chkTitle)
        AddControl(chkAbst)
        AddControl(chkClm)
        AddControl(chkDsc)
    End Sub

    Private Sub ctrlPhrase_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ctrlPhrase.DragEnter
        ' Every drag is accepted on entry; DragDrop decides what to do with the data.
        e.Effect = DragDropEffects.All
    End Sub

    Private Sub ctrlPhrase_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ctrlPhrase.DragDrop
        ' Plain text replaces the whole phrase. Data in the "search_phrase" format is wrapped in
        ' parentheses and appended instead.
        If e.Data.GetDataPresent(DataFormats.Text) = True Then
            ctrlPhrase.Text = CType(e.Data.GetData(DataFormats.Text), String)
            Exit Sub
        ElseIf e.Data.GetDataPresent("search_phrase") = True Then
            Dim trimTxt As String = ctrlPhrase.Text
            trimTxt = trimTxt.Trim
            If String.IsNullOrEmpty(trimTxt) Then
                ctrlPhrase.Text = "(" + e.Data.GetData("search_phrase") + ")"
            Else
                Dim AndText As String = " "
                ' The last word is whatever follows the last whitespace or ")". With no such
                ' character, LastIndexOfAny gives -1, so the whole text counts as the last word.
                ' If the text ends with ")", the last word is empty.
                Dim lastWord As String = trimTxt.Substring(trimTxt.LastIndexOfAny(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf, ")"c}) + 1).ToLower
                ' "fuel or" plus a dropped "cell" gives "fuel or (cell)", while "fuel" gives "fuel
                ' AND (cell)". The test ignores case because lastWord was lowered.
                If Not (lastWord = "and" Or lastWord = "or") Then
                    AndText = " AND "
                End If
                ctrlPhrase.Text = trimTxt + AndText + "(" + e.Data.GetData("search_phrase") + ")"
            End If
            Exit Sub
        End If


    End Sub


    Public Overrides Sub SetFocus()
        ctrlPhrase.Focus()
    End Sub

    Protected Overrides Sub OnLayoutPerformed()
        MyBase.OnLayoutPerformed()
        If Not ctrlPhrasePnl Is Nothing Then ctrlPhrasePnl.Width = Me.Width - 162
        If Not ctrlPhrase Is Nothing Then
            ' causes wordwrap to kick in.
            ctrlPhrase.Text = ctrlPhrase.Text
        End If
    End Sub

    ''' <summary>
    ''' Walks the XML tree depth-first and appends to inText. For "val" and "op" nodes it appends
    ''' their "val" attribute. For a "brk" node it puts " (" before its children and " )" after
    ''' them.
    ''' </summary>
    Private Sub MakeText(ByVal parNde As Xml.XmlNode, ByRef inText As String)
        If parNde Is Nothing Then
            Exit Sub
        End If
        ' Every node visited must carry a "val" attribute, because it is read before the node name
        ' is checked.
        Dim parTyp As String = parNde.Attributes.GetNamedItem("val").Value
        If parNde.Name.ToLower = "val" Then
            inText = inText & " " & parTyp
        ElseIf parNde.Name.ToLower = "op" Then
            inText = inText & " " & parTyp
        ElseIf parNde.Name.ToLower = "brk" Then
            inText = inText & " ("
        End If

        Dim sN As Xml.XmlNode
        For Each sN In parNde
            MakeText(sN, inText)
        Next

        If parNde.Name.ToLower = "brk" Then
            inText = inText & " )"
        End If
    End Sub

    ''' <summary>
    ''' Expects the first child of the document root to be the saved column. It reads d1 as the
    ''' phrase and d2 as the area letters; for example, "TAD" checks title, abstract and description
    ''' and unchecks claims.
    ''' </summary>
    Protected Overrides Sub OpenGlobal(xDoc As System.Xml.XmlDocument, isSearchTest As Boolean)
        Dim txt As String = ""
        Dim nde As Xml.XmlNode = xDoc.FirstChild
        ' If wholefam is absent, IncludeWholeFam keeps its current value.
        If nde.FirstChild.Attributes.GetNamedItem("wholefam") IsNot Nothing Then
            IncludeWholeFam = nde.FirstChild.Attributes.GetNamedItem("wholefam").Value.Equals("1")
        End If
        txt = nde.FirstChild.Attributes.GetNamedItem("d1").Value
        Dim tArea As String = nde.FirstChild.Attributes.GetNamedItem("d2").Value


        chkTitle.Checked = tArea.Contains("T")
        chkAbst.Checked = tArea.Contains("A")
        chkClm.Checked = tArea.Contains("C")
        chkDsc.Checked = tArea.Contains("D")
        ctrlPhrase.Text = txt
    End Sub

    ''' <summary>
    ''' Returns d1 of the last "col" child of the root, or "" when there is none. Any load or
    ''' attribute error is reported and also gives "".
    ''' </summary>
    Public Shared Function GetTextFromXML(inXml As String) As String
        Try
            Dim xDoc As New Xml.XmlDocument
            Dim outTxt As String = ""
            xDoc.LoadXml(inXml)
            Dim nde As Xml.XmlNode = xDoc.FirstChild
            For Each cde In nde.ChildNodes
                If cde.Name = "col" Then
                    outTxt = cde.Attributes.GetNamedItem("d1").Value

                End If
            Next
            Return outTxt
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            Return ""
        End Try
    End Function


    Protected Overrides Sub MakeGlobXML(prs As Parse, pos As Integer, makeShort As Boolean)
        ' AddBrk opens a "ftfp" bracket at pos, and the CloseBrk at the end must pair with it.
        prs.xmlSrch.AddBrk(pos, "ftfp")
        ' Letters are added in the fixed order T, A, C, D, so title plus claims gives "TC".
        ' OpenGlobal decodes this with Contains.
        Dim toDoAttrib As String = ""
        If chkTitle.Checked Then
            toDoAttrib = toDoAttrib & "T"
        End If
        If chkAbst.Checked Then
            toDoAttrib = toDoAttrib & "A"
        End If
        If chkClm.Checked Then
            toDoAttrib = toDoAttrib & "C"
        End If
        If chkDsc.Checked Then
            toDoAttrib = toDoAttrib & "D"
        End If
        AddSrchAttribute(prs, "text", toDoAttrib, ctrlPhrase.Text)


        prs.xmlSrch.CloseBrk()
    End Sub

    Public Overrides Function GetSearch() As SearchBase

        ' The area flags are ORed onto the Type that TextSearch starts with, one bit per checked
        ' box.
        Dim rVal As New TextSearch()
        rVal.Text = ctrlPhrase.Text
        If chkTitle.Checked Then
            rVal.Type = rVal.Type Or TextSearch.TextSearchType.title
        End If
        If chkAbst.Checked Then
            rVal.Type = rVal.Type Or TextSearch.TextSearchType.abst
        End If
        If chkClm.Checked Then
            rVal.Type = rVal.Type Or TextSearch.TextSearchType.claim
        End If
        If chkDsc.Checked Then
            rVal.Type = rVal.Type Or TextSearch.TextSearchType.description
        End If

        Return rVal
    End Function


    Private Sub AddSrchAttribute(prs As Parse, colName As String, textString As String, queryIn As String)
        ' AddCol opens a column and the attributes that follow attach to it until CloseCol. Adding
        ' an attribute after CloseCol would not belong to this column.
        prs.xmlSrch.AddCol(colName, 1, xmlSearch.compareType.xsDefault)
        prs.xmlSrch.AddMoreAttribute("d1", queryIn)
        prs.xmlSrch.AddMoreAttribute("d2", textString)
        prs.xmlSrch.AddMoreAttribute("wholefam", IncludeWholeFamNum.ToString)
        prs.xmlSrch.CloseCol()
    End Sub

    ''' <summary>
    ''' Failure is signalled by throwing with a localised message. A blank phrase is checked before
    ''' the area selection.
    ''' </summary>
    Protected Overrides Sub CheckIsValid()
        Dim toCheck As Boolean = False
        Dim syntaxErr As String = ""
        Dim firstFound As Long = 0

        If ctrlPhrase.Text.Trim.Length > 0 Then
            If (chkAbst.Checked = False) And (chkClm.Checked = False) And (chkDsc.Checked = False) And (chkTitle.Checked = False) Then
                Throw New Exception(LngSelect.LocalisationDb.GetLng(2349)) '"Please select a search area"
            End If
        Else
            Throw New Exception(LngSelect.LocalisationDb.GetLng(2350)) 'Please enter a search phrase"
        End If


        Dim firstPos As Integer = 0
        Dim toPos As Integer = 0
        Dim opr As String = ""

        If toCheck Then
            If SipQueryParser.CheckSyntax(ctrlPhrase.Text, firstFound, syntaxErr) Then
                If FullTextOperatorChecker.CheckOperator(ctrlPhrase.Text, opr, firstPos, toPos) = False Then
                    ' The offending operator range is selected and the editor is focused before
                    ' throwing, so the user sees where the problem is.
                    ctrlPhrase.Selection.Start = firstPos
                    ctrlPhrase.Selection.Length = toPos - firstPos
                    ctrlPhrase.Focus()
                    Throw New Exception(LngSelect.LocalisationDb.GetLng(2396) & " (" & Chr(34) & " ... " & opr & " ... " & Chr(34) & ")")

                End If

            Else
                ' On a syntax error, the character at the reported position is selected.
                ctrlPhrase.Selection.Start = CInt(firstFound)
                ctrlPhrase.Selection.Length = 1
                Throw New Exception(syntaxErr)
            End If
        End If
    End Sub

    Public Overrides Function CheckIsEmpty() As Boolean
        ' Text made only of whitespace counts as empty here.
        If String.IsNullOrWhiteSpace(ctrlPhrase.Text) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub ctrlPhrase_DoubleClick() Handles ctrlPhrase.DoubleClick
        Dim ed As New SyntaxHighlighting.Editor
        With Me.ctrlPhrase
            ' Passes the current phrase to a separate editor window.
            ed.ShowEditor(.Text)

        End With

    End Sub

    Private Sub ctrlPhrase_LostFocus() Handles ctrlPhrase.LostFocus
        ' The placeholder comes back only when the text is truly empty. A phrase made only of
        ' spaces keeps it hidden.
        If ctrlPhrase.Text.Length = 0 Then ShowExampleText()
    End Sub

    Public Overrides Sub ClearBlock()
        ctrlPhrase.Text = ""
        ShowExampleText()
    End Sub

    Protected Overrides Sub onExampleTextClick()
        ctrlPhrase.Focus()
    End Sub

    Protected Overrides Sub onExampleTextDragEnter()
        ' Processes pending window messages while something is dragged over the example text.
        System.Windows.Forms.Application.DoEvents()
    End Sub
End Class
