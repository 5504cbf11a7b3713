' Shows and edits the filter settings held by a TreeBuilder for a citation tree: countries,
' assignees, filing years, read status and a five-flag Rs filter. setTreeBuilder must come before
' Init, because every fill, set and mark step reads the shared builder field. Init builds both
' grids, copies the builder's current values into the controls, disables every filter group and
' then re-enables only the groups the builder marks as used. The CheckedChanged handlers only
' toggle which controls are enabled; nothing is written back until cmdOk_Click copies every
' control state into the builder and closes the form with DialogResult OK.
Imports LngSelect
Imports INavOptions
Imports INavOptions.ExtendedInterface
Imports Common.Controls
Imports Common.Forms
Public Class frmFilters
    ''' <summary>
    ''' Shared by every method. It is read while filling the form and written to directly by
    ''' cmdOk_Click, so it must be set through setTreeBuilder before Init or any click handler runs.
    ''' </summary>
    Private builder As TreeBuilder
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.land.HeaderText = LocalisationDb.GetLng(1544)
        Me.disable.HeaderText = LocalisationDb.GetLng(332)

    End Sub

    ''' <summary>
    ''' Set TreeBuilder-Object
    ''' </summary>
    ''' <param name="tb"></param>
    ''' <remarks></remarks>
    Public Sub setTreeBuilder(tb As TreeBuilder)
        ' Only stores the reference. Init depends on it, so call this first.
        builder = tb

    End Sub

    ''' <summary>
    ''' Init Filters with current Filter-Settings
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Init()
        ' The grids must be created and filled before the Mark methods run, because those find
        ' rows by the value in cell 0. SetFilterCountrys must run before MarkFilterCountrys,
        ' because it rebuilds builder.ccFilterLst, which MarkFilterCountrys then reads.
        CreateAssLst()
        FillAssLst()
        CreateCCLst()
        FillCcLst()

        SetYears()
        SetStatus()
        SetFilterCountrys()
        SetRsFilter()
        MarkFilterCountrys()
        MarkAss()

        ' Every group is disabled first. EnableUsed then turns back on only the groups whose use
        ' flag is set in the builder. Setting a filter checkbox there also raises its
        ' CheckedChanged handler, which calls the same Enable method a second time; that is
        ' harmless.
        DisableStatus()
        DisableYear()
        DisableRs()
        DisableAss()
        DisableCountry()
        EnableUsed()

        SetSize()
    End Sub

#Region "Misc"
    ''' <summary>
    ''' Get all years from the IPCitations and add them to the comboboxes
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetYears()
        ' Collects the distinct filing years from both citation lists into both combos. The
        ' Contains checks stop a year shared by several citations from being added twice.
        For Each back As BackwardCitations In builder.backwardCit
            If Not comboEnd.Items.Contains(back.filed.Year) Then
                comboEnd.Items.Add(back.filed.Year)
            End If

            If Not comboStart.Items.Contains(back.filed.Year) Then
                comboStart.Items.Add(back.filed.Year)
            End If

        Next

        For Each forw As ForwardCitations In builder.forwardCit
            If Not comboEnd.Items.Contains(forw.filed.Year) Then
                comboEnd.Items.Add(forw.filed.Year)
            End If

            If Not comboStart.Items.Contains(forw.filed.Year) Then
                comboStart.Items.Add(forw.filed.Year)
            End If
        Next

        'Sort Cbs
        comboEnd.Sorted = True
        comboStart.Sorted = True

        'Set ComboEnd to the max year
        comboEnd.SelectedIndex = comboEnd.Items.Count - 1
        'Set ComboStart to the min year
        If comboStart.Items.Count > 0 Then comboStart.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Set Filtered Countrys
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetFilterCountrys()
        ' Rebuilds builder.ccFilterLst from scratch. It holds each distinct country code that
        ' appears on at least one citation whose disableCountry is False, from both the backward
        ' and forward lists.
        Dim lst As New List(Of String)
        'Get nonfiltered Countries
        For Each back As BackwardCitations In builder.backwardCit
            If Not back.disableCountry AndAlso Not lst.Contains(back.cc) Then
                lst.Add(back.cc)
            End If
        Next

        For Each forw As ForwardCitations In builder.forwardCit
            If Not forw.disableCountry AndAlso Not lst.Contains(forw.cc) Then
                lst.Add(forw.cc)
            End If
        Next
        builder.ccFilterLst = lst
    End Sub

    ''' <summary>
    ''' Mark the countries of the filter list
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MarkFilterCountrys()
        'Reset
        For Each row As SipViewRow In lstCC.Rows
            ' Column 3 of lstCC is the show checkbox, because CreateCCLst adds it last. Clearing
            ' every row first ensures that only codes found in ccFilterLst end up checked.
            row.Cells(3).Value = False
        Next

        For Each s As String In builder.ccFilterLst
            For Each row As SipViewRow In lstCC.Rows
                Dim cellValue As Object = row.Cells(0).Value

                ' Late-bound comparison of the cell Object with the code. A code listed in
                ' ccFilterLst that has no grid row is skipped without error.
                If cellValue = s Then
                    row.Cells(3).Value = True
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Mark assigne
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MarkAss()

        ' The show checkbox (column 3) is the inverse of the assignee's disabled flag. Rows are
        ' matched by name, so when several assignees share a name, each one's flag is applied in
        ' turn and the last in assigneeList decides the row.
        For Each ass As Assignees In builder.assigneeList
            For Each row As SipViewRow In lstAss.Rows
                If row.Cells(0).Value = ass.Name Then
                    If ass.disabled = True Then
                        row.Cells(3).Value = False
                    Else
                        row.Cells(3).Value = True
                    End If
                End If
            Next
        Next
    End Sub

    Private Sub FillCcLst()
        ' Holds one row's values in the column order set by CreateCCLst: code, name, citation
        ' count, show flag. Its indexes must stay in step with that column order.
        Dim ar() As Object = New Object(3) {}
        Dim i As Long = 0L
        Dim row As Long = 0L
        Dim txtLst As New List(Of BaseSmartTextBox.ItemTemplate)

        Dim ccList As List(Of INavOptions.SIPConst.CountryCode) = INavOptions.ExtendedInterface.Default.ConstXml.CountryCodeList
        ' Sorts the configured country list with CountryCcComparer before any rows are added.
        ccList.Sort(New SIPConst.CountryCcComparer())

        For Each country As SIPConst.CountryCode In ccList
            ' Only countries whose Stat is 1 get a row. Other codes never appear in the grid, even
            ' when citations use them.
            If country.Stat = 1 Then
                ar(0) = country.Cc
                ar(1) = country.Text

                'Calc citation count for the cc
                i = 0
                For Each back As BackwardCitations In builder.backwardCit
                    If back.cc.ToLower = country.Cc.ToLower Then
                        i = i + 1
                    End If
                Next
                For Each forw As ForwardCitations In builder.forwardCit
                    If forw.cc.ToLower = country.Cc.ToLower Then
                        i = i + 1
                    End If
                Next

                ar(2) = i
                ar(3) = False
                row = row + 1
                ' row is a running number (1, 2, 3 …) passed together with the values. The show
                ' flag starts as False; MarkFilterCountrys sets it later.
                lstCC.Rows.Add(row, ar)

            End If
        Next

        'Fill SmartTextbox
        For Each r As SipViewRow In lstCC.Rows
            ' The country names (column 1) become the search box's item list, so suggestions
            ' follow the grid's contents.
            txtLst.Add(New BaseSmartTextBox.ItemTemplate(CStr(r.Cells(1).Value)))
        Next
        txtSearchCc.ItemList = txtLst

        ' Most-cited countries come first. This runs after the rows are added, so the sort covers
        ' all of them.
        lstCC.Sort(lstCC.Columns("clmCnt"), System.ComponentModel.ListSortDirection.Descending)
        lstCC.ScrollToRow(0)


    End Sub

    Private Sub CreateCCLst()
        ' Clearing rows and columns lets Init rebuild the grid from scratch each time it is
        ' called.
        lstCC.Rows.Clear()
        lstCC.Columns.Clear()

        Dim col As New DataGridViewTextBoxColumn()
        col.HeaderCell = New SipSortArrowColumnHeaderCell()
        col.Width = 35
        col.SortMode = DataGridViewColumnSortMode.[Automatic]
        col.HeaderText = "CC"
        col.Name = "clmCc"

        Dim col2 As New DataGridViewTextBoxColumn()
        col2.HeaderCell = New SipSortArrowColumnHeaderCell()
        col2.Width = 180
        col2.SortMode = DataGridViewColumnSortMode.[Automatic]
        col2.HeaderText = LocalisationDb.GetLng(1544)
        col2.Name = "clmCcName"

        Dim col3 As New DataGridViewCheckBoxColumn()
        col3.Width = 65
        col3.SortMode = DataGridViewColumnSortMode.[NotSortable]
        col3.HeaderText = LocalisationDb.GetLng(332)
        col3.Name = "clmShow"

        Dim col4 As New DataGridViewTextBoxColumn()
        col4.HeaderCell = New SipSortArrowColumnHeaderCell()
        col4.Width = 65
        col4.SortMode = DataGridViewColumnSortMode.[Automatic]
        col4.HeaderText = LocalisationDb.GetLng(4996)
        col4.Name = "clmCnt"

        ' col4 is added before col3, so the resulting indexes are 0 code, 1 name, 2 count and 3
        ' checkbox. FillCcLst, MarkFilterCountrys, the select-all handler and cmdOk_Click all rely
        ' on Cells(3) being the checkbox.
        lstCC.Columns.Add(col)
        lstCC.Columns.Add(col2)
        lstCC.Columns.Add(col4)
        lstCC.Columns.Add(col3)
        ' The name column takes up all remaining width, so the other columns keep their fixed
        ' sizes when SetSize changes the grid width.
        lstCC.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

    End Sub

    Private Sub CreateAssLst()
        lstAss.Rows.Clear()
        lstAss.Columns.Clear()

        ' A plain DataGridViewColumn without a cell template. Each row brings its own cells, which
        ' FillAssLst builds one by one.
        Dim col As New DataGridViewColumn()
        col.HeaderCell = New Global.Common.Controls.SipSortArrowColumnHeaderCell()
        col.Width = 110
        col.SortMode = DataGridViewColumnSortMode.[Automatic]
        col.HeaderText = LocalisationDb.GetLng(120)
        col.Name = "clmApp"

        Dim col2 As New DataGridViewImageColumn()
        col2.Width = 60
        col2.SortMode = DataGridViewColumnSortMode.[NotSortable]
        col2.HeaderText = LocalisationDb.GetLng(2809)
        col2.Name = "clmColor"

        Dim col3 As New DataGridViewColumn()
        col3.HeaderCell = New Global.Common.Controls.SipSortArrowColumnHeaderCell()
        col3.Width = 62
        col3.SortMode = DataGridViewColumnSortMode.[Automatic]
        col3.HeaderText = LocalisationDb.GetLng(1050)
        col3.Name = "clmCount"

        'anzeigen
        Dim col4 As New DataGridViewCheckBoxColumn()
        col4.Width = 65
        col4.SortMode = DataGridViewColumnSortMode.[NotSortable]
        col4.HeaderText = LocalisationDb.GetLng(332)
        col4.Name = "clmShow"

        ' Hidden column holding the assignee colour as an ARGB integer. The final index order is 0
        ' name, 1 swatch, 2 count, 3 show, 4 ARGB.
        Dim col5 As New DataGridViewColumn()
        col5.HeaderCell = New Global.Common.Controls.SipSortArrowColumnHeaderCell()
        col5.Width = 65
        col5.Visible = False
        col5.SortMode = DataGridViewColumnSortMode.[Automatic]
        col5.HeaderText = LocalisationDb.GetLng(332)
        col5.Name = "clmArgb"

        lstAss.Columns.Add(col)
        lstAss.Columns.Add(col2)
        lstAss.Columns.Add(col3)
        lstAss.Columns.Add(col4)
        lstAss.Columns.Add(col5)
        lstAss.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

    End Sub

    ''' <summary>
    ''' Builds one row per assignee with five cells, in the same order as the columns from
    ''' CreateAssLst. Each row's swatch is a 20×20 bitmap filled with that assignee's colour.
    ''' </summary>
    Private Sub FillAssLst()
        Dim bmp As Bitmap
        Dim dataTb As New List(Of BaseSmartTextBox.ItemTemplate)

        For i = 0 To builder.assigneeList.Count - 1
            Dim row As New SipViewRow()

            bmp = New Bitmap(20, 20)
            DrawBitmaps(bmp, builder.assigneeList(i).color)

            Dim dtgC As New DataGridViewTextBoxCell()
            dtgC.Value = builder.assigneeList(i).Name
            row.Cells.Add(dtgC)

            Dim dtgI As New DataGridViewImageCell()
            dtgI.Value = bmp
            row.Cells.Add(dtgI)

            dtgC = New DataGridViewTextBoxCell()
            dtgC.Value = builder.assigneeList(i).count
            row.Cells.Add(dtgC)

            Dim dtgChkC As New DataGridViewCheckBoxCell()
            ' Every row starts out checked. MarkAss later sets the real value from each assignee's
            ' disabled flag.
            dtgChkC.Value = True
            row.Cells.Add(dtgChkC)

            dtgC = New DataGridViewTextBoxCell()
            dtgC.Value = builder.assigneeList(i).color.ToArgb

            row.Cells.Add(dtgC)
            ' The row key is the colour's ARGB value, the same value stored in the hidden fifth
            ' cell.
            row.Key = builder.assigneeList(i).color.ToArgb
            lstAss.Rows.Add(row.Key, row)
        Next

        For Each row As SipViewRow In lstAss.Rows
            dataTb.Add(New BaseSmartTextBox.ItemTemplate(CStr(row.Cells(0).Value)))
        Next
        txtSearchAss.ItemList = dataTb

        ' Assignees with the most citations come first.
        lstAss.Sort(lstAss.Columns("clmCount"), System.ComponentModel.ListSortDirection.Descending)
    End Sub

    ''' <summary>
    ''' Fills every column 0–19 of the bitmap; setPixel fills rows 0–19 of one column, so all 400
    ''' pixels get the colour. The 20 here must match the 20×20 size in FillAssLst: a larger bitmap
    ''' would keep unpainted pixels, and a smaller one makes Bitmap.SetPixel throw
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Private Sub DrawBitmaps(ByRef bmp As Bitmap, col As Color)
        Me.setPixel(bmp, col, 0)
        Me.setPixel(bmp, col, 1)
        Me.setPixel(bmp, col, 2)
        Me.setPixel(bmp, col, 3)
        Me.setPixel(bmp, col, 4)
        Me.setPixel(bmp, col, 5)
        Me.setPixel(bmp, col, 6)
        Me.setPixel(bmp, col, 7)
        Me.setPixel(bmp, col, 8)
        Me.setPixel(bmp, col, 9)
        Me.setPixel(bmp, col, 10)
        Me.setPixel(bmp, col, 11)
        Me.setPixel(bmp, col, 12)
        Me.setPixel(bmp, col, 13)
        Me.setPixel(bmp, col, 14)
        Me.setPixel(bmp, col, 15)
        Me.setPixel(bmp, col, 16)
        Me.setPixel(bmp, col, 17)
        Me.setPixel(bmp, col, 18)
        Me.setPixel(bmp, col, 19)
    End Sub

    Private Sub setPixel(ByRef bmp As Bitmap, col As Color, column As Integer)
        ' Paints rows 0 to 19 of the given column in turn.
        bmp.SetPixel(column, 0, col)
        bmp.SetPixel(column, 1, col)
        bmp.SetPixel(column, 2, col)
        bmp.SetPixel(column, 3, col)
        bmp.SetPixel(column, 4, col)
        bmp.SetPixel(column, 5, col)
        bmp.SetPixel(column, 6, col)
        bmp.SetPixel(column, 7, col)
        bmp.SetPixel(column, 8, col)
        bmp.SetPixel(column, 9, col)

        bmp.SetPixel(column, 10, col)
        bmp.SetPixel(column, 11, col)
        bmp.SetPixel(column, 12, col)
        bmp.SetPixel(column, 13, col)
        bmp.SetPixel(column, 14, col)
        bmp.SetPixel(column, 15, col)
        bmp.SetPixel(column, 16, col)
        bmp.SetPixel(column, 17, col)
        bmp.SetPixel(column, 18, col)
        bmp.SetPixel(column, 19, col)
    End Sub

    ''' <summary>
    ''' Enable the Rs-Filter if needed
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetRsFilter()
        ' A checked box means the category is shown, so it is the inverse of the builder's disable
        ' flag. A box is only ever checked here; when a flag is True, the box keeps whatever state
        ' it already has.
        If builder.disableDead = False Then
            chkDead.Checked = True
        End If

        If builder.disableGranted = False Then
            chkGranted.Checked = True
        End If

        If builder.disableNotSpecified = False Then
            chkNotSpecified.Checked = True
        End If

        If builder.disablePublished = False Then
            chkPublished.Checked = True
        End If

        If builder.disableUtility = False Then
            chkUtility.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Set the Statusfilter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetStatus()
        ' Decodes statusFilterVal into the three checkboxes: 1 read, 2 not relevant, 4 unread, 8
        ' read+unread, 16 read+not relevant, 32 unread+not relevant, 64 all three. Any other
        ' value, 0 included, checks nothing. cmdOk_Click encodes with the same table.
        If builder.statusFilterVal = 1 Then
            chkRead.Checked = True
        ElseIf builder.statusFilterVal = 2 Then
            chkNotRel.Checked = True
        ElseIf builder.statusFilterVal = 4 Then
            chkUnread.Checked = True
        ElseIf builder.statusFilterVal = 16 Then
            chkRead.Checked = True
            chkNotRel.Checked = True
        ElseIf builder.statusFilterVal = 8 Then
            chkRead.Checked = True
            chkUnread.Checked = True
        ElseIf builder.statusFilterVal = 32 Then
            chkUnread.Checked = True
            chkNotRel.Checked = True
        ElseIf builder.statusFilterVal = 64 Then
            chkRead.Checked = True
            chkNotRel.Checked = True
            chkUnread.Checked = True
        End If
    End Sub
#End Region

#Region "Misc Enable/Disable"
    ''' <summary>
    ''' Disable Rs-Filter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisableRs()
        ' Only the enabled state changes here. The checked states are kept, so the user's choices
        ' come back when the group is enabled again.
        chkDead.Enabled = False
        chkGranted.Enabled = False
        chkNotSpecified.Enabled = False
        chkPublished.Enabled = False
        chkUtility.Enabled = False
    End Sub

    ''' <summary>
    ''' Enable Rs-Filter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EnableRs()
        chkDead.Enabled = True
        chkGranted.Enabled = True
        chkNotSpecified.Enabled = True
        chkPublished.Enabled = True
        chkUtility.Enabled = True
    End Sub

    ''' <summary>
    ''' enable used Filters
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EnableUsed()
        ' Each group is enabled only when the builder marks it as used; the others stay as Init's
        ' Disable calls left them.
        If builder.useCCFilter Then
            EnableCountry()
            chkCCFilter.Checked = True
        End If
        If builder.useStatusFilter Then
            EnableStatus()
            chkStatusFilter.Checked = True
        End If
        If builder.useYearFilter Then
            EnableYear()
            chkYearFilter.Checked = True
            ' The stored years are set after SetYears has chosen the min and max. If no combo item
            ' equals a stored value, that combo keeps its default.
            comboStart.SelectedItem = builder.yearFilterStart
            comboEnd.SelectedItem = builder.yearFilterEnd
        End If
        If builder.useRsFilter Then
            EnableRs()
            chkRs.Checked = True
        End If
        If builder.useAssFilter Then
            EnableAss()
            chkAssFilter.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Enable Status-Filter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EnableStatus()
        chkNotRel.Enabled = True
        chkRead.Enabled = True
        chkUnread.Enabled = True
    End Sub

    ''' <summary>
    ''' Disable Status-Filter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisableStatus()
        chkNotRel.Enabled = False
        chkRead.Enabled = False
        chkUnread.Enabled = False
    End Sub

    ''' <summary>
    ''' Enable Year-Filter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EnableYear()
        lblFrom.Enabled = True
        lblto.Enabled = True
        comboEnd.Enabled = True
        comboStart.Enabled = True
    End Sub

    ''' <summary>
    ''' Disable Year-Filter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisableYear()
        lblFrom.Enabled = False
        lblto.Enabled = False
        comboEnd.Enabled = False
        comboStart.Enabled = False
    End Sub


    ''' <summary>
    ''' Enable assfilter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EnableAss()
        ' Rows are hidden rather than removed, so their checkbox values survive a disable and
        ' re-enable.
        For Each row As SipViewRow In lstAss.Rows
            row.Visible = True
        Next

        lstAss.ScrollToRow(1)

        chkSelectAllAss.Enabled = True
        cmdSearchAss.Enabled = True
        txtSearchAss.Enabled = True
        ' SetEnabledAdv takes the background colour as well: white while enabled, the system
        ' Control colour while disabled.
        txtSearchAss.SetEnabledAdv(True, Color.White)
    End Sub

    ''' <summary>
    ''' Disable assfilter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisableAss()
        ' Hides every row and disables the select-all and search controls. The grid itself stays
        ' enabled, unlike lstCC in DisableCountry.
        For Each row As SipViewRow In lstAss.Rows
            row.Visible = False
        Next

        chkSelectAllAss.Enabled = False
        cmdSearchAss.Enabled = False
        txtSearchAss.Enabled = False
        txtSearchAss.SetEnabledAdv(False, Color.FromKnownColor(KnownColor.Control))
    End Sub

    ''' <summary>
    ''' Enable Countryfilter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EnableCountry()
        chkSelectAllCc.Enabled = True
        cmdSearchCc.Enabled = True
        lstCC.Enabled = True
        txtSearchCc.Enabled = True
        txtSearchCc.SetEnabledAdv(True, Color.White)

        ' Makes the rows hidden by DisableCountry visible again, then scrolls back to the top.
        For Each row As SipViewRow In lstCC.Rows
            row.Visible = True
        Next

        lstCC.ScrollToRow(0)
    End Sub

    ''' <summary>
    ''' Disable Countryfilter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisableCountry()
        chkSelectAllCc.Enabled = False
        cmdSearchCc.Enabled = False
        lstCC.Enabled = False
        txtSearchCc.Enabled = False
        txtSearchCc.SetEnabledAdv(False, Color.FromKnownColor(KnownColor.Control))
        ' The rows keep their checkbox values while hidden. cmdOk_Click only reads them when the
        ' country filter is checked.
        For Each row As SipViewRow In lstCC.Rows
            row.Visible = False
        Next
    End Sub


#End Region


#Region "Eventhandlers"

    ''' <summary>
    ''' Toggling a filter group only changes which controls are enabled and visible. The builder is
    ''' updated only in cmdOk_Click.
    ''' </summary>
    Private Sub chkAssFilter_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAssFilter.CheckedChanged
        If chkAssFilter.Checked = True Then
            EnableAss()
        Else
            DisableAss()
        End If
    End Sub

    Private Sub chkCCFilter_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkCCFilter.CheckedChanged
        If chkCCFilter.Checked = True Then
            EnableCountry()
        Else
            DisableCountry()
        End If
    End Sub

    Private Sub chkStatusFilter_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkStatusFilter.CheckedChanged
        If chkStatusFilter.Checked = True Then
            EnableStatus()
        Else
            DisableStatus()
        End If
    End Sub

    Private Sub chkYearFilter_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkYearFilter.CheckedChanged
        If chkYearFilter.Checked = True Then
            EnableYear()
        Else
            DisableYear()
        End If
    End Sub

    Private Sub chkRs_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkRs.CheckedChanged
        If chkRs.Checked = True Then
            EnableRs()
        Else
            DisableRs()
        End If
    End Sub

    ''' <summary>
    ''' For a CheckBox, Checked has already been toggled when Click fires, so it holds the new
    ''' state. Hidden rows are changed too. Because this handles Click and not CheckedChanged,
    ''' setting Checked in code does not trigger it.
    ''' </summary>
    Private Sub chkSelectAllCc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAllCc.Click
        If chkSelectAllCc.Checked = True Then
            For Each row As SipViewRow In lstCC.Rows
                row.Cells(3).Value = True
            Next
        Else
            For Each row As SipViewRow In lstCC.Rows
                row.Cells(3).Value = False
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the country select-all: the new Checked state is copied into column 3 of
    ''' every assignee row.
    ''' </summary>
    Private Sub chkSelectAllAss_Click(sender As System.Object, e As System.EventArgs) Handles chkSelectAllAss.Click
        If chkSelectAllAss.Checked = True Then
            For Each row As SipViewRow In lstAss.Rows
                row.Cells(3).Value = True
            Next
        Else
            For Each row As SipViewRow In lstAss.Rows
                row.Cells(3).Value = False
            Next
        End If
    End Sub

    Private Sub cmdSearchCc_Click(sender As System.Object, e As System.EventArgs) Handles cmdSearchCc.Click
        Dim dbox As DialogBox

        ' An empty search box shows a message and stops before any row is touched.
        If txtSearchCc.Text = "" Then
            dbox = New Global.Common.Forms.DialogBox()
            dbox.ShowOk("Please first enter a Country-Name")
            Exit Sub
        End If

        For Each row As SipViewRow In lstCC.Rows
            ' Matches case-insensitively on either the code (cell 0) or the name (cell 1). The
            ' first match is selected and scrolled into view. If nothing matches, nothing happens.
            If LCase(row.Cells(0).Value) = LCase(txtSearchCc.Text) Or LCase((row.Cells(1).Value).ToString) = LCase(txtSearchCc.Text) Then
                row.Selected = True
                lstCC.ScrollToRow(row.Index)
                Exit For
            End If
        Next
    End Sub

    Private Sub cmdSearchAss_Click(sender As System.Object, e As System.EventArgs) Handles cmdSearchAss.Click
        Dim dbox As DialogBox

        If txtSearchAss.Text = "" Then
            dbox = New Global.Common.Forms.DialogBox()
            dbox.ShowOk("Please first enter a Applicant-Name")
            Exit Sub
        End If

        For Each row As SipViewRow In lstAss.Rows
            ' Matches the assignee name in cell 0 only, case-insensitively, stopping at the first
            ' match.
            If LCase(row.Cells(0).Value) = LCase(txtSearchAss.Text) Then
                row.Selected = True
                lstAss.ScrollToRow(row.Index)
                Exit For
            End If
        Next
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        'CheckFilter
        Dim lst As List(Of String)

        ' When the country filter is on, ccFilterLst is replaced by the codes of the unchecked
        ' rows, hidden ones included. For example, with DE checked and FR unchecked the list
        ' becomes ["FR"]. When the filter is off, the list is left as it was.
        If chkCCFilter.Checked = True Then
            'ok save in builderclass
            lst = New List(Of String)
            builder.useCCFilter = True

            'Remove ccs
            Dim b As Object
            For Each row As SipViewRow In lstCC.Rows
                b = row.Cells(3).Value
                If b = False Then
                    lst.Add(row.Cells(0).Value)
                End If

            Next
            builder.ccFilterLst = lst
        Else 'remove
            builder.useCCFilter = False
        End If

        If chkStatusFilter.Checked = True Then
            builder.useStatusFilter = True

            ' Encodes the three checkboxes with the same table SetStatus decodes. If none is
            ' checked, no branch matches, so statusFilterVal keeps its previous value while
            ' useStatusFilter is set True.
            If chkRead.Checked = True And chkNotRel.Checked = False And chkUnread.Checked = False Then
                builder.statusFilterVal = 1
            ElseIf chkRead.Checked = False And chkNotRel.Checked = True And chkUnread.Checked = False Then
                builder.statusFilterVal = 2
            ElseIf chkRead.Checked = False And chkNotRel.Checked = False And chkUnread.Checked = True Then
                builder.statusFilterVal = 4
            ElseIf chkRead.Checked = True And chkNotRel.Checked = True And chkUnread.Checked = False Then
                builder.statusFilterVal = 16
            ElseIf chkRead.Checked = True And chkNotRel.Checked = False And chkUnread.Checked = True Then
                builder.statusFilterVal = 8
            ElseIf chkRead.Checked = False And chkNotRel.Checked = True And chkUnread.Checked = True Then
                builder.statusFilterVal = 32
            ElseIf chkRead.Checked = True And chkNotRel.Checked = True And chkUnread.Checked = True Then
                builder.statusFilterVal = 64
            End If
        Else
            builder.useStatusFilter = False
        End If

        If chkYearFilter.Checked = True Then
            builder.useYearFilter = True
            ' Stores whatever item each combo has selected. If a combo is empty, SelectedItem is
            ' Nothing.
            builder.yearFilterStart = comboStart.SelectedItem
            builder.yearFilterEnd = comboEnd.SelectedItem
        Else
            builder.useYearFilter = False
        End If

        If chkRs.Checked = True Then
            builder.useRsFilter = True

            ' Each checked category is stored as not disabled, and each unchecked one as disabled.
            If chkDead.Checked = True Then
                builder.disableDead = False
            Else
                builder.disableDead = True
            End If

            If chkGranted.Checked = True Then
                builder.disableGranted = False
            Else
                builder.disableGranted = True
            End If

            If chkNotSpecified.Checked = True Then
                builder.disableNotSpecified = False
            Else
                builder.disableNotSpecified = True
            End If

            If chkPublished.Checked = True Then
                builder.disablePublished = False
            Else
                builder.disablePublished = True
            End If

            If chkUtility.Checked = True Then
                builder.disableUtility = False
            Else
                builder.disableUtility = True
            End If

        Else
            ' With the Rs filter off, every disable flag is reset to False, so no category remains
            ' excluded by settings from an earlier run.
            builder.useRsFilter = False
            builder.disableDead = False
            builder.disableGranted = False
            builder.disableNotSpecified = False
            builder.disablePublished = False
            builder.disableUtility = False
        End If

        'Assfilter
        If chkAssFilter.Checked = True Then
            builder.useAssFilter = True
            ' Copies each row's show checkbox into the disabled flag of every assignee with that
            ' name. The inner loop scans all of assigneeList, so one row can update several
            ' assignees.
            For Each row As SipViewRow In lstAss.Rows
                If row.Cells(3).Value = False Then
                    For Each ass As Assignees In builder.assigneeList
                        If ass.Name = row.Cells(0).Value Then
                            ass.disabled = True
                        End If
                    Next
                Else
                    For Each ass As Assignees In builder.assigneeList
                        If ass.Name = row.Cells(0).Value Then
                            ass.disabled = False
                        End If
                    Next
                End If
            Next
        Else
            ' Turning the assignee filter off re-enables every assignee, regardless of what the
            ' grid rows show.
            builder.useAssFilter = False
            For Each ass As Assignees In builder.assigneeList
                ass.disabled = False
            Next
        End If

        ' DialogResult OK tells the caller that the builder now holds new settings.
        Me.DialogResult = Windows.Forms.DialogResult.OK

        Me.Close()
    End Sub
