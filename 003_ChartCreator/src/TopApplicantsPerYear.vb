' Fetches a top-applicants analysis for a year range as XML, parses it into a list of entries, and
' shows them in a sortable grid with a checkbox per row and a name search list. Start must run
' first: it stores the request settings and fills the entry list that both button handlers read
' later. The OK and Excel handlers collect the ids of the checked rows, request the detailed
' per-year data, and pass the result either to the chart creator or to the applicant exporter.
' Searches raised by the chart creator are passed on as the appPerYear event.
Imports System.Xml
Imports System.Text
Imports IxsaLix
Imports IxsaLix.Types
Imports VelneZa.Analyse
Imports Common.Data
Imports Common.Data.XML
Imports IxsaLix.Settings
Imports Common.Controls
Imports IxsaLix.CommonStrings
Imports Common.Forms
Imports INavOptions
Imports LngSelect

Partial Public Class TopApplicantsPerYear
    Private WithEvents myAppOverview As New ApplicantsOverviewForm
    ''' <summary>
    ''' Entries are kept in the order the server returned them, so index = rank - 1; the handlers
    ''' depend on this to map checked rows back to ids.
    ''' </summary>
    Private ReadOnly m_OverviewAppLst As New List(Of AnalyseEntry)
    Private m_StartYear As Short 'holds the select data range begin
    Private m_EndYear As Short 'holds the select data range end
    Private m_AnlType As ApplicantAnalise
    Private m_Memberbased As Boolean
    Private m_DteType As AnalyseDate
    ''' <summary>
    ''' Declared WithEvents so its AppPerYearSrch event reaches appPerYearSearch.
    ''' </summary>
    Private WithEvents _creator As ChartCreator_Itf
    Private _serverTabId As Long
    Public Event appPerYear(ByVal atId As Long, ByVal year As Short, ByVal svrTabId As Long)

    Public Sub New()
        _creator = New ChartCreator_Itf()
    End Sub

    Public Sub Start(ByVal startYear As Short, ByVal endYear As Short, ByVal anlType As ApplicantAnalise, ByVal isMemberbased As Boolean, ByVal dteType As AnalyseDate, ByVal memLst As Integer(), ByVal serverTabId As Long)
        _serverTabId = serverTabId
        Dim XMLnode As String = ""

        m_Memberbased = isMemberbased
        m_StartYear = startYear
        m_EndYear = endYear
        m_AnlType = anlType
        m_DteType = dteType

        ' The request counts as failed if the call returns False or leaves the XML empty; Or
        ' evaluates both sides.
        If Not getAnlFromServer(XMLnode, startYear, endYear, anlType, isMemberbased, dteType, memLst, serverTabId) Or XMLnode = "" Then
            Dim MyMessageBox As New DialogBox
            MyMessageBox.ShowError("Server Error in Analyse")
            Exit Sub
        End If

        If myAppOverview Is Nothing Or myAppOverview.IsDisposed Then
            myAppOverview = New ApplicantsOverviewForm
        End If

        ' Clearing before parsing keeps entries from an earlier Start from shifting the
        ' rank-to-index mapping.
        m_OverviewAppLst.Clear()
        readXMLForOverview(XMLnode, anlType)
        buildAppOverview(anlType, isMemberbased)

        myAppOverview.Show()
    End Sub

    Private Sub readXMLForOverview(ByVal XML As String, ByVal anlType As ApplicantAnalise)

        Dim xmlD As New XmlDocument()
        ' With no resolver, the document cannot pull in external DTDs or entities while loading.
        xmlD.XmlResolver = Nothing
        xmlD.LoadXml(XML)

        ' Each child of RN/topapp is one applicant whose children are read by position: 0 id, 1
        ' name, 2 count, and 3 max count only for automatic classification.
        Dim lstNode As XmlElement = DirectCast(xmlD.SelectSingleNode("RN/topapp"), XmlElement)

        Dim applicantNds As XmlNode
        For Each applicantNds In lstNode
            Dim appEntry As New AnalyseEntry
            appEntry.Id = CLng(applicantNds.ChildNodes(0).InnerText)     'ID
            appEntry.Name = applicantNds.ChildNodes(1).InnerText     'Name 
            appEntry.Name = EntityConverter.Convert(appEntry.Name, True)
            ' After entity conversion, line breaks and semicolons become spaces, so "A<BR>B;C"
            ' becomes "A B C" and shows on one grid line.
            appEntry.Name = Replace(appEntry.Name, "<BR>", " ")
            appEntry.Name = Replace(appEntry.Name, ";", " ")
            ' CLng throws if the text is not numeric, which aborts the whole parse.
            appEntry.Count = CLng(applicantNds.ChildNodes(2).InnerText)     'Anzahl Bewerber

            If anlType = ApplicantAnalise.AutomaticClassification Then
                appEntry.MaxCount = CLng(applicantNds.ChildNodes(3).InnerText)    'Anzahl Bewerber
            End If

            m_OverviewAppLst.Add(appEntry)
        Next
    End Sub

    Private Sub buildAppOverview(ByVal anlType As ApplicantAnalise, ByVal isMemberbased As Boolean)
        ' The counter gives both the row key and the rank, so the first parsed entry gets rank 1.
        Dim i As Integer = 0 'for the row key
        myAppOverview.lstTopApp.Rows.Clear()
        myAppOverview.lstTopApp.Columns.Clear()

        Dim clmCheck As New DataGridViewCheckBoxColumn
        clmCheck.Width = 75
        clmCheck.HeaderText = LocalisationDb.GetLng(2778)
        clmCheck.Name = "clmCheck"

        Dim clmRank = New DataGridViewColumn(New DataGridViewTextBoxCell)
        clmRank.HeaderCell = New SipSortArrowColumnHeaderCell()
        clmRank.Width = 55
        clmRank.SortMode = DataGridViewColumnSortMode.Automatic
        clmRank.HeaderText = LocalisationDb.GetLng(1021) '"Pos"
        clmRank.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        clmRank.Name = "clmRank"

        Dim clmAppName = New DataGridViewColumn(New DataGridViewTextBoxCell)
        clmAppName.HeaderCell = New SipSortArrowColumnHeaderCell()
        clmAppName.SortMode = DataGridViewColumnSortMode.Automatic
        clmAppName.HeaderText = LocalisationDb.GetLng(78) '"Bewerber"
        clmAppName.Name = "clmApp"

        Dim clmAppCount = New DataGridViewColumn(New DataGridViewTextBoxCell)
        clmAppCount.HeaderCell = New SipSortArrowColumnHeaderCell()
        clmAppCount.Width = 90
        clmAppCount.SortMode = DataGridViewColumnSortMode.Automatic
        clmAppCount.HeaderText = LocalisationDb.GetLng(1050)  '"Anzahl"
        clmAppCount.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        clmAppCount.Name = "clmCount"

        myAppOverview.lstTopApp.Columns.Add(clmCheck)
        myAppOverview.lstTopApp.Columns.Add(clmRank)
        myAppOverview.lstTopApp.Columns.Add(clmAppName)
        myAppOverview.lstTopApp.Columns.Add(clmAppCount)


        For Each appEntry As AnalyseEntry In m_OverviewAppLst

            Dim aRow As New SipViewRow()

            Dim dgvCheck As New DataGridViewCheckBoxCell
            dgvCheck.Value = False
            aRow.Cells.Add(dgvCheck)

            Dim dgvTxt As New DataGridViewTextBoxCell

            ' Rank is the entry's position in m_OverviewAppLst, not its place after sorting;
            ' Ok_Clicked and ExcelExport subtract 1 from it to find the entry.
            dgvTxt.Value = i + 1 'adding the rank. the consecutive number
            aRow.Cells.Add(dgvTxt)

            dgvTxt = New DataGridViewTextBoxCell
            dgvTxt.Value = appEntry.Name
            aRow.Cells.Add(dgvTxt)

            dgvTxt = New DataGridViewTextBoxCell
            dgvTxt.Value = appEntry.Count
            aRow.Cells.Add(dgvTxt)

            myAppOverview.lstTopApp.Rows.Add(CLng(i), aRow)
            i += 1
        Next

        ' Sorting by count happens after all rows are added, so the ranks keep server order. For
        ' example, if counts arrive as 5, 9, the rows show rank 2 above rank 1.
        myAppOverview.lstTopApp.Sort(myAppOverview.lstTopApp.Columns("clmCount"), System.ComponentModel.ListSortDirection.Descending)
        ' Index 2 is the name column, which takes the spare width; the rank column keeps its fixed
        ' 55.
        myAppOverview.lstTopApp.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        myAppOverview.lstTopApp.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.None

        Dim lStr As New List(Of BaseSmartTextBox.ItemTemplate)
        ' The search list gets names in server order, not in grid order.
        For Each s As AnalyseEntry In m_OverviewAppLst
            lStr.Add(New BaseSmartTextBox.ItemTemplate(s.Name))
        Next
        myAppOverview.textBoxSmrt.ItemList = lStr

        ' Both classification types get the same title for a given member setting; any other
        ' analysis type leaves the window title unchanged.
        If isMemberbased Then

            If anlType = ApplicantAnalise.AutomaticClassification Then
                myAppOverview.Text = LocalisationDb.GetLng(2785) '"Mitglieder mit den höchsten Anzahlen an Bewerber pro Jahr"
            ElseIf anlType = ApplicantAnalise.UserClassification Then
                myAppOverview.Text = LocalisationDb.GetLng(2785)
            End If
        Else

            If anlType = ApplicantAnalise.AutomaticClassification Then
                myAppOverview.Text = LocalisationDb.GetLng(2784) '"Top Bewerber pro Jahr"
            ElseIf anlType = ApplicantAnalise.UserClassification Then
                myAppOverview.Text = LocalisationDb.GetLng(2784)
            End If
        End If


    End Sub

    Private Sub Ok_Clicked() Handles myAppOverview.OkClicked
        Dim xmlMultiAppStr As String = ""

        Dim appLst As New List(Of Long)

        ' Rows are read in their current display order, so the id list follows the grid sort
        ' rather than the rank.
        For Each r As SipViewRow In myAppOverview.lstTopApp.Rows

            ' Cell 0 is the checkbox column and cell 1 the rank column.
            If CBool(r.Cells(0).Value) Then
                ' Rows are matched back to entries by rank, which is the 1-based position in the list.
                appLst.Add(m_OverviewAppLst(CInt(r.Cells(1).Value) - 1).Id)
            End If
        Next

        ' Same failure rule as in Start: a False result or empty XML shows an error and stops.
        If Not getGraphicalAnlFromServer(appLst, xmlMultiAppStr) Or xmlMultiAppStr = "" Then
            Dim MyMessageBox As New DialogBox
            MyMessageBox.ShowError("Server Error in Analyse")
            Exit Sub
        End If

        ' The chart creator is rebuilt only if it is Nothing; one made in New is reused.
        If _creator Is Nothing Then
            _creator = New ChartCreator_Itf()
        End If

        ' Combines the settings stored by Start with the cumulative checkbox as read now; the last
        ' argument is True only for user classification.
        _creator.CreateAppPerYearAnl(xmlMultiAppStr, _serverTabId, m_Memberbased, myAppOverview.chkCummulated.Checked, m_DteType, m_AnlType = ApplicantAnalise.UserClassification)
    End Sub

    Private Sub ExcelExport() Handles myAppOverview.ExcelExport
        Dim xmlMultiAppStr As String = ""
        Dim fileName = ""

        Dim appLst As New List(Of Long)

        Dim inExp As New InExport.Analyse.ApplicantExport

        ' Selection works the same way as in Ok_Clicked: each checked row's rank - 1 indexes the
        ' entry list.
        For Each r As SipViewRow In myAppOverview.lstTopApp.Rows

            If CBool(r.Cells(0).Value) Then
                appLst.Add(m_OverviewAppLst(CInt(r.Cells(1).Value) - 1).Id)
            End If
        Next

        If Not getGraphicalAnlFromServer(appLst, xmlMultiAppStr) Or xmlMultiAppStr = "" Then
            Dim MyMessageBox As New DialogBox
            MyMessageBox.ShowError("Server Error in Analyse")
            Exit Sub
        End If

        inExp.Start(xmlMultiAppStr, fileName)
    End Sub

    ''' <summary>
    ''' Passes the chart creator's search request on unchanged to this class's own listeners.
    ''' </summary>
    Private Sub appPerYearSearch(ByVal atId As Long, ByVal year As Short, ByVal svrTabId As Long) Handles _creator.AppPerYearSrch
        RaiseEvent appPerYear(atId, year, svrTabId)
    End Sub

    Public Sub Dispose()
        ' Closes the overview only if it is still alive; a window the user already closed is
        ' skipped.
        If Not myAppOverview.IsDisposed Then
            myAppOverview.Close()
        End If
    End Sub

End Class
