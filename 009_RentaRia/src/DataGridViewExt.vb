' DataGridViewExt is a grid whose rows are DataGridViewRowExt objects, each carrying a Long Key
' beside its cell values. Every add or insert builds a fresh row, creates its cells against this
' grid, copies the values in, and sets Key before handing the row to Rows. Lookups, duplicate
' checks and the CheckedKeys setter all scan the rows one by one and compare Key. Clicking an
' editable checkbox cell toggles it when m_bAutomaticCheck is set.
Imports System.Windows.Forms
Imports System.Drawing
''' <summary>A DataGridView for use with Inav applications.</summary>
Public Class DataGridViewExt
    Inherits System.Windows.Forms.DataGridView


    ''' <summary>If the row is a checkbox, than check/uncheck the box by clicking.</summary>
    Public m_bAutomaticCheck As Boolean = True

    Public Sub New()
        ' The grid builds rows it creates itself from this template. Installing an extended
        ' template lets the For Each loops below type every row as DataGridViewRowExt.
        RowTemplate = New DataGridViewRowExt
    End Sub

    ''' <summary>New implementation: Access the keys of the rows via the RowTemplate object.</summary>
    Public Shadows Property RowTemplate() As DataGridViewRowExt
        Get
            ' The base property is typed DataGridViewRow. Returning it as DataGridViewRowExt
            ' depends on the constructor having installed an extended template.
            Return MyBase.RowTemplate
        End Get
        Set(ByVal value As DataGridViewRowExt)
            MyBase.RowTemplate = value
        End Set
    End Property

    ''' <summary>Add a complete row.</summary>
    Public Function AddRow(ByVal key As Integer, ByVal Row As Object()) As Integer
        'Add the row to display at client
        Dim dataGridRow As DataGridViewRowExt = New DataGridViewRowExt
        ' CreateCells makes one cell per column of this grid, so Row must hold no more values than
        ' there are columns.
        dataGridRow.CreateCells(Me)

        'Add Cells Data
        For I As Integer = 0 To Row.Length - 1
            dataGridRow.Cells(I).Value = Row(I)
        Next

        dataGridRow.Key = key
        ' Rows.Add returns the index of the new row, and that index is passed on to the caller.
        Return Rows.Add(dataGridRow)
    End Function

    ''' <summary>
    ''' With bNoDoublets, a row whose Key is already present is skipped and -1 is returned. Rows
    ''' never given a key all keep -1, so a second such row counts as a duplicate. The column filter
    ''' clears the grid and then calls this with True, which keeps each Key once.
    ''' </summary>
    Public Function AddRowAsCopyOf(ByVal Row As DataGridViewRowExt, ByVal bNoDoublets As Boolean) As Integer
        If bNoDoublets Then
            Dim bFound As Boolean = False
            For Each sourceRow As DataGridViewRowExt In Me.Rows
                If Row.Key = sourceRow.Key Then
                    bFound = True
                    Exit For
                End If
            Next
            If bFound Then
                Return -1
            End If
        End If

        'Add the row to display at client
        Dim dataGridRow As DataGridViewRowExt = New DataGridViewRowExt
        dataGridRow.CreateCells(Me)

        'Add Cells Data
        For Each dgcell As DataGridViewCell In Row.Cells
            ' Values are placed by each source cell's ColumnIndex rather than by position, so the
            ' source grid's column layout must match this one.
            Dim iColIndex As Integer = dgcell.ColumnIndex
            dataGridRow.Cells(iColIndex).Value = dgcell.Value
        Next

        dataGridRow.Key = Row.Key
        Return Rows.Add(dataGridRow)
    End Function

    ''' <summary>
    ''' This does the same copy as AddRowAsCopyOf, but copies cells by position, does no duplicate
    ''' check, and puts the row at rowIndex.
    ''' </summary>
    Public Sub InsertRowAsCopyOf(ByVal rowIndex As Integer, ByVal Row As DataGridViewRowExt)
        'Add the row to display at client
        Dim dataGridRow As DataGridViewRowExt = New DataGridViewRowExt
        dataGridRow.CreateCells(Me)

        'Add Cells Data
        For i As Integer = 0 To Row.Cells.Count - 1
            dataGridRow.Cells(i).Value = Row.Cells(i).Value
        Next

        dataGridRow.Key = Row.Key
        Rows.Insert(rowIndex, dataGridRow)
    End Sub

    ''' <summary>
    ''' A linear scan over all rows that stops at the first match. An empty grid gives False.
    ''' </summary>
    Public Function HasKey(ByVal keyLook As Long) As Boolean
        Dim bRet As Boolean = False
        For Each Row As DataGridViewRowExt In Rows
            If Row.Key = keyLook Then
                bRet = True
                Exit For
            End If
        Next
        Return bRet
    End Function

    ''' <summary>
    ''' As the default property, grid(i) returns row i. A negative index gives Nothing. An index
    ''' past the end shows the exception text and also gives Nothing.
    ''' </summary>
    Default Public ReadOnly Property ItemByIndex(ByVal rowIndex As Integer) As DataGridViewRowExt
        Get
            Dim retRow As DataGridViewRowExt = Nothing
            Try
                If rowIndex >= 0 Then
                    retRow = Me.Rows(rowIndex)
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            Return retRow
        End Get
    End Property

    ''' <summary>
    ''' Returns the first row whose Key equals nKey, or Nothing. Asking for -1 returns the first row
    ''' never given a key.
    ''' </summary>
    Public ReadOnly Property ItemByKey(ByVal nKey As Long) As DataGridViewRowExt
        Get
            Dim retRow As DataGridViewRowExt = Nothing
            Try
                For Each Row As DataGridViewRowExt In Me.Rows
                    If Row.Key = nKey Then
                        retRow = Row
                        Exit For
                    End If
                Next
                Return retRow
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            Return retRow
        End Get
    End Property

    ''' <summary>
    ''' Exactly one column takes the remaining width. All other columns go back to NotSet, which
    ''' follows the grid's AutoSizeColumnsMode. A colIdx that matches no column leaves every column
    ''' at NotSet.
    ''' </summary>
    Public Sub SetAutoSizeColumn(ByVal colIdx As Integer)
        For Each col As DataGridViewColumn In Columns
            If col.Index = colIdx Then
                col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            Else
                col.AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet
            End If
        Next
    End Sub

    ' Handles the CellClick event of a DataGridView control.
    Protected Overrides Sub OnCellClick(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        ' The base call raises CellClick first, so handlers see the checkbox value from before the
        ' toggle.
        MyBase.OnCellClick(e)
        Try
            ' Header clicks carry index -1 and are ignored.
            If e.RowIndex > -1 And e.ColumnIndex > -1 Then
                If m_bAutomaticCheck Then
                    Dim sAct As DataGridViewCell = Me.Rows(e.RowIndex).Cells(e.ColumnIndex)
                    If TypeOf sAct Is DataGridViewCheckBoxCell Then
                        If Not sAct.ReadOnly Then
                            ' CBool of an unset value (Nothing) is False, so an empty box becomes
                            ' True on its first click.
                            If CBool(sAct.Value) Then
                                sAct.Value = False
                            Else
                                sAct.Value = True
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the rows whose cell in column converts to True. The list is empty in design mode, or
    ''' when column is not a checkbox column.
    ''' </summary>
    Public ReadOnly Property CheckedRows(ByVal column As Integer) As ArrayList
        Get
            Dim retList As New ArrayList
            If DesignMode Then Return retList
            If Not TypeOf Columns.Item(column) Is DataGridViewCheckBoxColumn Then Return retList
            For Each Row As DataGridViewRowExt In Rows
                If Convert.ToBoolean(Row.Cells(column).Value) Then
                    retList.Add(Row)
                End If
            Next

            Return retList
        End Get
    End Property

    ''' <summary>
    ''' The setter only ever checks boxes. Rows whose keys are absent from Value keep their state,
    ''' and keys with no matching row are skipped. Each key costs a full ItemByKey scan.
    ''' </summary>
    Public Property CheckedKeys(ByVal column As Integer) As List(Of Long)
        Get
            Dim retList As New List(Of Long)
            Dim rowList As ArrayList = CheckedRows(column)
            For Each Row As DataGridViewRowExt In rowList
                retList.Add(Row.Key)
            Next
            Return retList
        End Get
        Set(ByVal Value As List(Of Long))
            If DesignMode Then Exit Property
            For Each key As Long In Value
                Dim rowExt As DataGridViewRowExt = ItemByKey(key)
                If rowExt IsNot Nothing Then rowExt.Cells(column).Value = True
            Next
        End Set
    End Property

    ''' <summary>
    ''' If the grid rejects the scroll position with InvalidOperationException, the call has no
    ''' effect.
    ''' </summary>
    Public Sub ScrollToRow(ByVal idx As Integer)
        Try
            Me.FirstDisplayedScrollingRowIndex = idx
        Catch ex As System.InvalidOperationException

        End Try
    End Sub

    ''' <summary>
    ''' The width starts from Width and drops the row header width when headers show. It drops a
    ''' vertical scrollbar width when the visible rows are taller than the control, and it drops
    ''' DefaultMargin.Left. Example: 500 - 41 - 17 - 3 = 439.
    ''' </summary>
    Public Function GetAvailableColumnsWidth() As Integer
        Dim sbWidth As Integer = 0
        If Me.Height < Me.Rows.GetRowsHeight(DataGridViewElementStates.Visible) Then
            sbWidth = System.Windows.Forms.SystemInformation.VerticalScrollBarWidth
        End If
        Dim rhWidth As Integer = 0
        If Me.RowHeadersVisible Then
            rhWidth = Me.RowHeadersWidth
        End If
        Return Width - rhWidth - sbWidth - DefaultMargin.Left
    End Function

    ''' <summary>
    ''' On every selection change, the selection colours are set back to the system highlight
    ''' colours.
    ''' </summary>
    Private Sub DataGridViewExt_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SelectionChanged
        Me.DefaultCellStyle.SelectionForeColor = SystemColors.HighlightText
        Me.DefaultCellStyle.SelectionBackColor = SystemColors.Highlight
    End Sub

End Class

''' <summary>
''' Key defaults to -1, which the grid's lookups treat as an ordinary value. UniqueKey starts as
''' Nothing.
''' </summary>
Public Class DataGridViewRowExt
    Inherits System.Windows.Forms.DataGridViewRow
    Private m_Key As Long = -1
#Region " Overidden Interface "

    ''' <summary>
    ''' Overriding Clone lets copies made from the template or by the grid keep Key. UniqueKey is
    ''' not copied.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim objclone As DataGridViewRowExt
        objclone = CType(MyBase.Clone(), DataGridViewRowExt)
        objclone.Key = m_Key
        Return objclone
    End Function

    Property Key() As Long
        Get
            Return m_Key
        End Get
        Set(ByVal Value As Long)
            m_Key = Value
        End Set
    End Property

    Private m_UniqueKey As String
    Property UniqueKey() As String
        Get
            Return m_UniqueKey
        End Get
        Set(ByVal Value As String)
            m_UniqueKey = Value
        End Set
    End Property
#End Region
End Class