#End Region

    Private Sub frmFilters_Resize(sender As System.Object, e As System.EventArgs) Handles Me.Resize
        ' Recomputes the layout every time the form's size changes.
        SetSize()
    End Sub

    ''' <summary>
    ''' Set the size of the ctrls
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetSize()
        ' Both grids share the form width minus 79 px of margins and gap. Integer conversion
        ' rounds to even: a width of 880 gives 801 / 2 = 400.5, which becomes 400.
        lstCC.Width = ((Me.Width - 79) / 2)
        lstAss.Width = ((Me.Width - 79) / 2)


        ' lstAss starts 41 px to the right of lstCC, which is assumed to sit at x = 15. With each
        ' grid at 400 wide, lstAss.X is 456.
        lstAss.Location = New Point(15 + lstCC.Width + 41, lstAss.Location.Y)
        chkAssFilter.Location = New Point(lstAss.Location.X, chkAssFilter.Location.Y)
        chkSelectAllAss.Location = New Point(lstAss.Location.X, chkSelectAllAss.Location.Y)
        chkRs.Location = New Point(lstAss.Location.X, chkRs.Location.Y)

        ' The Rs sub-checkboxes sit in two columns, 10 px and 152 px in from lstAss's left edge.
        chkGranted.Location = New Point(lstAss.Location.X + 10, chkGranted.Location.Y)
        chkNotSpecified.Location = New Point(lstAss.Location.X + 10, chkNotSpecified.Location.Y)
        chkUtility.Location = New Point(lstAss.Location.X + 10, chkUtility.Location.Y)
        chkPublished.Location = New Point(lstAss.Location.X + 152, chkPublished.Location.Y)
        chkDead.Location = New Point(lstAss.Location.X + 152, chkDead.Location.Y)

        ' Each search button is aligned to the right edge of its own grid.
        cmdSearchCc.Location = New Point(lstCC.Location.X + lstCC.Width - cmdSearchCc.Width, cmdSearchCc.Location.Y)
        cmdSearchAss.Location = New Point(lstAss.Location.X + lstAss.Width - cmdSearchAss.Width, cmdSearchAss.Location.Y)

        ' Each search box takes its grid's width minus 210 px and ends 6 px to the left of its
        ' search button.
        txtSearchAss.Width = lstAss.Width - 210
        txtSearchCc.Width = lstCC.Width - 210
        txtSearchAss.Location = New Point(cmdSearchAss.Location.X - 6 - txtSearchAss.Width, txtSearchAss.Location.Y)
        txtSearchCc.Location = New Point(cmdSearchCc.Location.X - 6 - txtSearchCc.Width, txtSearchCc.Location.Y)

    End Sub

End Class
