' Provides a simple-search block where the user picks a kind of date, an operator (between,
' before, after, equal) and one or two day/month/year dates, and turns that choice into a search
' condition. CreateControls builds the controls and fills the two combo boxes. OpenSearch,
' CheckOption and the operator handler select items by index, so they depend on the order those
' items are added in. MakeGlobXML maps the selected kind to a column name and passes through
' MakeCondXML and GetCompareType into CreateXml, which writes OLE-automation day numbers as d1/d2
' attributes plus MM/dd/yyyy values; GetSearch builds a DateRangeSearch object instead. OpenGlobal
' reads such a condition back into the controls, and both combos are matched by their localised
' text, so the strings from LngSelect must be identical when filling and when reading.
Imports System.Xml
Imports SearchArea.Common
Imports Common.Controls
Imports Common.Diagnostics


''' <summary>
''' Title, image, help key, right panel and the whole-family option come from BaseSimpleSearchBlock;
''' only the date-specific controls and conversions are handled here.
''' </summary>
Public Class SSBPeriod
    Inherits BaseSimpleSearchBlock
    ''' <summary>
    ''' Holds the operator combo and both sets of date fields; its width follows the block in
    ''' OnLayoutPerformed.
    ''' </summary>
    Private pnlPeriod As BasePanel
    ''' <summary>
    ''' Kind of date; AddControls places it directly on the block rather than in pnlPeriod, and its
    ''' selected text is read back in MakeGlobXML and GetSearch.
    ''' </summary>
    Private WithEvents cBxKindOfDate As ComboBox
    ''' <summary>
    ''' Operator; index 0 is Between, the only operator that uses the second date fields.
    ''' </summary>
    Private WithEvents cBxOperatorDate As ComboBox

    Private lblBetween As Label

    Private lblDay As Label
    Private lblMonth As Label
    Private lblYear As Label
    ''' <summary>
    ''' First date, used by every operator and the only date that CheckIsEmpty looks at.
    ''' </summary>
    Private txtDay As SipFlatTextBox
    Private txtMonth As SipFlatTextBox
    Private txtYear As SipFlatTextBox

    Private lblDay1 As Label
    Private lblMonth1 As Label
    Private lblYear1 As Label
    ''' <summary>
    ''' Second date, read only when the operator is Between and disabled otherwise by
    ''' SetBetweenDate.
    ''' </summary>
    Private txtDay1 As SipFlatTextBox
    Private txtMonth1 As SipFlatTextBox
    Private txtYear1 As SipFlatTextBox

    Public Overrides Sub InitBlock()
        MyBase.InitBlock()
        meTitleExpand = LngSelect.LocalisationDb.GetLng(1769) 'Date
        meTitleCollapsed = meTitleExpand
        ' Title gets a "Simple" prefix while the visible label shows the bare localised text.
        Me.Title = "Simple" + meTitleExpand

        lblTitle.Text = meTitleExpand
        lblImg.Image = My.Resources.calendar_day

        meHelpLinkKey = "G_Lnk_Help_SBPeriod"

        pnlRight.BringToFront()
    End Sub

    Protected Overrides Sub SetSize(ByVal inSmallHeight As Integer, ByVal inBigHeight As Integer)
        ' The requested big height is ignored; this block always asks for 60 as its big height.
        MyBase.SetSize(inSmallHeight, 60)
    End Sub


    'Init combobox with dates
    Private Sub InitComboBox()
        ' Item order matters: CheckOption and OpenSearch select kinds by index (0 publication
        ' through 4 the generic date), so reordering here breaks the reloading of saved searches.
        cBxKindOfDate.Items.Add(LngSelect.LocalisationDb.GetLng(1863)) 'Publication date
        cBxKindOfDate.Items.Add(LngSelect.LocalisationDb.GetLng(2679)) 'Filed date
        cBxKindOfDate.Items.Add(LngSelect.LocalisationDb.GetLng(1862)) 'Priority date
        cBxKindOfDate.Items.Add(LngSelect.LocalisationDb.GetLng(2228)) 'Grant publication date
        cBxKindOfDate.Items.Add(LngSelect.LocalisationDb.GetLng(190)) 'Date
        cBxKindOfDate.SelectedItem = cBxKindOfDate.Items(0)

        ' Operator order is also fixed: index 0 Between, 1 before, 2 after, 3 equal, as relied on
        ' by cBxOperatorDate_TextChanged, MakeCondXML and OpenSearch.
        cBxOperatorDate.Items.Add(LngSelect.LocalisationDb.GetLng(1866)) 'Between
        cBxOperatorDate.Items.Add(LngSelect.LocalisationDb.GetLng(1867)) 'defore
        cBxOperatorDate.Items.Add(LngSelect.LocalisationDb.GetLng(1868)) 'after
        cBxOperatorDate.Items.Add(LngSelect.LocalisationDb.GetLng(1869)) 'equal
        ' Selecting here already raises cBxOperatorDate.TextChanged before the second date fields
        ' exist; SetBetweenDate tolerates that.
        cBxOperatorDate.SelectedItem = cBxOperatorDate.Items(0)
    End Sub


    Protected Overrides Sub CreateControls()
        pnlPeriod = Me.MakeCtrl(New BasePanel(True, False, False), "pnlSelect", New Size(450, 44), New Point(155, 8), 0)
        pnlPeriod.BorderStyle = BorderStyle.None
        pnlPeriod.ActiveBackgroundColor = Color.FromArgb(235, 235, 235)

        cBxKindOfDate = Me.MakeCtrl(New ComboBox, "cBxKindOfDate", New Size(140, 25), New Point(10, 30), "")
        cBxOperatorDate = Me.MakeCtrl(New ComboBox, "cBxOperatorDate", New Size(110, 25), New Point(5, 22), "")
        ' Called before the date fields are created, so the handler it triggers finds lblDay1
        ' still Nothing.
        Me.InitComboBox()


        lblDay = Me.MakeCtrl(New Label, "lblDay", New Size(30, 15), New Point(138, 5), 1597)
        lblMonth = Me.MakeCtrl(New Label, "lblMonth", New Size(30, 15), New Point(188, 5), 1598)
        lblYear = Me.MakeCtrl(New Label, "lblYear", New Size(70, 15), New Point(238, 5), 1599)
        txtDay = Me.MakeCtrl(New SipFlatTextBox, "txtDay", New Size(30, 23), New Point(140, 21), 0)
        txtMonth = Me.MakeCtrl(New SipFlatTextBox, "txtMonth", New Size(30, 23), New Point(190, 21), 0)
        txtYear = Me.MakeCtrl(New SipFlatTextBox, "txtYear", New Size(70, 23), New Point(240, 21), 0)
        lblBetween = Me.MakeCtrl(New Label, "lblBetween", New Size(15, 15), New Point(325, 23), "-")

        lblDay1 = Me.MakeCtrl(New Label, "lblDay2", New Size(30, 15), New Point(353, 5), 1597)
        lblMonth1 = Me.MakeCtrl(New Label, "lblMonth2", New Size(30, 15), New Point(403, 5), 1598)
        lblYear1 = Me.MakeCtrl(New Label, "lblYear2", New Size(70, 15), New Point(453, 5), 1599)
        txtDay1 = Me.MakeCtrl(New SipFlatTextBox, "txtDay2", New Size(30, 23), New Point(353, 21), 0)
        txtMonth1 = Me.MakeCtrl(New SipFlatTextBox, "txtMonth2", New Size(30, 23), New Point(403, 21), 0)
        txtYear1 = Me.MakeCtrl(New SipFlatTextBox, "txtYear2", New Size(70, 23), New Point(453, 21), 0)

        txtDay.Multiline = False
        txtMonth.Multiline = False
        txtYear.Multiline = False
        txtDay1.Multiline = False
        txtMonth1.Multiline = False
        txtYear1.Multiline = False

        pnlPeriod.Controls.Add(lblDay)
        pnlPeriod.Controls.Add(lblMonth)
        pnlPeriod.Controls.Add(lblYear)
        pnlPeriod.Controls.Add(txtDay)
        pnlPeriod.Controls.Add(txtMonth)
        pnlPeriod.Controls.Add(txtYear)
        pnlPeriod.Controls.Add(lblBetween)
        pnlPeriod.Controls.Add(lblDay1)
        pnlPeriod.Controls.Add(lblMonth1)
        pnlPeriod.Controls.Add(lblYear1)
        pnlPeriod.Controls.Add(txtDay1)
        pnlPeriod.Controls.Add(txtMonth1)
        pnlPeriod.Controls.Add(txtYear1)


        ' The kind combo is not in this panel; AddControls places it on the block itself.
        pnlPeriod.Controls.Add(cBxOperatorDate)

        ' All six fields share one validator, which tells day, month and year apart by sender.
        AddHandler txtDay.TextChanged, AddressOf DateField_Changed
        AddHandler txtMonth.TextChanged, AddressOf DateField_Changed
        AddHandler txtYear.TextChanged, AddressOf DateField_Changed
        AddHandler txtDay1.TextChanged, AddressOf DateField_Changed
        AddHandler txtMonth1.TextChanged, AddressOf DateField_Changed
        AddHandler txtYear1.TextChanged, AddressOf DateField_Changed

        ' Between is the default operator, so the second date starts enabled once it exists.
        SetBetweenDate(True)
    End Sub

    ''' <summary>
    ''' TextChanged also fires when the selection is changed by code, e.g. OpenSearch setting
    ''' SelectedIndex, so the second date follows every operator change.
    ''' </summary>
    Private Sub cBxOperatorDate_TextChanged() Handles cBxOperatorDate.TextChanged
        If cBxOperatorDate.SelectedIndex = 0 Then
            SetBetweenDate(True)
        Else
            SetBetweenDate(False)
        End If
    End Sub

    Private Sub SetBetweenDate(ByVal val As Boolean)
        ' Guards against the early call from InitComboBox; the second date controls are created
        ' together, so checking one label stands for all of them.
        If lblDay1 IsNot Nothing Then
            txtDay1.Enabled = val
            txtMonth1.Enabled = val
            txtYear1.Enabled = val
        End If
    End Sub


    Protected Overrides Sub AddControls()
        ' Only these two go onto the block; every other control lives inside pnlPeriod.
        AddControl(pnlPeriod)
        AddControl(cBxKindOfDate)
    End Sub


    Private Sub DateField_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' check the value is between min and max
        Dim curType As Integer = 0
        ' curType is 1 for day, 2 for month, 3 for year, and stays 0 for any other sender.
        If sender Is txtDay Or sender Is txtDay1 Then
            curType = 1
        ElseIf sender Is txtMonth Or sender Is txtMonth1 Then
            curType = 2
        ElseIf sender Is txtYear Or sender Is txtYear1 Then
            curType = 3
        End If
        If DateField.FieldIsValid(sender, curType) Then
            ' sender is an Object, so BackColor is set late-bound; a failing field turns red while
            ' typing, but nothing is blocked until CheckIsValid runs.
            sender.BackColor = Color.White
        Else
            sender.BackColor = Color.Red
        End If
    End Sub


    Protected Overrides Sub MakeGlobXML(ByVal prs As Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
        Dim colName As String = ""
        ' Matches by localised text, so with no match colName stays empty. Priority date maps to
        ' "first" and the generic Date item to "priodat", the inverse of CheckOption.
        If cBxKindOfDate.SelectedItem = LngSelect.LocalisationDb.GetLng(1863) Then 'Publication date
            colName = "pubdat"
        ElseIf cBxKindOfDate.SelectedItem = LngSelect.LocalisationDb.GetLng(2679) Then 'Filed date
            colName = "filed"
        ElseIf cBxKindOfDate.SelectedItem = LngSelect.LocalisationDb.GetLng(1862) Then 'Priority date
            colName = "first"
        ElseIf cBxKindOfDate.SelectedItem = LngSelect.LocalisationDb.GetLng(2228) Then 'Grant publication date
            colName = "fstgrantdat"
        ElseIf cBxKindOfDate.SelectedItem = LngSelect.LocalisationDb.GetLng(190) Then 'Date
            colName = "priodat"
        End If

        MakeCondXML(prs, pos, colName)
    End Sub

    Public Overrides Function GetSearch() As SearchBase
        Dim ds As New DateRangeSearch
        ' Same text mapping as MakeGlobXML but into DateRangeSearch types; with no match Type
        ' keeps its default.
        If cBxKindOfDate.SelectedItem = LngSelect.LocalisationDb.GetLng(1863) Then 'Publication date
            ds.Type = DateRangeSearch.DateRangeSearchType.pubdat
        ElseIf cBxKindOfDate.SelectedItem = LngSelect.LocalisationDb.GetLng(2679) Then 'Filed date
            ds.Type = DateRangeSearch.DateRangeSearchType.filed
        ElseIf cBxKindOfDate.SelectedItem = LngSelect.LocalisationDb.GetLng(1862) Then 'Priority date
            ds.Type = DateRangeSearch.DateRangeSearchType.first
        ElseIf cBxKindOfDate.SelectedItem = LngSelect.LocalisationDb.GetLng(2228) Then 'Grant publication date
            ds.Type = DateRangeSearch.DateRangeSearchType.fstgrantdat
        ElseIf cBxKindOfDate.SelectedItem = LngSelect.LocalisationDb.GetLng(190) Then 'Date
            ds.Type = DateRangeSearch.DateRangeSearchType.priodat
        End If

        ' Unlike MakeCondXML there is no fallback here: non-numeric text or an impossible date
        ' such as 31/2/2020 makes ParseDate throw.
        ds.Date1 = ParseDate(txtYear.Text, txtMonth.Text, txtDay.Text)
        If cBxOperatorDate.SelectedItem = LngSelect.LocalisationDb.GetLng(1866) Then 'Between
            ds.RangeType = DateRangeSearch.DateRangeSearchRangeType.between
            ' Date2 is set only for Between; for the other operators it keeps the DateRangeSearch
            ' default.
            ds.Date2 = ParseDate(txtYear1.Text, txtMonth1.Text, txtDay1.Text)
        ElseIf cBxOperatorDate.SelectedItem = LngSelect.LocalisationDb.GetLng(1869) Then 'Equal
            ds.RangeType = DateRangeSearch.DateRangeSearchRangeType.equalDate1
        ElseIf cBxOperatorDate.SelectedItem = LngSelect.LocalisationDb.GetLng(1867) Then 'Before
            ds.RangeType = DateRangeSearch.DateRangeSearchRangeType.beforeDate1
        ElseIf cBxOperatorDate.SelectedItem = LngSelect.LocalisationDb.GetLng(1868) Then 'After
            ds.RangeType = DateRangeSearch.DateRangeSearchRangeType.afterDate1
        End If
        ds.FullFamily = Me.IncludeWholeFam
        Return ds
    End Function

    Private Function ParseDate(ByVal y As String, ByVal m As String, ByVal d As String) As DateTime
        ' Integer.Parse throws FormatException on empty or non-numeric text, and the DateTime
        ' constructor throws ArgumentOutOfRangeException on e.g. month 13 or day 31 in April.
        Return New DateTime(Integer.Parse(y), Integer.Parse(m), Integer.Parse(d))
    End Function

    Private Sub MakeCondXML(ByVal prs As Parse, ByVal pos As Integer, ByVal colName As String)
        Dim cmp As xmlSearch.compareType = GetCompareType()

        Dim txtDte1 As DateTime
        Dim txtDte2 As DateTime

        'No test on day & month, because we must work with fulltextsearch and invalid date can raise exception
        Try
            ' A date that cannot be built is reported and replaced by FromOADate(0), whose OA
            ' value 0 CreateXml treats as no date.
            txtDte1 = New DateTime(CInt(txtYear.Text), CInt(txtMonth.Text), CInt(txtDay.Text))
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            txtDte1 = System.DateTime.FromOADate(0)
        End Try
        ' Only Between (index 0) reads the second date; every other operator passes OA 0 as the
        ' second date.
        If cBxOperatorDate.SelectedIndex = 0 Then
            Try
                txtDte2 = New DateTime(CInt(txtYear1.Text), CInt(txtMonth1.Text), CInt(txtDay1.Text))
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
                txtDte2 = System.DateTime.FromOADate(0)
            End Try
        Else
            txtDte2 = System.DateTime.FromOADate(0)
        End If
        ' IncludeWholeFamNum ends up in the wholefam attribute, which OpenSearch reads back as "1"
        ' or anything else.
        CreateXml(prs, colName, cmp, txtDte1, txtDte2, Me.IncludeWholeFamNum)
    End Sub

    ''' <summary>
    ''' Builds a standalone Cnd element for callers that have no Parse of their own and returns its
    ''' source text.
    ''' </summary>
    Public Overloads Shared Function CreateXml(ByVal colName As String, ByVal cmp As xmlSearch.compareType, ByVal dte1 As DateTime, ByVal dte2 As DateTime, ByVal withFam As Int64) As String
        Dim prs As New Parse
        prs.CreateXmlEty("Cnd")
        CreateXml(prs, colName, cmp, dte1, dte2, withFam)
        Return prs.GetSource()
    End Function
    Private Overloads Shared Sub CreateXml(ByVal prs As Parse, ByVal colName As String, ByVal cmp As xmlSearch.compareType, ByVal dte1 As DateTime, ByVal dte2 As DateTime, ByVal withFam As Int64)
        prs.xmlSrch.AddBrk(0, colName)
        prs.xmlSrch.AddCol(colName, 0, cmp)
        prs.xmlSrch.AddMoreAttribute("wholefam", withFam.ToString)
        ' ToOADate gives days since 30 Dec 1899 as a Double, kept here as a whole day count; e.g.
        ' 1 Jan 2000 gives 36526. Zero means the date was missing or invalid.
        Dim dVal1 As Int64 = dte1.ToOADate
        Dim dVal2 As Int64 = dte2.ToOADate
        ' With both dates present they are written as d1/d2 in ascending order. Otherwise the
        ' layout depends on the operator: after puts the date in d1 with d2 0, before puts it in
        ' d2 with d1 0 (which OpenSearch relies on), equal repeats it, and anything else writes
        ' both as they are.
        If dVal1 <> 0 And dVal2 <> 0 Then
            'Dates must be in the right order. If the user select a date later than the 2nd date, it inverts the 2 dates
            If dVal1 > dVal2 Then
                ' E.g. 15 Mar 2010 (40252) followed by 1 Jan 2005 (38353) swap to d1 38353 and d2
                ' 40252; the DateTimes swap too, so the text values below also come out in order.
                Dim temp As Int64 = dVal1
                dVal1 = dVal2
                dVal2 = temp
                Dim tempDte As DateTime = dte1
                dte1 = dte2
                dte2 = tempDte
            End If
            prs.xmlSrch.AddMoreAttribute("d1", dVal1)
            prs.xmlSrch.AddMoreAttribute("d2", dVal2)
        ElseIf cmp = xmlSearch.compareType.xsGreaterThan Then
            prs.xmlSrch.AddMoreAttribute("d1", dVal1)
            prs.xmlSrch.AddMoreAttribute("d2", "0")
        ElseIf cmp = xmlSearch.compareType.xsLowerThan Then
            prs.xmlSrch.AddMoreAttribute("d1", "0")
            prs.xmlSrch.AddMoreAttribute("d2", dVal1)
        ElseIf cmp = xmlSearch.compareType.xsEqual Then
            prs.xmlSrch.AddMoreAttribute("d1", dVal1)
            prs.xmlSrch.AddMoreAttribute("d2", dVal1)
        Else
            prs.xmlSrch.AddMoreAttribute("d1", dVal1)
            prs.xmlSrch.AddMoreAttribute("d2", dVal2)
        End If

        ' SDI is the only system that use fulltextsearch for this kind of date => use different format (mm/dd/yyyy www_aa(dd/mm/yyyy))
        Dim strVal As String = dte1.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture)
        strVal = Replace(strVal, ".", "/")
        ' This tests the local dVal2, not the attribute, so only a Between with two valid dates
        ' yields a >= and <= pair; equal, before and after give one value with cmp. The swapped
        ' example above gives 01/01/2005 and 03/15/2010.
        If dVal2 <> 0 Then
            prs.xmlSrch.AddVal(strVal, 0, xmlSearch.compareType.xsGreaterEqual)
            prs.xmlSrch.AddOp("and", 0)
            strVal = dte2.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture)
            strVal = Replace(strVal, ".", "/")
            prs.xmlSrch.AddVal(strVal, 0, xmlSearch.compareType.xsLowerEqual)
        Else
            prs.xmlSrch.AddVal(strVal, 0, cmp)
        End If

        ' Closes in the reverse order of AddBrk and AddCol at the top.
        prs.xmlSrch.CloseCol()
        prs.xmlSrch.CloseBrk()
    End Sub

    Private Function GetCompareType() As xmlSearch.compareType
        ' If no operator text matches, cmp stays at the enum's default value.
        Dim cmp As xmlSearch.compareType
        If cBxOperatorDate.SelectedItem = LngSelect.LocalisationDb.GetLng(1866) Then 'beetween
            cmp = xmlSearch.compareType.xsBetween
        ElseIf cBxOperatorDate.SelectedItem = LngSelect.LocalisationDb.GetLng(1869) Then 'equal
            cmp = xmlSearch.compareType.xsEqual
        ElseIf cBxOperatorDate.SelectedItem = LngSelect.LocalisationDb.GetLng(1867) Then  'Before
            cmp = xmlSearch.compareType.xsLowerThan
        ElseIf cBxOperatorDate.SelectedItem = LngSelect.LocalisationDb.GetLng(1868) Then 'After
            cmp = xmlSearch.compareType.xsGreaterThan
        End If
        Return cmp
    End Function

    ''' <summary>
    ''' isSearchTest is not used; loading is the same either way.
    ''' </summary>
    Protected Overrides Sub OpenGlobal(ByVal xDoc As System.Xml.XmlDocument, ByVal isSearchTest As Boolean)
        OpenSearch(xDoc)
    End Sub

    Private Sub OpenSearch(ByVal xDoc As XmlDocument)
        Dim temp As String = ""
        ' Precondition: the element's first child is the condition written by CreateXml; any other
        ' shape yields Nothing here and fails on the next line.
        Dim xNode As XmlNode = xDoc.FirstChild.FirstChild 'the first child is a cnd ,because it's the first condition of a block

        ' The val attribute carries the column name, which selects the kind of date.
        temp = xNode.Attributes.GetNamedItem("val").Value
        CheckOption(temp)
        ' A missing wholefam attribute leaves IncludeWholeFam as it was; any value other than "1"
        ' clears it.
        If xNode.Attributes.GetNamedItem("wholefam") IsNot Nothing Then
            If xNode.Attributes.GetNamedItem("wholefam").Value.Equals("1") Then
                IncludeWholeFam = True
            Else
                IncludeWholeFam = False
            End If
        End If

        temp = xNode.Attributes("cmp").Value
        Dim date1 As DateTime
        Dim date2 As DateTime

        ' Each cmp code picks the operator index and the attribute to read: code "2" (before)
        ' reads d2 because CreateXml stores a before-date there with d1 0. Setting SelectedIndex
        ' raises the operator handler, which enables or disables the second date.
        If temp = "1" Then
            date1 = DateTime.FromOADate(CType(xNode.Attributes("d1").Value, Double))
            cBxOperatorDate.SelectedIndex = 3
        ElseIf temp = "2" Then
            date1 = DateTime.FromOADate(CType(xNode.Attributes("d2").Value, Double))
            cBxOperatorDate.SelectedIndex = 1
        ElseIf temp = "3" Then
            date1 = DateTime.FromOADate(CType(xNode.Attributes("d1").Value, Double))
            cBxOperatorDate.SelectedIndex = 2
        ElseIf temp = "6" Then
            date1 = DateTime.FromOADate(CType(xNode.Attributes("d1").Value, Double))
            date2 = DateTime.FromOADate(CType(xNode.Attributes("d2").Value, Double))
            cBxOperatorDate.SelectedIndex = 0
        End If

        ' For a cmp code not listed above, date1 stays at DateTime's default, so the fields show
        ' 1/1/1.
        txtDay.Text = date1.Day.ToString
        txtMonth.Text = date1.Month.ToString
        txtYear.Text = date1.Year.ToString

        ' Converting to Double throws for a non-numeric cmp.
        If CType(temp, Double) = 6 Then
            txtDay1.Text = date2.Day.ToString
            txtMonth1.Text = date2.Month.ToString
            txtYear1.Text = date2.Year.ToString
        End If
    End Sub

    Private Sub CheckOption(ByVal inVal As String)
        ' Inverse of the mapping in MakeGlobXML; "famDat", "memDat" and unknown names leave the
        ' current selection unchanged.
        If inVal = "pubdat" Then
            cBxKindOfDate.SelectedIndex = 0
        ElseIf inVal = "filed" Then
            cBxKindOfDate.SelectedIndex = 1
        ElseIf inVal = "priodat" Then
            cBxKindOfDate.SelectedIndex = 4
        ElseIf inVal = "first" Then
            cBxKindOfDate.SelectedIndex = 2
        ElseIf inVal = "fstgrantdat" Then
            cBxKindOfDate.SelectedIndex = 3
        ElseIf inVal = "famDat" Then

        ElseIf inVal = "memDat" Then

        End If
    End Sub

    Protected Overrides Sub CheckIsValid()
        ' Between needs all six fields valid, the other operators only the first three; And
        ' evaluates every check without short-circuiting. Failure is reported by throwing with a
        ' localised message.
        If cBxOperatorDate.SelectedIndex = 0 Then
            If Not (DateField.FieldIsValid(txtDay, 1) And DateField.FieldIsValid(txtDay1, 1) And DateField.FieldIsValid(txtMonth, 2) And DateField.FieldIsValid(txtMonth1, 2) And DateField.FieldIsValid(txtYear, 3) And DateField.FieldIsValid(txtYear1, 3)) Then
                Throw (New Exception(LngSelect.LocalisationDb.GetLng(2348))) 'date format not correct
            End If
        Else
            If Not (DateField.FieldIsValid(txtDay, 1) And DateField.FieldIsValid(txtMonth, 2) And DateField.FieldIsValid(txtYear, 3)) Then
                Throw (New Exception(LngSelect.LocalisationDb.GetLng(2348))) 'date format not correct
            End If
        End If
    End Sub

    Public Overrides Function CheckIsEmpty() As Boolean
        ' Only the first date decides emptiness; a Between with a blank second date counts as
        ' filled and is caught by CheckIsValid instead.
        If String.IsNullOrWhiteSpace(txtDay.Text) Or String.IsNullOrWhiteSpace(txtMonth.Text) Or String.IsNullOrWhiteSpace(txtYear.Text) Then
            Return True
        End If
        Return False
    End Function

    Protected Overrides Sub OnLayoutPerformed()
        MyBase.OnLayoutPerformed()
        If pnlPeriod IsNot Nothing Then
            ' The panel starts at x = 155, so width minus 162 leaves a 7-pixel gap at the right
            ' edge; e.g. an 800-wide block gives a 638-wide panel.
            pnlPeriod.Width = Me.Width - 162
        End If
    End Sub

    Public Overrides Sub ClearBlock()
        ' Clearing the text raises DateField_Changed for each field, so the colours are reset
        ' after the texts.
        txtDay.Text = ""
        txtDay1.Text = ""
        txtMonth.Text = ""
        txtMonth1.Text = ""
        txtYear.Text = ""
        txtYear1.Text = ""
        txtDay.BackColor = Color.White
        txtDay1.BackColor = Color.White
        txtMonth.BackColor = Color.White
        txtMonth1.BackColor = Color.White
        txtYear.BackColor = Color.White
        txtYear1.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' This block has no example text, so both example hooks do nothing.
    ''' </summary>
    Protected Overrides Sub onExampleTextClick()

    End Sub

    Protected Overrides Sub onExampleTextDragEnter()

    End Sub
End Class
