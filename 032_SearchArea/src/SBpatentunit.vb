' A search block that lets the user pick a unit and one of its sub-units, enter a minimum and
' maximum in that sub-unit, and turn the range into a search or into saved XML. Typed values live
' in m_minvalue and m_maxvalue in the shown sub-unit, and a sub-unit maps to the base unit by the
' factor 10^f10 * f. Changing the sub-unit converts the stored values to the base unit and then
' into the new sub-unit. MakeGlobXML and GetSearch write base-unit values, and OpenGlobal divides
' them back into the first sub-unit of the saved unit. CreateControls suspends layout on the
' containers, and AddControls resumes it and fills the unit list, so the two must run in that
' order.
Imports Common.Diagnostics

Public Class SBpatentunit
  Inherits BaseSearchBlock

#Region "Variables"
  'selected values
  Protected m_selectedUnit As PatentUnit.Unit
  Protected m_selectedSubUnit As PatentUnit.SubUnit
  ''' <summary>
  ''' Entered bounds in the currently selected sub-unit, not in the base unit; Nothing while the box
  ''' holds text that cannot be parsed.
  ''' </summary>
  Protected m_minvalue As Nullable(Of Decimal)
  Protected m_maxvalue As Nullable(Of Decimal)
#End Region

#Region "Initialization"
  Public Sub New()
    MyBase.New(False)
  End Sub

  Public Overrides Sub InitBlock()
    MyBase.InitBlock()
    ' The title text is looked up in the localisation database by id, and the collapsed title
    ' reuses the expanded one.
    Me.meTitleExpand = LngSelect.LocalisationDb.GetLng(3002)
    meTitleCollapsed = meTitleExpand
    Me.Title = meTitleExpand
    Me.meHelpLinkKey = "G_Lnk_Help_Patentunit"
  End Sub

  Protected Overrides Sub SetSize(inSmallHeight As Integer, inBigHeight As Integer)
    ' The requested big height is ignored, so the expanded block always asks for 135.
    MyBase.SetSize(inSmallHeight, 135)
  End Sub

  Protected Overrides Sub CreateControls()
    Me.lblInfo = New LngSelect.LocalisedControls.Label()
    Me.cbUnit = New System.Windows.Forms.ComboBox()
    Me.cbSubUnit = New System.Windows.Forms.ComboBox()
    Me.lblInfoIn = New LngSelect.LocalisedControls.Label()
    Me.tabHeader = New System.Windows.Forms.TableLayoutPanel()
    Me.tabMain = New System.Windows.Forms.TableLayoutPanel()
    Me.gbInterval = New LngSelect.LocalisedControls.GroupBox()
    Me.lblMaxSubunit = New LngSelect.LocalisedControls.Label()
    Me.lblMinSubunit = New LngSelect.LocalisedControls.Label()
    Me.txtMaximum = New System.Windows.Forms.TextBox()
    Me.txtMinimum = New System.Windows.Forms.TextBox()
    Me.lblMaxInfo = New LngSelect.LocalisedControls.Label()
    Me.lblMinInfo = New LngSelect.LocalisedControls.Label()
    Me.tabInterval = New System.Windows.Forms.TableLayoutPanel()
    ' Layout stays suspended until AddControls resumes it, after the whole tree is added to the
    ' block.
    Me.tabHeader.SuspendLayout()
    Me.tabMain.SuspendLayout()
    Me.gbInterval.SuspendLayout()
    Me.tabInterval.SuspendLayout()
    '
    'lblInfo
    '
    Me.lblInfo.AutoSize = True
    Me.lblInfo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lblInfo.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.lblInfo.LngId = CType(0, Long)
    Me.lblInfo.Location = New System.Drawing.Point(6, 6)
    Me.lblInfo.Margin = New System.Windows.Forms.Padding(6)
    Me.lblInfo.Name = "lblInfo"
    Me.lblInfo.Size = New System.Drawing.Size(35, 20)
    Me.lblInfo.TabIndex = 4
    Me.lblInfo.Text = "Info:"
    '
    'cbUnit
    '
    Me.cbUnit.Dock = System.Windows.Forms.DockStyle.Fill
    Me.cbUnit.FormattingEnabled = True
    Me.cbUnit.Location = New System.Drawing.Point(50, 3)
    Me.cbUnit.Name = "cbUnit"
    Me.cbUnit.Size = New System.Drawing.Size(120, 21)
    Me.cbUnit.TabIndex = 5
    '
    'cbSubUnit
    '
    Me.cbSubUnit.Dock = System.Windows.Forms.DockStyle.Fill
    Me.cbSubUnit.FormattingEnabled = True
    Me.cbSubUnit.Location = New System.Drawing.Point(337, 3)
    Me.cbSubUnit.Name = "cbSubUnit"
    Me.cbSubUnit.Size = New System.Drawing.Size(120, 21)
    Me.cbSubUnit.TabIndex = 13
    '
    'lblInfoIn
    '
    Me.lblInfoIn.AutoSize = True
    Me.lblInfoIn.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lblInfoIn.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.lblInfoIn.LngId = CType(2052, Long)
    Me.lblInfoIn.Location = New System.Drawing.Point(311, 6)
    Me.lblInfoIn.Margin = New System.Windows.Forms.Padding(6)
    Me.lblInfoIn.Name = "lblInfoIn"
    Me.lblInfoIn.Size = New System.Drawing.Size(17, 20)
    Me.lblInfoIn.TabIndex = 14
    Me.lblInfoIn.Text = "in"
    '
    'tabHeader
    '
    Me.tabHeader.ColumnCount = 5
    Me.tabHeader.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.tabHeader.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.tabHeader.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.tabHeader.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.tabHeader.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
    Me.tabHeader.Controls.Add(Me.lblInfo, 0, 0)
    Me.tabHeader.Controls.Add(Me.lblInfoIn, 2, 0)
    Me.tabHeader.Controls.Add(Me.cbUnit, 1, 0)
    Me.tabHeader.Controls.Add(Me.cbSubUnit, 3, 0)
    Me.tabHeader.Dock = System.Windows.Forms.DockStyle.Top
    Me.tabHeader.Location = New System.Drawing.Point(3, 3)
    Me.tabHeader.Name = "tabHeader"
    Me.tabHeader.RowCount = 1
    Me.tabHeader.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
    Me.tabHeader.Size = New System.Drawing.Size(592, 25)
    Me.tabHeader.TabIndex = 15
    '
    'tabMain
    '
    Me.tabMain.ColumnCount = 1
    Me.tabMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
    Me.tabMain.Controls.Add(Me.gbInterval, 0, 1)
    Me.tabMain.Controls.Add(Me.tabHeader, 0, 0)
    Me.tabMain.Dock = System.Windows.Forms.DockStyle.Fill
    Me.tabMain.Location = New System.Drawing.Point(0, 0)
    Me.tabMain.Name = "tabMain"
    Me.tabMain.RowCount = 2
    Me.tabMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
    Me.tabMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
    Me.tabMain.Size = New System.Drawing.Size(598, 160)
    Me.tabMain.TabIndex = 16
    '
    'gbInterval
    '
    Me.gbInterval.Controls.Add(Me.tabInterval)
    Me.gbInterval.Dock = System.Windows.Forms.DockStyle.Fill
    Me.gbInterval.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.gbInterval.LngId = CType(0, Long)
    Me.gbInterval.Location = New System.Drawing.Point(3, 41)
    Me.gbInterval.Name = "gbInterval"
    Me.gbInterval.Size = New System.Drawing.Size(592, 116)
    Me.gbInterval.TabIndex = 17
    Me.gbInterval.TabStop = False
    Me.gbInterval.Text = "Intervall"
    '
    'lblMaxSubunit
    '
    Me.lblMaxSubunit.AutoSize = True
    Me.lblMaxSubunit.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.lblMaxSubunit.LngId = CType(0, Long)
    Me.lblMaxSubunit.Location = New System.Drawing.Point(521, 34)
    Me.lblMaxSubunit.Margin = New System.Windows.Forms.Padding(7)
    Me.lblMaxSubunit.Name = "lblMaxSubunit"
    Me.lblMaxSubunit.Size = New System.Drawing.Size(58, 13)
    Me.lblMaxSubunit.TabIndex = 13
    Me.lblMaxSubunit.Text = ""
    '
    'lblMinSubunit
    '
    Me.lblMinSubunit.AutoSize = True
    Me.lblMinSubunit.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.lblMinSubunit.LngId = CType(0, Long)
    Me.lblMinSubunit.Location = New System.Drawing.Point(521, 7)
    Me.lblMinSubunit.Margin = New System.Windows.Forms.Padding(7)
    Me.lblMinSubunit.Name = "lblMinSubunit"
    Me.lblMinSubunit.Size = New System.Drawing.Size(58, 13)
    Me.lblMinSubunit.TabIndex = 12
    Me.lblMinSubunit.Text = ""
    '
    'txtMaximum
    '
    Me.txtMaximum.Location = New System.Drawing.Point(79, 30)
    Me.txtMaximum.Name = "txtMaximum"
    Me.txtMaximum.Size = New System.Drawing.Size(120, 21)
    Me.txtMaximum.TabIndex = 11
    '
    'txtMinimum
    '
    Me.txtMinimum.Location = New System.Drawing.Point(79, 3)
    Me.txtMinimum.Name = "txtMinimum"
    Me.txtMinimum.Size = New System.Drawing.Size(120, 21)
    Me.txtMinimum.TabIndex = 10
    '
    'lblMaxInfo
    '
    Me.lblMaxInfo.AutoSize = True
    Me.lblMaxInfo.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.lblMaxInfo.LngId = CType(0, Long)
    Me.lblMaxInfo.Location = New System.Drawing.Point(7, 34)
    Me.lblMaxInfo.Margin = New System.Windows.Forms.Padding(7)
    Me.lblMaxInfo.Name = "lblMaxInfo"
    Me.lblMaxInfo.Size = New System.Drawing.Size(62, 13)
    Me.lblMaxInfo.TabIndex = 9
    Me.lblMaxInfo.Text = "Maximum"
    '
    'lblMinInfo
    '
    Me.lblMinInfo.AutoSize = True
    Me.lblMinInfo.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.lblMinInfo.LngId = CType(0, Long)
    Me.lblMinInfo.Location = New System.Drawing.Point(7, 7)
    Me.lblMinInfo.Margin = New System.Windows.Forms.Padding(7)
    Me.lblMinInfo.Name = "lblMinInfo"
    Me.lblMinInfo.Size = New System.Drawing.Size(58, 13)
    Me.lblMinInfo.TabIndex = 8
    Me.lblMinInfo.Text = "Minimum"
    '
    'tabInterval
    '
    Me.tabInterval.ColumnCount = 4
    Me.tabInterval.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.tabInterval.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.tabInterval.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.tabInterval.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
    Me.tabInterval.Controls.Add(Me.lblMinInfo, 0, 0)
    Me.tabInterval.Controls.Add(Me.lblMaxSubunit, 2, 1)
    Me.tabInterval.Controls.Add(Me.lblMaxInfo, 0, 1)
    Me.tabInterval.Controls.Add(Me.lblMinSubunit, 2, 0)
    Me.tabInterval.Controls.Add(Me.txtMinimum, 1, 0)
    Me.tabInterval.Controls.Add(Me.txtMaximum, 1, 1)
    Me.tabInterval.Dock = System.Windows.Forms.DockStyle.Fill
    Me.tabInterval.Location = New System.Drawing.Point(3, 17)
    Me.tabInterval.Name = "tabInterval"
    Me.tabInterval.RowCount = 2
    Me.tabInterval.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.tabInterval.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.tabInterval.Size = New System.Drawing.Size(586, 96)
    Me.tabInterval.TabIndex = 14
    '
    'SBpatentunit
    '
    Me.Controls.Add(Me.tabMain)
  End Sub

  ''' <summary>
  ''' Add created controls to the base search block
  ''' </summary>
  Protected Overrides Sub AddControls()
    tabMain.Margin = New System.Windows.Forms.Padding(20)

    AddControl(tabMain)

    Me.tabHeader.ResumeLayout(False)
    Me.tabHeader.PerformLayout()
    Me.tabMain.ResumeLayout(False)
    Me.gbInterval.ResumeLayout(False)
    Me.tabInterval.ResumeLayout(False)
    Me.tabInterval.PerformLayout()
    ' Selecting the first unit raises cbUnit's SelectedValueChanged, which fills the sub-unit list
    ' and picks its first entry.
    For Each unit As PatentUnit.Unit In PatentUnit.GetAvailableUnits()
      cbUnit.Items.Add(unit)
    Next
    If cbUnit.Items.Count >= 1 Then
      cbUnit.SelectedIndex = 0
    End If
    ' DropDownList lets the user choose only listed units and sub-units, never type free text.
    cbUnit.DropDownStyle = ComboBoxStyle.DropDownList
    cbSubUnit.DropDownStyle = ComboBoxStyle.DropDownList
  End Sub

#End Region
  Private Sub cbUnit_SelectedValueChanged(sender As System.Object, e As System.EventArgs) Handles cbUnit.SelectedValueChanged
    ' The selected item is trusted to be a PatentUnit.Unit; the sub-unit list is rebuilt for it
    ' each time.
    m_selectedUnit = CType(cbUnit.SelectedItem, PatentUnit.Unit)

    'get sub units
    cbSubUnit.Items.Clear()
    For Each unit As PatentUnit.SubUnit In m_selectedUnit.GetSubUnits()
      cbSubUnit.Items.Add(unit)
    Next
    cbSubUnit.Enabled = True

    ' When the boxes held text, blanking them runs their TextChanged handlers, and StrToDecimal
    ' turns an empty string into 0, so the stored bounds become 0 rather than Nothing.
    txtMinimum.Text = ""
    txtMaximum.Text = ""
    If cbSubUnit.Items.Count >= 1 Then
      ' Choosing the first sub-unit raises cbSubUnit's handler, which sets m_selectedSubUnit and
      ' the sub-unit labels.
      cbSubUnit.SelectedIndex = 0
    End If
  End Sub

  ''' <summary>
  ''' Recalculates values displayed, and current selected values, when sub unit type is switched.
  ''' </summary>
  ''' <param name="sender">The sender.</param>
  ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
  Private Sub cbSubUnit_SelectedValueChanged(sender As System.Object, e As System.EventArgs) Handles cbSubUnit.SelectedValueChanged

    Dim tmpMin = m_minvalue
    Dim tmpMax = m_maxvalue

    'switch the values of min and max.
    If m_selectedSubUnit IsNot Nothing Then
      If tmpMin.HasValue Then
        ' Example: with f10 = 3 and f = 1, a minimum of 2 becomes 2 * 1000 * 1 = 2000 in the base
        ' unit.
        tmpMin = tmpMin.Value * Math.Pow(10, m_selectedSubUnit.f10) * m_selectedSubUnit.f
      End If
      If tmpMax.HasValue Then
        tmpMax = tmpMax.Value * Math.Pow(10, m_selectedSubUnit.f10) * m_selectedSubUnit.f
      End If
    End If

    m_selectedSubUnit = CType(cbSubUnit.SelectedItem, PatentUnit.SubUnit)

    'get selected sub unit and then update values.
    If tmpMin.HasValue Then
      ' Then divide into the new sub-unit: 2000 with f10 = 0 and f = 1 gives 2000; setting the box
      ' text re-runs its TextChanged handler, which parses the shown string back into m_minvalue.
      m_minvalue = tmpMin.Value / Math.Pow(10, m_selectedSubUnit.f10) / m_selectedSubUnit.f
      txtMinimum.Text = DecimalToStr(CType(m_minvalue, Decimal))
    End If
    If tmpMax.HasValue Then
      m_maxvalue = tmpMax.Value / Math.Pow(10, m_selectedSubUnit.f10) / m_selectedSubUnit.f
      txtMaximum.Text = DecimalToStr(CType(m_maxvalue, Decimal))
    End If

    lblMinSubunit.Text = m_selectedSubUnit.DisplayName
    lblMaxSubunit.Text = m_selectedSubUnit.DisplayName
  End Sub

  Public Overrides Sub SetFocus()
    Me.Focus()
  End Sub
#Region "Global xml"
  ''' <summary>
  ''' Writes one "patentunit" column whose attributes carry the whole-family flag, the unit name and
  ''' the range in the base unit.
  ''' </summary>
  Protected Overrides Sub MakeGlobXML(prs As DownLoadCommon.Parse, pos As Integer, makeShort As Boolean)
    'get area
    Dim areaMin = m_minvalue
    ' A missing minimum is written as 0, and a missing maximum copies the minimum, so a minimum of
    ' 5 with no maximum is written as 5 to 5.
    If areaMin Is Nothing Then
      areaMin = 0
    End If
    Dim areaMax = m_maxvalue
    If areaMax Is Nothing Then
      If areaMin IsNot Nothing Then
        areaMax = areaMin
      Else
        areaMax = 0
      End If
    End If

    ' Both bounds are scaled to the base unit by 10^f10 * f; with no sub-unit chosen the unit is
    ' looked up by the fixed key "lenght" and the values go out unscaled.
    If m_selectedSubUnit IsNot Nothing Then
      areaMin = areaMin.Value * Math.Pow(10, m_selectedSubUnit.f10) * m_selectedSubUnit.f
      areaMax = areaMax.Value * Math.Pow(10, m_selectedSubUnit.f10) * m_selectedSubUnit.f
    Else
      m_selectedUnit = PatentUnit.GetUnit("lenght")
    End If

    'take values
    prs.xmlSrch.AddBrk(0, "patentunit")
    prs.xmlSrch.AddCol("patentunit", 0, xmlSearch.compareType.xsDefault)
    prs.xmlSrch.AddMoreAttribute("wholefam", IncludeWholeFamNum.ToString())
    ' d1 holds the unit name, d2 the minimum and d3 the maximum, which is the layout OpenGlobal
    ' reads back.
    prs.xmlSrch.AddMoreAttribute("d1", m_selectedUnit.Name)
    prs.xmlSrch.AddMoreAttribute("d2", DecimalToStr(CType(areaMin, Decimal)))    'min
    prs.xmlSrch.AddMoreAttribute("d3", DecimalToStr(CType(areaMax, Decimal)))    ' max

    prs.xmlSrch.CloseCol()
    prs.xmlSrch.CloseBrk()
  End Sub

  ''' <summary>
  ''' Reads the attributes written by MakeGlobXML from the first child of the document's first
  ''' child; a missing d1, d2 or d3 attribute makes GetNamedItem return Nothing and the Value access
  ''' throw.
  ''' </summary>
  Protected Overrides Sub OpenGlobal(xDoc As System.Xml.XmlDocument, isSearchTest As Boolean)
    Dim node As Xml.XmlNode = xDoc.FirstChild.FirstChild
    Dim unit As String = node.Attributes.GetNamedItem("d1").Value
    Dim valMin As String = node.Attributes.GetNamedItem("d2").Value
    Dim valMax As String = node.Attributes.GetNamedItem("d3").Value
    Dim includeNum As Boolean
    Try
      ' When the wholefam attribute is absent, the exception is reported and the flag falls back
      ' to False.
      includeNum = node.Attributes.GetNamedItem("wholefam").Value.Equals("1")
    Catch ex As Exception
      ErrorReporting.ReportError(ex)
      includeNum = False
    End Try

    'variables to get values
    Dim valMinDec As Decimal
    Dim valMaxDec As Decimal

    m_selectedUnit = PatentUnit.GetUnit(unit)
    ' Units are matched by name because GetUnit returns an object that need not be the same
    ' instance as the combo item; selecting it rebuilds the sub-unit list and blanks both boxes,
    ' so the values are set only after this.
    For Each item As PatentUnit.Unit In cbUnit.Items
      If item.Name = m_selectedUnit.Name Then cbUnit.SelectedItem = item
    Next
    If cbSubUnit.Items.Count >= 1 Then
      cbSubUnit.SelectedIndex = 0
    End If
    ' The loaded range is always shown in the unit's first sub-unit, set here directly rather than
    ' waiting for the combo handler.
    m_selectedSubUnit = m_selectedUnit.GetSubUnits()(0)

    valMinDec = StrToDecimal(valMin)
    ' Undo the base-unit scaling: d2 = "2000" with f = 1 and f10 = 3 gives 2000 / 1 / 1000 = 2.
    valMinDec = valMinDec / m_selectedSubUnit.f
    valMinDec = valMinDec / CType(Math.Pow(10, m_selectedSubUnit.f10), Decimal)
    m_minvalue = valMinDec
    ' Setting the text fires txtMinimum's TextChanged handler, which parses the shown string again
    ' into m_minvalue.
    txtMinimum.Text = DecimalToStr(valMinDec)

    valMaxDec = StrToDecimal(valMax)
    valMaxDec = valMaxDec / m_selectedSubUnit.f
    valMaxDec = valMaxDec / CType(Math.Pow(10, m_selectedSubUnit.f10), Decimal)
    m_maxvalue = valMaxDec
    txtMaximum.Text = DecimalToStr(valMaxDec)

    chkWholeFam.Checked = includeNum
  End Sub
