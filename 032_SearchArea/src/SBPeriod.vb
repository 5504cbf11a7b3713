' Provides a search block for choosing one of five date columns and a comparison (between,
' earlier, later or equal) against one or two dates typed as separate day, month and year fields.
' CreateControls builds every control and must run before any other member, since only it assigns
' the control fields. Each keystroke in a date box is recoloured by DateField_Changed. GetSearch
' turns the selection into a DateRangeSearch. MakeGlobXML passes through MakeCondXML to CreateXml,
' which writes a condition holding OLE Automation date serials in d1/d2 plus MM/dd/yyyy values.
' OpenGlobal reads the same attributes back through OpenSearch to restore the controls.
Imports System.Drawing
Imports System.Windows.Forms
Imports Common.Diagnostics
Imports Gui=IxsaLix
Imports Common.Controls

Public Class SBPeriod
    Inherits BaseSearchBlock

#Region " private members "
    Private pnlPeriod As BasePanel
    Private optPub As RadioButton
    Private optFiled As RadioButton
    Private optFirst As RadioButton
    Private optGrant As RadioButton
    Private optPrio As RadioButton
    Private optFamDb As RadioButton
    Private optPatDb As RadioButton
    Private WithEvents optBetween As RadioButton
    Private WithEvents optEarlier As RadioButton
    Private WithEvents optLater As RadioButton
    Private WithEvents optEq As RadioButton
    Private lblDay As Label
    Private lblMonth As Label
    Private lblYear As Label
    Private lblDay1 As Label
    Private lblMonth1 As Label
    Private lblYear1 As Label
    Private txtDay As SipFlatTextBox
    Private txtMonth As SipFlatTextBox
    Private txtYear As SipFlatTextBox
    Private txtDay1 As SipFlatTextBox
    Private txtMonth1 As SipFlatTextBox
    Private txtYear1 As SipFlatTextBox
#End Region

