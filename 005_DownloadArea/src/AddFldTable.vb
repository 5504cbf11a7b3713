' Hosts one editing column per additional field of a document, laid out either as a grid inside a
' TableLayoutPanel or as side-by-side columns separated by splitters. InitAsTLP or InitAsSplit
' must run first: each builds the columns, snapshots them into _AddCols via SetAddCols, loads
' autocomplete suggestions and sets _bInit, and later members loop over _AddCols.
' LoadAddFieldValues fills the columns for one document, column edits bubble up as
' SomethingChaged, and Save sends every changed field to the server in one batch and reports which
' fields were refused. Deleting a suggestion in a column removes it from the stored list on a
' background thread.
Imports VelneZa.InAdditionalField
Imports SIP.Core.AdditionalFields
Imports SIP.Core

Public Class AddFldTable
    Inherits Panel

    Sub New()
        MyBase.New()
    End Sub

    Event SomethingChaged()

    Public Enum EShowMode
        eShowAsTable
        eShowAsSplitRow
    End Enum

    ''' <summary>
    ''' Passed to each column when it is created, so it must be set before InitAsTLP or InitAsSplit
    ''' to have any effect.
    ''' </summary>
    Private mMakeHeaderFlat As Boolean = False
    Property MakeHeaderFlat() As Boolean
        Get
            Return mMakeHeaderFlat
        End Get
        Set(ByVal value As Boolean)
            mMakeHeaderFlat = value
        End Set
    End Property
    Private _tlp As TableLayoutPanel = Nothing
    ''' <summary>
    ''' Next free grid cell for AddColumnTLP; the column index wraps to 0 and the row index advances
    ''' each time a row fills up.
    ''' </summary>
    Private _iColIndex As Integer = 0
    Private _iRowIndex As Integer = 0
    Private _eShowMode As EShowMode
    Private _bInit As Boolean = False

    ''' <summary>
    ''' Only AddColumnSplit increments this, and AdaptColumnsWidth divides the client width by it.
    ''' </summary>
    Private _nSplitColumns As Integer = 0
    ''' <summary>
    ''' Snapshot of the column controls taken by SetAddCols; it stays Nothing until an Init method
    ''' has run, so the members that loop over it need initialisation first.
    ''' </summary>
    Private _AddCols As List(Of AddFldTabCol)

    Public Sub InitAsSplit(fldLst As VelneZa.AdditionalFieldList)
        _eShowMode = EShowMode.eShowAsSplitRow
        Dim lastId As Long = 0
        For Each fld As VelneZa.AdditionalField In fldLst.Values
            ' Each column gets an equal share of the client width minus 2 pixels for its splitter,
            ' e.g. 400 px and 4 fields give 100 - 2 = 98.
            AddColumnSplit(fld.Id.ToString, fld.Name, Convert.ToInt32(Me.ClientSize.Width / fldLst.Count) - 2)
            lastId = fld.Id
        Next
        Me.SetAddCols()
        ' The last field's column is docked Fill so it takes whatever width remains; with an empty
        ' list lastId stays 0 and FindControl finds no column.
        SetSplitColDock(lastId.ToString, DockStyle.Fill)
        Me.AddAutoCompleteItems()
        _bInit = True
    End Sub
    Public Sub InitAsTLP(ByVal fldLst As VelneZa.AdditionalFieldList, Optional nColumnCount As Integer = 5)
        _eShowMode = EShowMode.eShowAsTable

        _tlp = New TableLayoutPanel
        _tlp.Dock = DockStyle.Top

        ' Five is the default; the general branch yields the same 20% split, and e.g. 3 columns
        ' get 33.33% each.
        If nColumnCount = 5 Then
            _tlp.ColumnCount = 5
            _tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 20))
            _tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 20))
            _tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 20))
            _tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 20))
            _tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 20))
        Else
            _tlp.ColumnCount = nColumnCount
            Dim fPercent As Single = 100.0F / CSng(nColumnCount)

            For i As Integer = 0 To nColumnCount - 1
                _tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, fPercent))
            Next
        End If

        _tlp.RowCount = 1
        _tlp.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        Me.Controls.Add(_tlp)
        For Each fld As VelneZa.AdditionalField In fldLst.Values
            AddColumnTLP(fld.Id.ToString, fld.Name, CInt(Me.Width / fldLst.Count))
        Next
        Me.SetAddCols()
        Me.AddAutoCompleteItems()
        _bInit = True
    End Sub


    Private Sub AddColumnTLP(ByVal inName As String, ByVal inHeader As String,
                             ByVal inWidth As Integer)
        Dim col As New AddFldTabCol(inName, inHeader, inWidth, mMakeHeaderFlat)
        AddHandler col.SomethingChaged, AddressOf Col_SomethingChanged
        AddHandler col.ItemDeleted, AddressOf Col_ItemDeleted
        col.Dock = DockStyle.Fill
        ' Placed in the current cell; with 5 columns and 7 fields, fields 1 to 5 fill row 0 and
        ' fields 6 and 7 land in row 1.
        _tlp.Controls.Add(col, _iColIndex, _iRowIndex)
        _iColIndex += 1

        ' When a row fills up, a new auto-sized row is appended and the panel grows by one column
        ' height; this also happens after the last field when the field count is an exact multiple
        ' of the column count.
        If _iColIndex = _tlp.ColumnCount Then
            Me.Dock = DockStyle.Top
            _iColIndex = 0
            _iRowIndex += 1
            _tlp.RowCount += 1
            _tlp.RowStyles.Add(New RowStyle(SizeType.AutoSize))
            Me.Height += col.Height
            _tlp.Height = Me.Height
        End If

        ' Moving each new column to index 0 reverses the collection order, so _AddCols later lists
        ' the columns last-added first.
        _tlp.Controls.SetChildIndex(col, 0)
    End Sub

    Private Sub AddColumnSplit(ByVal inName As String, ByVal inHeader As String,
                               ByVal inWidth As Integer)
        ' A splitter must always reside between two columns -> first splitter then column 
        If Me.Controls.Count > 0 Then

            ' The splitter is added before its column and brought to the front, so docking lays it
            ' out after the previous column and it sits directly to that column's right.
            Dim split As New Splitter
            split.BackColor = Color.LightGray
            split.Dock = DockStyle.Left
            split.Width = 2
            Me.Controls.Add(split)
            Me.Controls.SetChildIndex(split, 0)

            AddHandler split.SplitterMoved, AddressOf Col_SplitterMoved
        End If

        Dim col As New AddFldTabCol(inName, inHeader, inWidth, mMakeHeaderFlat)
        AddHandler col.SomethingChaged, AddressOf Col_SomethingChanged
        AddHandler col.ItemDeleted, AddressOf Col_ItemDeleted
        Me.Controls.Add(col)
        Me.Controls.SetChildIndex(col, 0)

        _nSplitColumns += 1
    End Sub

    Private Sub Col_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs)
    End Sub

    Public Sub AdaptColumnsWidth()
        If _nSplitColumns > 0 Then
            ' In table mode _nSplitColumns stays 0, so this does nothing there.
            Dim ColumWidth As Integer = CInt(ClientSize.Width / CDbl(_nSplitColumns))
            For Each col As AddFldTabCol In _AddCols
                col.Width = ColumWidth - 2
            Next
        End If
    End Sub
    ''' <summary>
    ''' Linear search of _AddCols by Name; returning Nothing lets SetText and SetSplitColDock skip
    ''' unknown names silently.
    ''' </summary>
    Private Function FindControl(ByVal sNameAndKey As String) As AddFldTabCol
        For Each col As AddFldTabCol In _AddCols
            If col.Name = sNameAndKey Then
                FindControl = col
                Exit Function
            End If
        Next

        FindControl = Nothing
    End Function

    ''' <summary>
    ''' Rebuilds _AddCols from the hosting collection: the grid's controls in table mode, the
    ''' panel's own controls in split mode, where the type test skips the splitters.
    ''' </summary>
    Private Sub SetAddCols()
        _AddCols = New List(Of AddFldTabCol)
        Dim controls As Control.ControlCollection = Nothing
        Dim col As AddFldTabCol = Nothing
        If _eShowMode = EShowMode.eShowAsTable Then
            If _tlp IsNot Nothing Then
                controls = _tlp.Controls
            End If
        Else
            controls = Me.Controls
        End If

        If controls IsNot Nothing Then
            For Each tmpControl As Object In controls
                If TypeOf tmpControl Is AddFldTabCol Then
                    col = DirectCast(tmpControl, AddFldTabCol)
                    _AddCols.Add(col)
                End If
            Next

        End If
    End Sub

    Public Sub AddAutoCompleteItems()
        For Each col As AddFldTabCol In _AddCols
            ' Column names hold the field Ids, so each must parse as Int32 to fetch that field's
            ' suggestion list.
            col.AddAutoCompleteItems(AutoComplete.GetItemList(Convert.ToInt32(col.Name)))
        Next
    End Sub

    Public Sub LoadAddFieldValues(ByVal docId As Long)
        If _bInit Then
            ' Columns are cleared first so fields with no stored data for this document show
            ' empty; before initialisation the call does nothing.
            Me.Clear()
            Dim fldList As New VelneZa.AdditionalFieldList()
            ' Data for this single document is fetched once, and each column takes the values
            ' whose FldId string equals its Name.
            Dim allData As VelneZa.AdditionalFieldDataList = VelneZa.InAdditionalField.GetFieldData(New Long() {docId}, False, fldList)
            For Each col As AddFldTabCol In _AddCols
                For Each data As VelneZa.AdditionalFieldData In allData
                    If col.Name = data.FldId.ToString Then
                        col.SetText(data.Value)
                    End If
                Next
            Next
        End If
    End Sub

    Private Sub Col_ItemDeleted(fldId As Long, txt As String)
        ' The removal runs on a new thread, so the column's event returns without waiting; any
        ' exception there is caught and shown as a message.
        Dim th As New Threading.Thread(Sub() TH_DeleteItem(fldId, txt))
        th.Start()
    End Sub
    Private Sub TH_DeleteItem(fldId As Long, txt As String)
        Try
            AutoComplete.DeleteVal(fldId, txt)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return
    End Sub

    Private Sub Col_SomethingChanged()
        RaiseEvent SomethingChaged()
    End Sub

    Public Sub SetText(ByVal inName As String, ByVal inText As String)
        Dim col As AddFldTabCol = FindControl(inName)
        If col IsNot Nothing Then
            col.SetText(inText)
        End If
    End Sub

    Public Sub SetSplitColDock(ByVal inName As String, ByVal dock As DockStyle)
        Dim col As AddFldTabCol = FindControl(inName)
        If col IsNot Nothing Then
            col.Dock = dock
        End If
    End Sub

    ''' <summary>
    ''' Only columns flagged as changed are sent, one request per field collected in reqMan, with
    ''' all replies read at once. Returns True when nothing changed or every reply was accepted;
    ''' outAddFldData receives the changed fields minus those refused for lack of permission.
    ''' </summary>
    Public Function Save(ByVal docId As Long, ByVal memId As Long,
                         ByVal usrId As Long,
                         ByRef outAddFldData As VelneZa.AdditionalFieldDataList) As Boolean
        Dim reqMan As New VelneZa.RequestManager.RequestManager_Itf

        Dim bAddFldChanged As Boolean = False
        Dim myAddFldList As New VelneZa.AdditionalFieldDataList
        reqMan.Init()
        For Each tlpChild As AddFldTabCol In _AddCols
            If tlpChild.IsChanged Then
                Dim fldId As Long = Convert.ToInt64(tlpChild.Name)
                Dim sText As String = tlpChild.GetText
                Dim sXML As String = VelneZa.InAdditionalField.CreateSetFieldXML(docId, fldId, sText)
                ' The saved text is also offered as suggestions, split on ';' and ','; e.g.
                ' "a;b,c" adds a, b and c.
                tlpChild.AddAutoCompleteItems(sText.Replace(";", ",").Split(","c))
                ' The changed flag is cleared only once the server has accepted the field, so a
                ' refused or failed field still counts as changed afterwards.
                reqMan.AddRequest(VelneZa.ServerObject.Type.InAdditionalField, sXML, fldId)
                myAddFldList.Add(New VelneZa.AdditionalFieldData(fldId, sText, docId, memId,
                                                                         New VelneZa.User.Model(-99, ""),
                                                                         New Date))
                bAddFldChanged = True
            End If
        Next

        Dim retVals As Dictionary(Of Integer, VelneZa.RequestManager.ServerResponse) = Nothing

        Dim bOK As Boolean = False

        If bAddFldChanged Then
            ' If GetResponse fails, bOK stays False, no changed flag is cleared and outAddFldData
            ' keeps every changed field.
            If reqMan.GetResponse(retVals) Then
                bOK = True
                Dim i As Integer
                Dim resp As VelneZa.RequestManager.ServerResponse
                Dim sNoPerm As String = ""
                For Each tlpChild As AddFldTabCol In _AddCols
                    ' Replies are keyed by field Id as Integer, so each column name is parsed back
                    ' to find its own reply; unchanged columns sent no request and have no key.
                    i = Integer.Parse(tlpChild.Name)

                    If retVals.ContainsKey(i) Then
                        resp = retVals(i)
                        ' A refused field is named in the message, dropped from the output list
                        ' and left flagged as changed.
                        If resp.retId = -8465 Then 'keine Berechtigung
                            bOK = False
                            sNoPerm = sNoPerm & "'" & tlpChild.Header & "',"
                            myAddFldList.RemoveByFldId(CLng(tlpChild.Name))
                        Else
                            tlpChild.SetChanged(False)
                        End If
                    End If
                Next
                If Not bOK Then 'mind. ein Write-Fehler -> Meldung auswerfen
                    ' Trim drops the trailing comma left by the concatenation above.
                    sNoPerm = "No permission for following fields: " & sNoPerm.Trim(","c)
                    MsgBox(sNoPerm)
                End If
            End If
        Else
            bOK = True 'Nix geändert 
        End If

        outAddFldData = myAddFldList
        Return bOK
    End Function

    ''' <summary>
    ''' Scans every column and is True if any one of them is flagged as changed.
    ''' </summary>
    ReadOnly Property SomethingChanged() As Boolean
        Get
            Dim bChanged As Boolean = False
            For Each tlpChild As AddFldTabCol In _AddCols
                If tlpChild.IsChanged Then
                    bChanged = True
                End If
            Next
            SomethingChanged = bChanged
        End Get
    End Property

    ''' <summary>
    ''' Clears only the changed flags, leaving the column texts as they are.
    ''' </summary>
    Public Sub Reset2Unchanged()
        For Each tlpChild As AddFldTabCol In _AddCols
            tlpChild.SetChanged(False)
        Next
    End Sub

    ''' <summary>
    ''' Called by LoadAddFieldValues before it refills the columns.
    ''' </summary>
    Public Sub Clear()
        For Each tlpChild As AddFldTabCol In _AddCols
            tlpChild.Clear()
        Next
    End Sub


End Class
