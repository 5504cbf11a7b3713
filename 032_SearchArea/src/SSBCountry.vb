' Search block that gathers country codes from three sources: codes typed into a text box,
' quick-pick buttons, and a separate selection form. It turns them into a country search. Every
' text change re-splits the box into ccLst and marks unknown codes red, checking them against
' orgCCLst, a table from lowercase code to id that InitBlock loads once. GetSearch, MakeGlobXML
' and CheckIsValid all first call MakeValidCCList, which re-parses the text and drops unknown
' codes. Saved XML holds the ids as a comma list, and OpenGlobal maps each id back to its code and
' appends it to the box.
Imports System.Windows.Forms
Imports Common.Controls
Imports System.Linq
Imports LngSelect.LocalisationDb
Imports SearchArea.Common
Imports System.Drawing

Public Class SSBCountry
    Inherits BaseSimpleSearchBlock

    Private WithEvents ctrlCC As SipFlatTextBox
    Private WithEvents btnSelect As SipSimpleButton
    ''' <summary>
    ''' Quick-pick buttons keyed from 1 in screen order; the layout loop in CreateControls relies on
    ''' keys 1 to Count with no gaps.
    ''' </summary>
    Private ccButtonList As Dictionary(Of Long, SipSimpleButton) = New Dictionary(Of Long, SipSimpleButton)
    Private lblTip As Label
    ''' <summary>
    ''' Tokens of the current text with their character spans; rebuilt on every text change and
    ''' filtered in place by MakeValidCCList.
    ''' </summary>
    Private ccLst As List(Of typeCC)
    ''' <summary>
    ''' Lowercase, trimmed country code mapped to its numeric id.
    ''' </summary>
    Private orgCCLst As Hashtable

    Public Overrides Sub InitBlock()
        MyBase.InitBlock()
        meTitleExpand = GetLng(2329)
        meTitleCollapsed = meTitleExpand
        ' The title carries a "Simple" prefix, while the label shows the bare localised text.
        Title = "Simple" & meTitleExpand
        lblTitle.Text = meTitleExpand
        lblImg.Image = My.Resources.globe_green
        meHelpLinkKey = "G_Lnk_Help_SBCountry"
        ' Must be filled before codes can be looked up; while the table is empty CheckCC
        ' highlights nothing.
        MakeOrgCCList()
        lblTip.Visible = False
    End Sub

    Protected Overrides Sub SetExampleText(ByVal ctrlExampleText As TextBox)
        ctrlExampleText.Size = New Size(450, 21)
        ctrlExampleText.Location = New Point(155, 26)
        ctrlExampleText.Text = "DE; EP; US"
        ' The example text is hosted inside ctrlCC and brought to front, so it overlays the entry
        ' box until hidden.
        ctrlCC.Controls.Add(ctrlExampleText)
        ctrlExampleText.BringToFront()
    End Sub

    Protected Overrides Sub SetSize(inSmallHeight As Integer, inBigHeight As Integer)
        ' The expanded height is always 56, whatever height is passed in.
        MyBase.SetSize(inSmallHeight, 56)
    End Sub

    Protected Overrides Sub CreateControls()
        lblTip = MakeCtrl(New Label, "lblTib", New Size(140, 40), New Point(9, 48), 1845)
        ctrlCC = MakeCtrl(New SipFlatTextBox, "ctrlCC", New Size(450, 21), New Point(155, 26), 0)

        btnSelect = MakeCtrl(New SipSimpleButton, "btnSelect", New Size(140, 17), New Point(10, 26), 47)

        ccButtonList.Add(1, MakeCtrl(New SipSimpleButton, "btnAT", New Size(25, 20), New Point(0, 6), "AT"))
        ccButtonList.Add(2, MakeCtrl(New SipSimpleButton, "btnCA", New Size(25, 20), New Point(0, 6), "CA"))
        ccButtonList.Add(3, MakeCtrl(New SipSimpleButton, "btnCH", New Size(25, 20), New Point(0, 6), "CH"))
        ccButtonList.Add(4, MakeCtrl(New SipSimpleButton, "btnCN", New Size(25, 20), New Point(0, 6), "CN"))
        ccButtonList.Add(5, MakeCtrl(New SipSimpleButton, "btnDE", New Size(25, 20), New Point(0, 6), "DE"))
        ccButtonList.Add(6, MakeCtrl(New SipSimpleButton, "btnEP", New Size(25, 20), New Point(0, 6), "EP"))
        ccButtonList.Add(7, MakeCtrl(New SipSimpleButton, "btnFR", New Size(25, 20), New Point(0, 6), "FR"))
        ccButtonList.Add(8, MakeCtrl(New SipSimpleButton, "btnGB", New Size(25, 20), New Point(0, 6), "GB"))
        ccButtonList.Add(9, MakeCtrl(New SipSimpleButton, "btnJP", New Size(25, 20), New Point(0, 6), "JP"))
        ccButtonList.Add(10, MakeCtrl(New SipSimpleButton, "btnKR", New Size(25, 20), New Point(0, 6), "KR"))
        ccButtonList.Add(11, MakeCtrl(New SipSimpleButton, "btnUS", New Size(25, 20), New Point(0, 6), "US"))
        ccButtonList.Add(12, MakeCtrl(New SipSimpleButton, "btnWO", New Size(30, 20), New Point(0, 6), "WO"))

        ' Keys start at 1, so Count - 1 is key 11, the US button; all quick buttons are 20 high.
        btnSelect.Height = ccButtonList(ccButtonList.Count - 1).Height

        ' Buttons are laid out left to right with a 3 px gap, e.g. AT at 155, CA at 155 + 25 + 3 =
        ' 183, CH at 211.
        For i As Integer = 1 To ccButtonList.Count
            Dim ctrl As SipSimpleButton = ccButtonList(i)
            If i = 1 Then
                ctrl.Left = 155
            Else
                ctrl.Left = ccButtonList(i - 1).Left + ccButtonList(i - 1).Width + 3
            End If

            ctrl.Font = New System.Drawing.Font(ctrl.Font.FontFamily, 8.0F, FontStyle.Regular)
            ' All quick buttons share one handler, which reads the code from the button caption.
            AddHandler ctrl.Click, AddressOf CountryButton_Click
        Next
    End Sub

    Public Overrides Sub SetFocus()
        ctrlCC.Focus()
    End Sub

    Protected Overrides Sub AddControls()
        AddControl(btnSelect)
        AddControl(lblTip)
        AddControl(ctrlCC)

        For Each ctrl As SipSimpleButton In ccButtonList.Values
            AddControl(ctrl)
        Next
    End Sub

    ''' <summary>
    ''' A second handler below also handles TextChanged, so both run on each edit.
    ''' </summary>
    Private Sub ctrlCC_TextChanged(sender As Object, e As EventArgs) Handles ctrlCC.TextChanged
        MakeCCList(ccLst, ctrlCC.Text)
        CheckCC()
    End Sub

    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        ' The dialog gets a reference to this block; Using disposes it once ShowDialog returns.
        Using frmCSn As New FormCountryCode()
            frmCSn.ccClsS = Me
            frmCSn.ShowDialog()
        End Using
        HideExampleText()
    End Sub

    Private Sub CountryButton_Click(sender As Object, e As EventArgs)
        AddCountry(sender.Text)
        HideExampleText()
    End Sub

    ''' <summary>
    ''' Setting Text fires TextChanged, so each added code is re-parsed and checked at once. The
    ''' code is uppercased and joined with "; ", e.g. "DE" then "ep" gives "DE; EP".
    ''' </summary>
    Public Sub AddCountry(cc As String)
        Dim strTmp As String
        strTmp = ctrlCC.Text.Trim

        cc = cc.ToUpper
        If strTmp.Length = 0 Then
            strTmp = cc
        Else
            strTmp = strTmp & "; " & cc
        End If

        ctrlCC.Text = strTmp
    End Sub

    Private Sub MakeOrgCCList()
        Dim strT As String
        Dim l As Long
        orgCCLst = New Hashtable
        Dim ccLst As List(Of INavOptions.SIPConst.CountryCode) = INavOptions.ExtendedInterface.Default.ConstXml.CountryCodeList

        For Each cc As INavOptions.SIPConst.CountryCode In ccLst
            strT = cc.Cc.ToLower.Trim
            l = cc.CcId
            ' Hashtable.Add throws if the country list holds the same code twice after
            ' lowercasing.
            orgCCLst.Add(strT, l)
        Next
    End Sub

    ''' <summary>
    ''' Saves the caret and selection, paints the whole text white, then paints each unknown token
    ''' red and restores the selection. The user's caret is not moved.
    ''' </summary>
    Private Sub CheckCC()
        Dim selLen As Long
        Dim selPos As Long

        selPos = ctrlCC.SelectionStart
        selLen = ctrlCC.SelectionLength
        ctrlCC.SelectionStart = 0
        ctrlCC.SelectionLength = ctrlCC.Text.Length

        ctrlCC.SelectionBackColor = Drawing.Color.White

        If orgCCLst.Count > 0 Then
            For Each t As typeCC In ccLst
                ' The Hashtable indexer returns Nothing for a missing key, which marks the code as
                ' unknown.
                If (orgCCLst(t.cc.ToLower) Is Nothing) Then
                    ctrlCC.SelectionStart = t.startPos
                    ctrlCC.SelectionLength = t.endPos - t.startPos
                    ctrlCC.SelectionBackColor = Drawing.Color.Red
                End If
            Next
        End If

        ctrlCC.SelectionStart = selPos
        ctrlCC.SelectionLength = selLen
    End Sub

    ''' <summary>
    ''' Span of one token: startPos is inclusive and endPos exclusive, as character indices into the
    ''' text.
    ''' </summary>
    Private Structure typeCC
        Public cc As String
        Public startPos As Long
        Public endPos As Long
    End Structure

    ''' <summary>
    ''' Splits on IsSep characters, so runs of separators count as one. Duplicates are dropped by
    ''' exact, case-sensitive match, so "de" and "DE" are both kept. Example: "DE; EP" gives DE at
    ''' 0-2 and EP at 4-6.
    ''' </summary>
    Private Sub MakeCCList(ByRef inLst As List(Of typeCC), inStr As String)
        Dim arr() As Char = inStr.ToCharArray
        Dim t As String = ""
        Dim found As Boolean
        Dim lst As List(Of String) = New List(Of String)
        Dim tmp As typeCC
        Dim i As Long

        ' Replaces the caller's list through ByRef rather than clearing it.
        inLst = New List(Of typeCC)

        For i = 0 To arr.Length - 1
            If IsSep(arr(i).ToString) Then
                ' found is True while the previous character was a separator, so only the first
                ' separator of a run closes a token.
                If found = False AndAlso t.Length <> 0 Then
                    tmp.endPos = i
                    tmp.cc = t
                    t = ""

                    If lst.Contains(tmp.cc) = False Then
                        inLst.Add(tmp)
                        lst.Add(tmp.cc)
                    End If
                End If
                found = True
            Else
                If found = True Then
                    tmp = New typeCC
                    tmp.startPos = i
                    t = arr(i).ToString
                Else
                    t &= arr(i).ToString
                End If
                found = False
            End If
        Next

        ' After a completed For loop, i equals the array length, which becomes the exclusive end
        ' of a trailing token.
        If t.Length <> 0 Then
            tmp.endPos = i
            tmp.cc = t
            If lst.Contains(tmp.cc) = False Then
                inLst.Add(tmp)
                lst.Add(tmp.cc)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Linear reverse lookup; returns the lowercase code, or an empty string when no entry has that
    ''' id.
    ''' </summary>
    Private Function GetCCFromId(id As Long) As String
        Dim s As String = ""
        Dim de As DictionaryEntry

        For Each de In orgCCLst
            If de.Value = id Then
                s = de.Key
                Exit For
            End If
        Next
        Return (s)
    End Function

    Private Function IsSep(c As String) As Boolean
        If c = ";" Or c = " " Or c = "," Or _
           c = Chr(13) Or c = Chr(10) Or c = Chr(9) Then
            Return (True)
        End If

        Return (False)
    End Function

    Private Sub MakeValidCCList()
        MakeCCList(ccLst, ctrlCC.Text)

        ' Walks backwards so RemoveAt does not shift entries not yet visited.
        For i As Long = ccLst.Count - 1 To 0 Step -1
            If orgCCLst(ccLst(i).cc.ToLower) Is Nothing Then
                ccLst.RemoveAt(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills the caller's list with the ids of the recognised codes, in typed order.
    ''' </summary>
    Private Sub GetList(lst As List(Of Integer))
        MakeValidCCList()
        lst.Clear()

        For Each t As typeCC In ccLst
            lst.Add(orgCCLst(t.cc.ToLower))
        Next
    End Sub

    Protected Overrides Sub MakeGlobXML(prs As Parse, pos As Integer, makeShort As Boolean)
        Dim l As Long
        Dim strT As String = ""

        MakeValidCCList()
        For Each t As typeCC In ccLst
            l = orgCCLst(t.cc.ToLower)
            strT = strT & ", " & l.ToString
        Next
        ' Mid from position 2 drops only the leading comma: ids 5 and 7 give ", 5, 7" and then "
        ' 5, 7". The leading space is harmless because MakeCCList treats it as a separator.
        strT = Mid(strT, 2)

        CreateXml(prs, strT, IncludeWholeFamNum)
    End Sub

    ''' <summary>
    ''' Builds a standalone "Cnd" entity holding only this country condition and returns its XML
    ''' source.
    ''' </summary>
    Public Shared Function CreateXml(rstId As Long, strCnd As String, withFam As Long) As String
        Dim prs As Parse = New Parse
        prs.CreateXmlEty("Cnd")
        CreateXml(prs, strCnd, withFam)
        Return (prs.GetSource)
    End Function

    ''' <summary>
    ''' The column opens inside the "cc" bracket and must close before it.
    ''' </summary>
    Private Shared Sub CreateXml(prs As Parse, strCnd As String, withFam As Long)
        prs.xmlSrch.AddBrk(0, "cc")
        prs.xmlSrch.AddCol("cc", 0, xmlSearch.compareType.xsIn)
        prs.xmlSrch.AddMoreAttribute("cclst", strCnd)
        prs.xmlSrch.AddMoreAttribute("wholefam", withFam.ToString)
        prs.xmlSrch.CloseCol()
        prs.xmlSrch.CloseBrk()
    End Sub

    Public Overrides Function GetSearch() As SearchBase
        Dim src As CountrySearch
        src = New CountrySearch()

        GetList(src.ccList)
        src.FullFamily = IncludeWholeFam

        Return (src)
    End Function

    Protected Overrides Sub OpenGlobal(xDoc As Xml.XmlDocument, isSearchTest As Boolean)
        Dim lst As List(Of typeCC) = Nothing
        Dim xn As Xml.XmlNode
        Dim strT As String = ""

        ' Expects the condition element as the first child of the root. Without a "cclst"
        ' attribute the read of Value below fails.
        xn = xDoc.FirstChild.FirstChild
        If xn.Attributes.GetNamedItem("wholefam") IsNot Nothing Then
            ' Only "1" enables the whole family; any other value disables it; a missing attribute
            ' leaves the setting unchanged.
            If xn.Attributes.GetNamedItem("wholefam").Value.Equals("1") Then
                IncludeWholeFam = True
            Else
                IncludeWholeFam = False
            End If
        End If

        strT = xn.Attributes.GetNamedItem("cclst").Value

        MakeCCList(lst, strT)
        ' Each token is an id, converted to Long for the lookup. Codes are appended to any
        ' existing text, not replacing it.
        For Each t As typeCC In lst
            AddCountry(GetCCFromId(t.cc))
        Next
    End Sub

    Protected Overrides Sub OnLayoutPerformed()
        MyBase.OnLayoutPerformed()
        If ctrlCC IsNot Nothing Then
            ' The box starts at x = 155, so this leaves a 7 px right margin.
            ctrlCC.Width = Me.Width - 162
        End If
    End Sub

    Protected Overrides Sub CheckIsValid()
        MakeValidCCList()
        If ccLst.Count = 0 Then
            Throw New Exception(GetLng(2341))
        End If
    End Sub

    ''' <summary>
    ''' Checks whatever ccLst last held. After a text change that includes unknown codes; after
    ''' MakeValidCCList it holds only known ones.
    ''' </summary>
    Public Overrides Function CheckIsEmpty() As Boolean
        If ccLst Is Nothing Then
            Return (True)
        End If

        If ccLst.Count = 0 Then
            Return (True)
        End If
        Return (False)
    End Function

    Private Sub ctrlCC_LostFocus() Handles ctrlCC.LostFocus
        If ctrlCC.Text.Length = 0 Then
            Me.ShowExampleText()
        End If
    End Sub

    Private Sub ctrlCC_TextChanged() Handles ctrlCC.TextChanged
        If ctrlCC.Text.Length > 0 Then
            HideExampleText()
        End If
    End Sub

    Public Overrides Sub ClearBlock()
        ' Clearing the text fires TextChanged, which leaves ccLst empty.
        ctrlCC.Text = ""
        Me.ShowExampleText()
    End Sub

    Protected Overrides Sub onExampleTextClick()
        ctrlCC.Focus()
    End Sub

    Protected Overrides Sub onExampleTextDragEnter()
    End Sub

End Class