#Region " Initialization "
    Public Sub New()
        MyBase.New(False)
    End Sub

    Public Overrides Sub InitBlock()
        MyBase.InitBlock()
        ' The title comes from the localisation database by id and is the same whether the block
        ' is expanded or collapsed.
        meTitleExpand = LngSelect.LocalisationDb.GetLng(1769)
        meTitleCollapsed = meTitleExpand
        Me.Title = meTitleExpand
        meHelpLinkKey = "G_Lnk_Help_SBPeriod"
    End Sub
    Protected Overrides Sub SetSize(ByVal inSmallHeight As Integer, ByVal inBigHeight As Integer)
        ' The caller's big height is ignored and fixed at 140, which holds the panel (y 4 to 114)
        ' and the column options stacked down to y 112.
        MyBase.SetSize(inSmallHeight, 140)
    End Sub

    Protected Overrides Sub CreateControls()

        ' The panel holds the comparison options and both date rows; its width of 450 is replaced
        ' on every layout by OnLayoutPerformed.
        pnlPeriod = MakeCtrl(New BasePanel(True, False, False), "pnlSelect", New Size(450, 110), New Point(155, 4), 0)
        pnlPeriod.BorderStyle = BorderStyle.FixedSingle

        ' Column options are stacked 20 px apart and added to the block itself, not to pnlPeriod.
        ' WinForms groups radio buttons by parent container, so they form a group separate from
        ' the comparison options.
        optPub = MakeCtrl(New RadioButton, "optPub", New Size(140, 20), New Point(10, 10), 1863)
        optFiled = MakeCtrl(New RadioButton, "optFiled", New Size(140, 20), New Point(10, 30), 2679)
        optFirst = MakeCtrl(New RadioButton, "optFirst", New Size(140, 20), New Point(10, 50), 1862)
        optGrant = MakeCtrl(New RadioButton, "optGrant", New Size(140, 20), New Point(10, 70), 2228)
        optPrio = MakeCtrl(New RadioButton, "optPrio", New Size(140, 22), New Point(10, 90), 190)
        ' These two are built without MakeCtrl, hidden, and placed in no container; CheckOption is
        ' the only shown code that checks them.
        optFamDb = New RadioButton()
        optPatDb = New RadioButton()
        optFamDb.Visible = False
        optPatDb.Visible = False
        optBetween = MakeCtrl(New RadioButton, "optBetween", New Size(110, 20), New Point(5, 13), 1866)
        optEarlier = MakeCtrl(New RadioButton, "optEarlier", New Size(110, 20), New Point(5, 33), 1867)
        optLater = MakeCtrl(New RadioButton, "optLater", New Size(110, 20), New Point(5, 53), 1868)
        optEq = MakeCtrl(New RadioButton, "optEq", New Size(110, 20), New Point(5, 73), 1869)

        ' The first date row has labels at y 5 and boxes at y 21. The second row repeats it at y
        ' 54/71 and is the only row switched on and off by SetControlsEnabled.
        lblDay = MakeCtrl(New Label, "lblDay", New Size(30, 15), New Point(138, 5), 1597)
        lblMonth = MakeCtrl(New Label, "lblMonth", New Size(30, 15), New Point(188, 5), 1598)
        lblYear = MakeCtrl(New Label, "lblYear", New Size(70, 15), New Point(238, 5), 1599)

        txtDay = MakeCtrl(New SipFlatTextBox, "txtDay", New Size(30, 23), New Point(140, 21), 0)
        txtMonth = MakeCtrl(New SipFlatTextBox, "txtMonth", New Size(30, 23), New Point(190, 21), 0)
        txtYear = MakeCtrl(New SipFlatTextBox, "txtYear", New Size(70, 23), New Point(240, 21), 0)

        lblDay1 = MakeCtrl(New Label, "lblDay1", New Size(30, 15), New Point(138, 54), 1597)
        lblMonth1 = MakeCtrl(New Label, "lblMonth1", New Size(30, 15), New Point(188, 54), 1598)
        lblYear1 = MakeCtrl(New Label, "lblYear1", New Size(70, 15), New Point(238, 54), 1599)

        txtDay1 = MakeCtrl(New SipFlatTextBox, "txtDay1", New Size(30, 23), New Point(140, 71), 0)
        txtMonth1 = MakeCtrl(New SipFlatTextBox, "txtMonth1", New Size(30, 23), New Point(190, 71), 0)
        txtYear1 = MakeCtrl(New SipFlatTextBox, "txtYear1", New Size(70, 23), New Point(240, 71), 0)

        txtDay.Multiline = False
        txtMonth.Multiline = False
        txtYear.Multiline = False
        txtDay1.Multiline = False
        txtMonth1.Multiline = False
        txtYear1.Multiline = False

        ' Tab order runs day, month, year of the first date, then the same for the second date.
        txtDay.TabIndex = 1
        txtMonth.TabIndex = 2
        txtYear.TabIndex = 3

        txtDay1.TabIndex = 4
        txtMonth1.TabIndex = 5
        txtYear1.TabIndex = 6


        pnlPeriod.Controls.Add(optBetween)
        pnlPeriod.Controls.Add(optEarlier)
        pnlPeriod.Controls.Add(optLater)
        pnlPeriod.Controls.Add(optEq)

        pnlPeriod.Controls.Add(lblDay)
        pnlPeriod.Controls.Add(lblMonth)
        pnlPeriod.Controls.Add(lblYear)

        pnlPeriod.Controls.Add(lblDay1)
        pnlPeriod.Controls.Add(lblMonth1)
        pnlPeriod.Controls.Add(lblYear1)

        pnlPeriod.Controls.Add(txtDay)
        pnlPeriod.Controls.Add(txtMonth)
        pnlPeriod.Controls.Add(txtYear)

        pnlPeriod.Controls.Add(txtDay1)
        pnlPeriod.Controls.Add(txtMonth1)
        pnlPeriod.Controls.Add(txtYear1)

        ' These are the defaults: a range on the first column. Checking optBetween raises its
        ' CheckedChanged, so the second-date boxes start enabled.
        optBetween.Checked = True
        optPub.Checked = True

        ' Validation is wired after the defaults are set, so every text change in any of the six
        ' boxes recolours that box.
        AddHandler txtDay.TextChanged, AddressOf DateField_Changed
        AddHandler txtMonth.TextChanged, AddressOf DateField_Changed
        AddHandler txtYear.TextChanged, AddressOf DateField_Changed
        AddHandler txtDay1.TextChanged, AddressOf DateField_Changed
        AddHandler txtMonth1.TextChanged, AddressOf DateField_Changed
        AddHandler txtYear1.TextChanged, AddressOf DateField_Changed
    End Sub
    Protected Overrides Sub AddControls()
        AddControl(pnlPeriod)
        AddControl(optPub)
        AddControl(optFiled)
        AddControl(optPrio)
        AddControl(optFirst)
        AddControl(optGrant)
    End Sub
