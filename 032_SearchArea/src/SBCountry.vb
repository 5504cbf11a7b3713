' A search block where the user types country codes as free text, or adds them with quick-pick
' buttons or a selection dialog, and then searches by those countries. Each text change splits the
' text into distinct tokens with their character ranges and marks unknown codes red. Codes are
' checked against a shared map from lowercase code to numeric id, built once. When the search is
' saved, unknown tokens are dropped and the remaining ids go into a "cc" column with an "in"
' comparison. When a saved search is opened, the ids are turned back into codes and appended to
' the text.
Imports LngSelect
Imports System.Windows.Forms
Imports Common.Controls
Imports System.Xml
Imports INavOptions
Imports cSearchConverter

Public Class SBCountry
    Inherits BaseSearchBlock

    ''' <summary>
    ''' One token from the text: startPos is the index of its first character and endPos the index
    ''' just past its last, so the token length is endPos - startPos.
    ''' </summary>
    Private Structure typeCC
        Dim cc As String
        Dim startPos As Long
        Dim endPos As Long
    End Structure

    Private WithEvents ctrlCC As SipFlatTextBox
    Private WithEvents btnSelect As SipSimpleButton

    ''' <summary>
    ''' Keys run 1 to 12 in creation order, and the layout loop reads them in that order to place
    ''' the buttons left to right.
    ''' </summary>
    Private ccButtonList As New Dictionary(Of Long, SipSimpleButton)

    Private lblTip As Label


    Private ccLst As List(Of typeCC)

    ''' <summary>
    ''' Shared by all instances; it stays Nothing until the first call to GetOrgCCList fills it.
    ''' </summary>
    Private Shared g_orgCCLst As Dictionary(Of String, Long)

    Public Sub New()
        MyBase.New(False)
    End Sub

    Public Overrides Sub InitBlock()
        MyBase.InitBlock()

        meTitleExpand = LocalisationDb.GetLng(2329)
        meTitleCollapsed = meTitleExpand

        Title = meTitleExpand

        meHelpLinkKey = "G_Lnk_Help_SBCountry"
        GetOrgCCList()
    End Sub

    Protected Overrides Sub SetSize(ByVal inSmallHeight As Integer, ByVal inBigHeight As Integer)
        ' The expanded height is fixed at 135, whatever height is passed in.
        MyBase.SetSize(inSmallHeight, 135)
    End Sub


    Protected Overrides Sub CreateControls()

        lblTip = MakeCtrl(New Label, "lblTib", New Size(140, 40), New Point(9, 50), 1845)

        ctrlCC = MakeCtrl(New SipFlatTextBox, "ctrlCC", New Size(450, 80), New Point(155, 24), 0)


        btnSelect = MakeCtrl(New SipSimpleButton, "btnSelect", _
                       New Size(140, 17), _
                        New Point(9, 24), _
                        47)


        ccButtonList.Add(1, MakeCtrl(New SipSimpleButton, "btnAT", _
                        New Size(25, 20), _
                        New Point(0, 2), _
                        "AT"))
        ccButtonList.Add(2, MakeCtrl(New SipSimpleButton, "btnCA", _
                        New Size(25, 20), _
                        New Point(0, 2), _
                        "CA"))
        ccButtonList.Add(3, MakeCtrl(New SipSimpleButton, "btnCH", _
                        New Size(25, 20), _
                        New Point(0, 2), _
                        "CH"))
        ccButtonList.Add(4, MakeCtrl(New SipSimpleButton, "btnCN", _
                        New Size(25, 20), _
                        New Point(0, 2), _
                        "CN"))
        ccButtonList.Add(5, MakeCtrl(New SipSimpleButton, "btnDE", _
                        New Size(25, 20), _
                        New Point(0, 2), _
                        "DE"))
        ccButtonList.Add(6, MakeCtrl(New SipSimpleButton, "btnEP", _
                        New Size(25, 20), _
                        New Point(0, 2), _
                        "EP"))
        ccButtonList.Add(7, MakeCtrl(New SipSimpleButton, "btnFR", _
                        New Size(25, 20), _
                        New Point(0, 2), _
                        "FR"))
        ccButtonList.Add(8, MakeCtrl(New SipSimpleButton, "btnGB", _
                        New Size(25, 20), _
                        New Point(0, 2), _
                        "GB"))
        ccButtonList.Add(9, MakeCtrl(New SipSimpleButton, "btnJP", _
                        New Size(25, 20), _
                        New Point(0, 2), _
                        "JP"))
        ccButtonList.Add(10, MakeCtrl(New SipSimpleButton, "btnKR", _
                        New Size(25, 20), _
                        New Point(0, 2), _
                        "KR"))
        ccButtonList.Add(11, MakeCtrl(New SipSimpleButton, "btnUS", _
                        New Size(25, 20), _
                        New Point(0, 2), _
                        "US"))
        ccButtonList.Add(12, MakeCtrl(New SipSimpleButton, "btnWO", _
                        New Size(30, 20), _
                        New Point(0, 2), _
                        "WO"))

        ' Count is 12, so this reads key 11, the US button, and gives the select button its height
        ' of 20.
        btnSelect.Height = ccButtonList(ccButtonList.Count - 1).Height


        ' Buttons are packed left to right with a 3-pixel gap, starting at x = 155 below the text
        ' box: AT at 155, CA at 183, CH at 211, and so on in steps of 28 up to WO at 463.
        For ind As Integer = 1 To ccButtonList.Count
            Dim bt As SipSimpleButton = ccButtonList(ind)
            If ind = 1 Then
                bt.Left = 155
            Else
                bt.Left = ccButtonList(ind - 1).Left + ccButtonList(ind - 1).Width + 3
            End If
            bt.Font = New Font(bt.Font.FontFamily, 8, FontStyle.Regular)
            AddHandler bt.Click, AddressOf CountryButton_Click
        Next


    End Sub

    Public Overrides Sub SetFocus()
        ctrlCC.Focus()
    End Sub

    Protected Overrides Sub OnExpand()
        MyBase.OnExpand()
        ctrlCC.Focus()
    End Sub

    Protected Overrides Sub AddControls()
        AddControl(btnSelect)
        AddControl(lblTip)
        AddControl(ctrlCC)

        For Each btn As SipSimpleButton In ccButtonList.Values
            AddControl(btn)
        Next
    End Sub

    ''' <summary>
    ''' Every edit rebuilds ccLst from scratch and repaints the highlighting, so ccLst always
    ''' matches the current text.
    ''' </summary>
    Private Sub ctrlCC_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctrlCC.TextChanged
        MakeCCList(ccLst, ctrlCC.Text)
        CheckCC()
    End Sub

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        ' The dialog gets this block through ccCls and is disposed when it closes.
        Using frm As New FormCountryCode
            frm.ccCls = Me
            frm.ShowDialog()
        End Using
    End Sub


    Private Sub CountryButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The button caption is the country code itself.
        AddCountry(sender.Text)
    End Sub

    ''' <summary>
    ''' Appends an upper-cased code with a "; " separator, so "DE" plus "fr" gives "DE; FR". Setting
    ''' Text raises TextChanged, which re-parses and re-highlights.
    ''' </summary>
    Public Sub AddCountry(ByVal cc As String)
        Dim s As String = ctrlCC.Text.Trim
        cc = cc.ToUpper()

        If s.Length = 0 Then
            s = cc
        Else
            s &= "; " & cc
        End If

        ctrlCC.Text = s
    End Sub

    ''' <summary>
    ''' Built lazily on first use from the configured country code list. Keys are lower-cased and
    ''' trimmed, so lookups elsewhere lower-case the token first. A repeated code in the source list
    ''' would make Dictionary.Add throw.
    ''' </summary>
    Public Shared Function GetOrgCCList() As Dictionary(Of String, Long)
        If g_orgCCLst Is Nothing Then
            Dim st As String
            Dim id As Long
            Dim newLst As Dictionary(Of String, Long)


            newLst = New Dictionary(Of String, Long)
            For Each cc As SIPConst.CountryCode In INavOptions.ExtendedInterface.Default.ConstXml.CountryCodeList
                st = cc.Cc.ToLower().Trim()
                id = cc.CcId
                newLst.Add(st, id)
            Next
            g_orgCCLst = newLst
        End If

        Return g_orgCCLst
    End Function

    ''' <summary>
    ''' Saves the caret and selection, resets the whole text to a white background, then paints the
    ''' range of each unknown token red and restores the saved selection.
    ''' </summary>
    Private Sub CheckCC()
        Dim sSt As Long = ctrlCC.SelectionStart
        Dim sL As Long = ctrlCC.SelectionLength

        ctrlCC.SelectionStart = 0
        ctrlCC.SelectionLength = ctrlCC.Text.Length
        ctrlCC.SelectionBackColor = Color.White

        Dim lst As Dictionary(Of String, Long) = GetOrgCCList()

        For Each cc As typeCC In ccLst
            If Not lst.ContainsKey(cc.cc.ToLower()) Then
                ctrlCC.SelectionStart = cc.startPos
                ctrlCC.SelectionLength = cc.endPos - cc.startPos

                ctrlCC.SelectionBackColor = Color.Red
            End If
        Next

        ctrlCC.SelectionStart = sSt
        ctrlCC.SelectionLength = sL
    End Sub

    ''' <summary>
    ''' Splits inStr on any run of separators into tokens and replaces inLst with a new list.
    ''' startSep records whether the previous character was a separator. Example: "DE;; fr" gives DE
    ''' (0,2) and fr (5,7). The duplicate check compares exact text, so "de" and "DE" are both kept.
    ''' </summary>
    Private Sub MakeCCList(ByRef inLst As List(Of typeCC), ByVal inStr As String)
        Dim cArr As Char() = inStr.ToCharArray()
        Dim s As New String("")

        Dim foundCC As New List(Of String)

        inLst = New List(Of typeCC)

        Dim ind As Long
        Dim startSep As Boolean = False
        Dim cc As typeCC
        For ind = 0 To cArr.Length - 1
            Dim ch As String = cArr(ind).ToString
            If IsSep(ch) Then
                If Not startSep Then
                    If s.Length <> 0 Then
                        cc.endPos = ind
                        cc.cc = s
                        s = ""
                        If Not foundCC.Contains(cc.cc) Then
                            inLst.Add(cc)
                            foundCC.Add(cc.cc)
                        End If
                    End If
                End If
                startSep = True
            Else
                If startSep Then
                    cc = New typeCC
                    cc.startPos = ind
                    s = cArr(ind).ToString
                Else
                    s &= cArr(ind).ToString
                End If
                startSep = False
            End If
        Next

        ' After the loop ind equals the text length, so a token at the end of the text closes
        ' there.
        If s.Length <> 0 Then
            cc.endPos = ind
            cc.cc = s
            If Not foundCC.Contains(cc.cc) Then
                inLst.Add(cc)
                foundCC.Add(cc.cc)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reverse lookup by linear search over the map. It returns the lower-case key, or an empty
    ''' string if no code has that id.
    ''' </summary>
    Private Function GetCCFromId(ByVal id As Long) As String
        Dim s As String = ""
        Dim lst As Dictionary(Of String, Long) = GetOrgCCList()

        For Each p As KeyValuePair(Of String, Long) In lst
            If p.Value = id Then
                s = p.Key
                Return s
            End If
        Next

        Return s
    End Function

    Private Function IsSep(ByVal c As String) As Boolean
        ' Semicolon, space, comma, CR, LF and tab separate tokens. The comma and space also let
        ' the stored id list be split with the same parser.
        If c = ";" Or c = " " Or c = "," Or c = vbCr Or c = vbLf Or c = vbTab Then
            Return True
        End If
        Return False
    End Function

    Private Sub MakeValidCCList()
        MakeCCList(ccLst, ctrlCC.Text)
        Dim lst As Dictionary(Of String, Long) = GetOrgCCList()

        ' Walks backwards so that RemoveAt does not shift entries that are still to be checked.
        For ind As Long = ccLst.Count - 1 To 0 Step -1

            If Not lst.ContainsKey(ccLst(ind).cc.ToLower()) Then
                ccLst.RemoveAt(ind)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Keeps only known codes and joins their ids, so ids 12 and 34 build ", 12, 34".
    ''' </summary>
    Protected Overrides Sub MakeGlobXML(ByVal prs As DownLoadCommon.Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
        Dim s As String = ""
        Dim id As Long

        MakeValidCCList()

        Dim lst As Dictionary(Of String, Long) = GetOrgCCList()

        For Each cc As typeCC In ccLst
            id = lst(cc.cc.ToLower())
            s &= ", " & id.ToString
        Next


        ' Mid$ from position 2 drops only the leading comma, which gives " 12, 34". An empty list
        ' stays empty.
        s = Mid$(s, 2)

        CreateXml(prs, s, IncludeWholeFamNum)
    End Sub


    ''' <summary>
    ''' Indexes the map directly, so every entry in ccLst must be a known code (as after
    ''' MakeValidCCList); otherwise the lookup throws. Each Long id is narrowed into the Integer
    ''' list.
    ''' </summary>
    Private Sub GetCCList(ByVal lst As List(Of Integer))
        lst.Clear()
        Dim orgLst As Dictionary(Of String, Long) = GetOrgCCList()

        For Each s As typeCC In ccLst
            lst.Add(orgLst(s.cc.ToLower()))
        Next
    End Sub

    ''' <summary>
    ''' Wraps the condition in a new "Cnd" entity and returns the resulting XML text.
    ''' </summary>
    Public Shared Function CreateXml(ByVal rstId As Long, ByVal strCnd As String, ByVal withFam As Long) As String
        Dim p As New DownLoadCommon.Parse

        p.CreateXmlEty("Cnd")

        CreateXml(p, strCnd, withFam)

        Return p.GetSource()
    End Function


    Public Overrides Function GetSearch() As SearchBase
        Dim s As New CountrySearch

        GetCCList(s.ccList)

        s.FullFamily = IncludeWholeFam

        Return s
    End Function

    ''' <summary>
    ''' Writes the column and its attributes inside a "cc" break. The column and break are then
    ''' closed in reverse order of opening.
    ''' </summary>
    Private Shared Sub CreateXml(ByVal prs As DownLoadCommon.Parse, ByVal strCnd As String, ByVal withFam As Long)
        prs.xmlSrch.AddBrk(0, "cc")
        prs.xmlSrch.AddCol("cc", 0, xmlSearch.compareType.xsIn)

        prs.xmlSrch.AddMoreAttribute("cclst", strCnd)
        prs.xmlSrch.AddMoreAttribute("wholefam", withFam.ToString())

        prs.xmlSrch.CloseCol()
        prs.xmlSrch.CloseBrk()
    End Sub


    ''' <summary>
    ''' Expects the condition node as the first child of the document's first child. wholefam "1"
    ''' sets the flag, any other value clears it, and a missing attribute leaves the flag unchanged.
    ''' </summary>
    Protected Overrides Sub OpenGlobal(ByVal xDoc As XmlDocument, ByVal isSearchTest As Boolean)

        Dim lst As List(Of typeCC) = Nothing
        Dim attr As XmlNode
        Dim ccStr As String = ""

        attr = xDoc.FirstChild.FirstChild

        If attr.Attributes.GetNamedItem("wholefam") IsNot Nothing Then
            If attr.Attributes.GetNamedItem("wholefam").Value.ToString().Equals("1") Then
                IncludeWholeFam = True
            Else
                IncludeWholeFam = False
            End If
        End If

        ccStr = attr.Attributes.GetNamedItem("cclst").Value

        ' The stored id list is split by the same tokenizer, since ", " is a separator there too.
        MakeCCList(lst, ccStr)

        For Each cc As typeCC In lst
            ' Each token must be numeric for CLng. Codes are appended to the existing text, not
            ' put in its place.
            AddCountry(GetCCFromId(CLng(cc.cc)))
        Next
    End Sub

    Protected Overrides Sub OnLayoutPerformed()
        MyBase.OnLayoutPerformed()

        If Not ctrlCC Is Nothing Then
            ' Leaves the 155-pixel left offset plus a 7-pixel right margin.
            ctrlCC.Width = Me.Width - 162
        End If
    End Sub

    Protected Overrides Sub CheckIsValid()
        MakeValidCCList()
        ' A search needs at least one known code; unknown tokens alone fail with a localised
        ' message.
        If ccLst.Count = 0 Then
            Throw New Exception(LocalisationDb.GetLng(2341))
        End If
    End Sub
    ''' <summary>
    ''' The block never reports itself as empty; an empty entry is caught instead by CheckIsValid.
    ''' </summary>
    Public Overrides Function CheckIsEmpty() As Boolean
        Return False
    End Function

    Public Overrides Sub ClearBlock()
        ' Clearing the text raises TextChanged, which empties ccLst.
        ctrlCC.Text = ""
    End Sub

End Class