#End Region

  Public Shared Function DecimalToStr(d As Decimal) As String
    ' Decimal.ToString uses the current culture; only a comma that directly follows a 0 is turned
    ' into a point, so "10,5" becomes "10.5" while "12,5" is left as it is.
    Return d.ToString().Replace("0,", "0.")
  End Function
  ''' <summary>
  ''' Parses with the current culture after swapping "0." for "0," when that culture uses a comma
  ''' separator; null or empty text gives 0, and unparsable text makes Decimal.Parse throw.
  ''' </summary>
  Public Shared Function StrToDecimal(str As String) As Decimal
    If String.IsNullOrEmpty(str) Then Return 0
    If Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator = "," Then
      str = str.Replace("0.", "0,")
    End If

    Return Decimal.Parse(str)
  End Function

  Public Overrides Sub ClearBlock()
    ' The text is blanked before the field is reset because the TextChanged handler would
    ' otherwise leave the field at 0 from parsing the empty string.
    txtMaximum.Text = ""
    m_maxvalue = Nothing
    txtMinimum.Text = ""
    m_minvalue = Nothing
  End Sub

  Protected Overrides Sub OnLayoutPerformed()
    MyBase.OnLayoutPerformed()
  End Sub


  Protected Overrides Sub CheckIsValid()
    ' Each missing unit, sub-unit or bound throws, which GetSearch relies on before reading the
    ' values.
    If m_selectedUnit Is Nothing Then
      Throw New Exception("no unit selected")
    End If
    If m_selectedSubUnit Is Nothing Then
      Throw New Exception("no unit selected")
    End If
    If m_minvalue Is Nothing Then
      Throw New Exception("no value")
    End If
    If m_maxvalue Is Nothing Then
      Throw New Exception("no value")
    End If
  End Sub

  Public Overrides Function CheckIsEmpty() As Boolean
    ' The block never reports itself as empty, even when both boxes are blank.
    Return False
  End Function

  Private Sub txtMaximum_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtMaximum.TextChanged
    Try
      ' Reset first so that when parsing throws the stored maximum is Nothing, not the previous
      ' value.
      m_maxvalue = Nothing
      m_maxvalue = StrToDecimal(txtMaximum.Text)
      ' Green marks text that parsed and red text that did not; the exception is only reported,
      ' never rethrown.
      txtMaximum.BackColor = Color.FromArgb(200, 255, 200)
    Catch ex As Exception
      ErrorReporting.ReportError(ex)
      txtMaximum.BackColor = Color.FromArgb(255, 200, 200)
    End Try
  End Sub

  Private Sub txtMinimum_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtMinimum.TextChanged
    Try
      ' Reset first so that a failed parse leaves the minimum as Nothing and CheckIsValid then
      ' rejects the block.
      m_minvalue = Nothing
      m_minvalue = StrToDecimal(txtMinimum.Text)
      txtMinimum.BackColor = Color.FromArgb(200, 255, 200)
    Catch ex As Exception
      ErrorReporting.ReportError(ex)
      txtMinimum.BackColor = Color.FromArgb(255, 200, 200)
    End Try
  End Sub

  Friend lblInfo As LngSelect.LocalisedControls.Label
  ''' <summary>
  ''' WithEvents is needed on the two combo boxes and the two text boxes because their events are
  ''' bound through Handles clauses.
  ''' </summary>
  Friend WithEvents cbUnit As System.Windows.Forms.ComboBox
  Friend WithEvents cbSubUnit As System.Windows.Forms.ComboBox
  Friend lblInfoIn As LngSelect.LocalisedControls.Label
  Friend tabHeader As System.Windows.Forms.TableLayoutPanel
  Friend tabMain As System.Windows.Forms.TableLayoutPanel
  Friend gbInterval As LngSelect.LocalisedControls.GroupBox
  Friend tabInterval As System.Windows.Forms.TableLayoutPanel
  Friend lblMinInfo As LngSelect.LocalisedControls.Label
  Friend lblMaxSubunit As LngSelect.LocalisedControls.Label
  Friend lblMaxInfo As LngSelect.LocalisedControls.Label
  Friend lblMinSubunit As LngSelect.LocalisedControls.Label
  Friend WithEvents txtMinimum As System.Windows.Forms.TextBox
  Friend WithEvents txtMaximum As System.Windows.Forms.TextBox


  ''' <summary>
  ''' The range in the base unit, completed as MakeGlobXML does (no minimum is 0, no maximum is the
  ''' minimum).
  ''' </summary>
  Public Overrides Function GetSearch() As SearchBase
    CheckIsValid()
    Dim srch As New PatentUnitSearch()
    ' The base-unit factor is 10^f10 * f, so f10 = 3 and f = 2 give 2000, and an entered minimum
    ' of 1.5 is sent as 3000.
    Dim f As Decimal = CDec(Math.Pow(10, m_selectedSubUnit.f10)) * m_selectedSubUnit.f
    srch.UnitName = m_selectedUnit.Name
    srch.MinValue = m_minvalue.Value * f
    srch.MaxValue = m_maxvalue.Value * f
    ' Unlike MakeGlobXML, which writes IncludeWholeFamNum, the search takes the IncludeWholeFam
    ' value.
    srch.FullFamily = IncludeWholeFam
    Return srch
  End Function
End Class