#End Region

#Region " Event handling "
    ''' <summary>
    ''' Maps the sender to a field kind (1 day, 2 month, 3 year) for DateField.FieldIsValid; the
    ''' result only changes the box colour and never blocks input.
    ''' </summary>
    Private Sub DateField_Changed(ByVal sender As Object, ByVal e As EventArgs)
        Dim lField As Integer = 0

        If sender Is txtDay Or sender Is txtDay1 Then
            lField = 1
        ElseIf sender Is txtMonth Or sender Is txtMonth1 Then
            lField = 2
        ElseIf sender Is txtYear Or sender Is txtYear1 Then
            lField = 3
        End If

        If DateField.FieldIsValid(DirectCast(sender, SipFlatTextBox), lField) Then
            ' BackColor is set through the Object sender by late binding, which works because
            ' every wired sender is a SipFlatTextBox.
            sender.BackColor = Color.White
        Else
            sender.BackColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' All four handlers check optBetween.Enabled, so while the comparison options are disabled,
    ''' toggling them leaves the second-date boxes as they are.
    ''' </summary>
    Private Sub optBetween_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optBetween.CheckedChanged
        If optBetween.Enabled Then
            SetControlsEnabled(True)
        End If
    End Sub
    Private Sub optEarlier_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optEarlier.CheckedChanged
        If optBetween.Enabled Then
            SetControlsEnabled(False)
        End If
    End Sub
    Private Sub optEq_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optEq.CheckedChanged
        If optBetween.Enabled Then
            SetControlsEnabled(False)
        End If
    End Sub
    Private Sub optLater_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optLater.CheckedChanged
        If optBetween.Enabled Then
            SetControlsEnabled(False)
        End If
    End Sub

    ''' <summary>
    ''' Only the second date is toggled, because every comparison uses the first date.
    ''' </summary>
    Private Sub SetControlsEnabled(ByVal isEnabled As Boolean)
        txtDay1.SetEnabledAdv(isEnabled, Drawing.Color.DimGray)
        txtMonth1.SetEnabledAdv(isEnabled, Drawing.Color.DimGray)
        txtYear1.SetEnabledAdv(isEnabled, Drawing.Color.DimGray)
    End Sub
#End Region

#Region " Parse "

    ''' <summary>
    ''' Picks the column name of the checked column option; with none checked the name stays empty.
    ''' </summary>
    Protected Overrides Sub MakeGlobXML(ByVal prs As DownLoadCommon.Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
        Dim colName As String = ""
        If optPub.Checked Then
            colName = "pubdat"
        ElseIf optFiled.Checked Then
            colName = "filed"
        ElseIf optFirst.Checked Then
            colName = "first"
        ElseIf optGrant.Checked Then
            colName = "fstgrantdat"
        ElseIf optPrio.Checked Then
            colName = "priodat"
        End If

        Me.MakeCondXML(prs, pos, colName)
    End Sub

    ''' <summary>
    ''' Date1 is parsed without a guard, so empty or invalid day, month or year text raises an
    ''' exception to the caller. Date2 is read only for a range.
    ''' </summary>
    Public Overrides Function GetSearch() As SearchBase
        Dim srch As New DateRangeSearch()
        If optPub.Checked Then
            srch.Type = DateRangeSearch.DateRangeSearchType.pubdat
        ElseIf optFiled.Checked Then
            srch.Type = DateRangeSearch.DateRangeSearchType.filed
        ElseIf optFirst.Checked Then
            srch.Type = DateRangeSearch.DateRangeSearchType.first
        ElseIf optGrant.Checked Then
            srch.Type = DateRangeSearch.DateRangeSearchType.fstgrantdat
        ElseIf optPrio.Checked Then
            srch.Type = DateRangeSearch.DateRangeSearchType.priodat
        End If


        srch.Date1 = ParseDate(txtDay.Text, txtMonth.Text, txtYear.Text)

        If optBetween.Checked Then
            srch.RangeType = DateRangeSearch.DateRangeSearchRangeType.between

            srch.Date2 = ParseDate(txtDay1.Text, txtMonth1.Text, txtYear1.Text)
        Else
            If optEarlier.Checked Then
                srch.RangeType = DateRangeSearch.DateRangeSearchRangeType.beforeDate1
            ElseIf optLater.Checked Then
                srch.RangeType = DateRangeSearch.DateRangeSearchRangeType.afterDate1
            ElseIf optEq.Checked Then
                srch.RangeType = DateRangeSearch.DateRangeSearchRangeType.equalDate1
            End If
        End If

        ' The whole-family flag is copied from the base block's IncludeWholeFam.
        srch.FullFamily = IncludeWholeFam

        Return srch
    End Function

    ''' <summary>
    ''' A parse failure is reported and replaced by Date.FromOADate(0), whose serial is 0. CreateXml
    ''' treats serial 0 as no date, so a bad field degrades to an open bound instead of stopping the
    ''' XML.
    ''' </summary>
    Private Sub MakeCondXML(ByVal prs As DownLoadCommon.Parse, ByVal pos As Integer, ByVal colName As String)
        Dim cmp As xmlSearch.compareType = GetCompareType()
        Dim date1, date2 As Date
        Try
            date1 = ParseDate(txtDay.Text, txtMonth.Text, txtYear.Text)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            date1 = Date.FromOADate(0)
        End Try

        If optBetween.Checked Then
            Try
                date2 = ParseDate(txtDay1.Text, txtMonth1.Text, txtYear1.Text)
            Catch ex As Exception
                Common.Diagnostics.ErrorReporting.ReportError(ex)
                date2 = Date.FromOADate(0)
            End Try
        Else
            ' Outside a range the second date is serial 0, which sends CreateXml down its
            ' single-date branch.
            date2 = Date.FromOADate(0)
        End If

        CreateXml(prs, colName, cmp, date1, date2, IncludeWholeFamNum)
    End Sub

    ''' <summary>
    ''' Parses with Integer.Parse, so empty text throws FormatException. A value out of Integer
    ''' range throws OverflowException. An impossible date such as day "31", month "2", year "2021"
    ''' throws ArgumentOutOfRangeException from the Date constructor.
    ''' </summary>
    Function ParseDate(ByVal day As String, ByVal month As String, ByVal year As String) As Date
        Dim d As Integer = Integer.Parse(day)
        Dim m As Integer = Integer.Parse(month)
        Dim y As Integer = Integer.Parse(year)
        Return New Date(y, m, d)
    End Function

    ''' <summary>
    ''' Callable without a block instance: it opens a "Cnd" entity on a fresh parser, writes the
    ''' condition and returns the resulting source.
    ''' </summary>
    Public Shared Function CreateXml(ByVal colName As String, ByVal cmp As xmlSearch.compareType, ByVal dte1 As Date, ByVal dte2 As Date, ByVal withFam As Long) As String
        Dim prs As New DownLoadCommon.Parse
        prs.CreateXmlEty("Cnd")

        CreateXml(prs, colName, cmp, dte1, dte2, withFam)
        Return prs.GetSource
    End Function

    Private Shared Sub CreateXml(ByVal prs As DownLoadCommon.Parse, ByVal colName As String, ByVal cmp As xmlSearch.compareType, ByVal dte1 As Date, ByVal dte2 As Date, ByVal withFam As Long)

        ' Opens a bracket and a column, then tags the column with the whole-family number.
        ' CloseCol and CloseBrk at the end close them in reverse order.
        prs.xmlSrch.AddBrk(0, colName)
        prs.xmlSrch.AddCol(colName, 0, cmp)
        prs.xmlSrch.AddMoreAttribute("wholefam", withFam.ToString())

        ' ToOADate returns a Double that is converted to Long. A midnight date is a whole serial,
        ' e.g. 1 Jan 2000 gives 36526.
        Dim lDate1 As Long = dte1.ToOADate
        Dim lDate2 As Long = dte2.ToOADate

        ' When both serials are set, they are swapped so d1 is never later than d2. For example,
        ' 36600 and 36526 are written as d1=36526 and d2=36600, and the Date values are swapped
        ' too so the text values stay in the same order.
        If lDate1 <> 0 And lDate2 <> 0 Then
            If lDate1 > lDate2 Then
                Dim ldTemp As Long = lDate1
                lDate1 = lDate2
                lDate2 = ldTemp
                Dim dteTemp As Date = dte1
                dte1 = dte2
                dte2 = dteTemp
            End If

            prs.xmlSrch.AddMoreAttribute("d1", CStr(lDate1))
            prs.xmlSrch.AddMoreAttribute("d2", CStr(lDate2))
        Else
            ' With a single date, 0 marks an open end. Later puts the date in d1 with d2=0,
            ' earlier puts 0 in d1 and the date in d2, and equal writes the date into both. Any
            ' other comparison writes the raw serials.
            If cmp = xmlSearch.compareType.xsGreaterThan Then
                prs.xmlSrch.AddMoreAttribute("d1", CStr(lDate1))
                prs.xmlSrch.AddMoreAttribute("d2", "0")
            ElseIf cmp = xmlSearch.compareType.xsLowerThan Then
                prs.xmlSrch.AddMoreAttribute("d1", "0")
                prs.xmlSrch.AddMoreAttribute("d2", CStr(lDate1))
            ElseIf cmp = xmlSearch.compareType.xsEqual Then
                prs.xmlSrch.AddMoreAttribute("d1", CStr(lDate1))
                prs.xmlSrch.AddMoreAttribute("d2", CStr(lDate1))
            Else
                prs.xmlSrch.AddMoreAttribute("d1", CStr(lDate1))
                prs.xmlSrch.AddMoreAttribute("d2", CStr(lDate2))
            End If
        End If

        ' In a .NET custom format "/" becomes the culture's date separator. Formatting with the
        ' invariant culture keeps "/", e.g. "03/05/2021".
        Dim dat As String = dte1.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture)
        dat = Replace(dat, ".", "/")
        ' A nonzero Long counts as True here, so a second date produces a ">= first and <= second"
        ' pair. Without one, a single value is written with the chosen comparison.
        If lDate2 Then
            prs.xmlSrch.AddVal(dat, 0, xmlSearch.compareType.xsGreaterEqual)
            prs.xmlSrch.AddOp("and", 0)
            dat = dte2.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture)
            dat = Replace(dat, ".", "/")
            prs.xmlSrch.AddVal(dat, 0, xmlSearch.compareType.xsLowerEqual)
        Else
            prs.xmlSrch.AddVal(dat, 0, cmp)
        End If
        prs.xmlSrch.CloseCol()
        prs.xmlSrch.CloseBrk()
    End Sub

    ''' <summary>
    ''' Maps the checked comparison option to the compare type that CreateXml uses to lay out d1 and
    ''' d2.
    ''' </summary>
    Private Function GetCompareType() As xmlSearch.compareType
        If optBetween.Checked Then
            Return xmlSearch.compareType.xsBetween
        ElseIf optEarlier.Checked Then
            Return xmlSearch.compareType.xsLowerThan
        ElseIf optLater.Checked Then
            Return xmlSearch.compareType.xsGreaterThan
        ElseIf optEq.Checked Then
            Return xmlSearch.compareType.xsEqual
        End If
    End Function

    ''' <summary>
    ''' The isSearchTest flag has no effect on how the saved search is read.
    ''' </summary>
    Protected Overrides Sub OpenGlobal(ByVal xDoc As System.Xml.XmlDocument, ByVal isSearchTest As Boolean)
        OpenSearch(xDoc)
    End Sub


    ''' <summary>
    ''' Expects the condition element as the first child of the document's first child. It must
    ''' carry val (the column name) and cmp, and may carry wholefam, d1 and d2.
    ''' </summary>
    Private Sub OpenSearch(ByVal xDoc As System.Xml.XmlDocument)
        Dim val As String = ""
        Dim item As System.Xml.XmlNode
        item = xDoc.FirstChild.FirstChild
        val = item.Attributes.GetNamedItem("val").Value

        ' An unrecognised column name leaves the current column option checked.
        CheckOption(val)

        ' wholefam restores IncludeWholeFam only when present, and only "1" means true; otherwise
        ' the current setting is kept.
        If item.Attributes.GetNamedItem("wholefam") IsNot Nothing Then
            If item.Attributes.GetNamedItem("wholefam").Value.ToString().Equals("1") Then
                Me.IncludeWholeFam = True
            Else
                Me.IncludeWholeFam = False
            End If

        End If

        Dim dte1, dte2 As Date

        val = item.Attributes("cmp").Value
        If val = "1" Then
            ' The attribute text is converted to a Double serial, e.g. "36526" gives 1 Jan 2000.
            dte1 = Date.FromOADate(item.Attributes("d1").Value)
            optEq.Checked = True
        ElseIf val = "2" Then
            ' For cmp 2 the date is read from d2, the slot where CreateXml puts the single date
            ' for xsLowerThan while d1 holds 0.
            dte1 = Date.FromOADate(item.Attributes("d2").Value)
            optEarlier.Checked = True
        ElseIf val = "3" Then
            dte1 = Date.FromOADate(item.Attributes("d1").Value)
            optLater.Checked = True
        ElseIf val = "6" Then
            dte1 = Date.FromOADate(item.Attributes("d1").Value)
            dte2 = Date.FromOADate(item.Attributes("d2").Value)
            optBetween.Checked = True
        End If

        ' The first date is always shown. For a cmp not listed above, dte1 keeps its default value
        ' and its day, month and year are written out.
        txtDay.Text = dte1.Day.ToString
        txtMonth.Text = dte1.Month.ToString
        txtYear.Text = dte1.Year.ToString
        ' Only the range case fills the second date row.
        If val = 6 Then
            txtDay1.Text = dte2.Day.ToString
            txtMonth1.Text = dte2.Month.ToString
            txtYear1.Text = dte2.Year.ToString
        End If
    End Sub

    Private Sub CheckOption(ByVal inVal As String)
        If inVal = "pubdat" Then
            optPub.Checked = True
        ElseIf inVal = "filed" Then
            optFiled.Checked = True
        ElseIf inVal = "priodat" Then
            optPrio.Checked = True
        ElseIf inVal = "first" Then
            optFirst.Checked = True
        ElseIf inVal = "fstgrantdat" Then
            optGrant.Checked = True
        ElseIf inVal = "famDat" Then
            optFamDb.Checked = True
        ElseIf inVal = "memDat" Then
            optPatDb.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Reports any unparsable date the current comparison needs by throwing a localised message. A
    ''' range needs both dates; every other comparison needs only the first.
    ''' </summary>
    Protected Overrides Sub CheckIsValid()
        'Test date format
        If optBetween.Checked Then
            Try
                Dim d As Date = ParseDate(txtDay.Text, txtMonth.Text, txtYear.Text)
            Catch ex As Exception
                Throw New Exception(LngSelect.LocalisationDb.GetLng(2348))
            End Try
            Try
                Dim d As Date = ParseDate(txtDay1.Text, txtMonth1.Text, txtYear1.Text)
            Catch ex As Exception
                Throw New Exception(LngSelect.LocalisationDb.GetLng(2348))
            End Try
        Else
            Try
                Dim d As Date = ParseDate(txtDay.Text, txtMonth.Text, txtYear.Text)
            Catch ex As Exception
                Throw New Exception(LngSelect.LocalisationDb.GetLng(2348))
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Always False, so this block is never treated as empty, since some column and comparison are
    ''' always selected.
    ''' </summary>
    Public Overrides Function CheckIsEmpty() As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Clearing the text raises DateField_Changed, which may turn the boxes red, so the colours are
    ''' reset to white only after all six are emptied.
    ''' </summary>
    Public Overrides Sub ClearBlock()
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
#End Region

    Protected Overrides Sub OnLayoutPerformed()
        MyBase.OnLayoutPerformed()

        ' The panel is null until CreateControls has run. After that, its width tracks the block:
        ' left edge 155 plus a 7 px margin, so a block 620 wide gives a panel 458 wide.
        If pnlPeriod IsNot Nothing Then
            pnlPeriod.Width = Me.Width - 162
        End If
    End Sub

End Class
