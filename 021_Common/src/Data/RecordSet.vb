' Loads a query result into a DataTable through the connection's data adapter and command builder,
' then acts as a cursor over it. ReadNext moves meRowIndex, and SetDataRow fixes the current row
' that Value and its typed variants read and write. Rows made by AddNew wait in a pending list
' until Update adds them to the table and writes all changes through the adapter. ArrayInsert
' writes many rows in batches and, on non-SQLite connections, skips rows whose primary key already
' exists, using the key tree that InitValueList builds.
Imports Common.Diagnostics

Namespace Data
    Partial Public Class Database
        Public Class RecordSet
            ''' <summary>
            ''' Set by each Init; callers test it before reading rows.
            ''' </summary>
            Public LastQuerySuccessful As Boolean = False
            Private meConnection As SipConnection
            Private meAdapter As System.Data.Common.DbDataAdapter
            Private meCommandBuilder As System.Data.Common.DbCommandBuilder
            Private meTransaction As System.Data.Common.DbTransaction = Nothing
            Private meDataTable As System.Data.DataTable
            Private meDataRow As System.Data.DataRow
            ''' <summary>
            ''' -1 before the first ReadNext; an index past the last row leaves no current row.
            ''' </summary>
            Private meRowIndex As Integer
            Private meSqlQuery As String
            ''' <summary>
            ''' Rows made by AddNew that are not yet in the table; Update and Close add them.
            ''' </summary>
            Private meNewRows As New List(Of System.Data.DataRow)
            ''' <summary>
            ''' Key tuples that ArrayInsert checks to skip rows whose keys already exist.
            ''' </summary>
            Private mePrimaryKeys As New PrimaryKeyCollection
            ''' <summary>
            ''' Held by GetKeyColList while it reads the schema; each RecordSet has its own mutex.
            ''' </summary>
            Private mePrimKeyMutex As New System.Threading.Mutex

#Region "Initialization"
            Public Sub New()

            End Sub
            Public Sub New(ByVal inConnection As SipConnection, _
                           ByVal inSqlQuery As String, _
                           ByVal inTransaction As System.Data.Common.DbTransaction)
                Me.Init(inConnection, inSqlQuery, inTransaction)
            End Sub
            Public Sub New(ByVal inConnection As SipConnection, _
                           ByVal inSqlQuery As String)
                Me.Init(inConnection, inSqlQuery, Nothing)
            End Sub
            Public Function Init(ByVal inConnection As SipConnection, _
                                 ByVal inSqlQuery As String, _
                                 ByVal inTransaction As System.Data.Common.DbTransaction) As Boolean
                Dim exTmp As System.Exception = Nothing
                Return Init(inConnection, inSqlQuery, inTransaction, exTmp)
            End Function
            ''' <summary>
            ''' GetValidSQL turns a bare table name into a full select; the outcome of the load is
            ''' both returned and stored in LastQuerySuccessful.
            ''' </summary>
            Public Function Init(ByVal inConnection As SipConnection, _
                                 ByVal inSqlQuery As String, _
                                 ByVal inTransaction As System.Data.Common.DbTransaction, _
                                 ByRef outException As System.Exception) As Boolean
                meConnection = inConnection
                meTransaction = inTransaction
                meSqlQuery = Me.GetValidSQL(inSqlQuery)
                Return SetDataTable(outException)
            End Function
            ''' <summary>
            ''' Wraps an existing table, such as a schema table. The adapter is left as it was, so
            ''' on a new RecordSet Update writes nothing.
            ''' </summary>
            Public Function Init(ByVal inDataTable As System.Data.DataTable) As Boolean
                Try
                    LastQuerySuccessful = True
                    meDataTable = inDataTable
                    meRowIndex = -1
                    meNewRows.Clear()
                    Return True
                Catch ex As Exception
                    Return False
                End Try
            End Function
            ''' <summary>
            ''' The new table is made before anything can fail, so after a failed query Rows and
            ''' HasRows see an empty table. The command builder is bound to the adapter before Fill,
            ''' which lets Update write changes back.
            ''' </summary>
            Private Function SetDataTable(ByRef outEx As System.Exception) As Boolean
                Try
                    meDataTable = New System.Data.DataTable
                    meAdapter = meConnection.GetDataAdapter(meSqlQuery)
                    meCommandBuilder = meConnection.GetCommandBuilder(meAdapter)
                    SetTransaction()
                    meAdapter.Fill(meDataTable)
                    LastQuerySuccessful = True
                    meRowIndex = -1
                    meNewRows.Clear()
                    Return True
                Catch ex As Exception
                    outEx = ex
                    LastQuerySuccessful = False
                    meRowIndex = -1
                    If Not meNewRows Is Nothing Then meNewRows.Clear()
                    Return False
                End Try
            End Function
            ''' <summary>
            ''' Sets the transaction on whichever adapter commands exist at this point.
            ''' </summary>
            Private Sub SetTransaction()
                If meTransaction Is Nothing Then Exit Sub
                If meAdapter.InsertCommand IsNot Nothing Then
                    meAdapter.InsertCommand.Transaction = meTransaction
                End If
                If meAdapter.SelectCommand IsNot Nothing Then
                    meAdapter.SelectCommand.Transaction = meTransaction
                End If
                If meAdapter.UpdateCommand IsNot Nothing Then
                    meAdapter.UpdateCommand.Transaction = meTransaction
                End If
                If meAdapter.DeleteCommand IsNot Nothing Then
                    meAdapter.DeleteCommand.Transaction = meTransaction
                End If
            End Sub
            ''' <summary>
            ''' Rows enter the table only here, in AddNew order; until then neither ReadNext nor
            ''' Rows sees them.
            ''' </summary>
            Private Sub AddDataRowToTable()
                If meNewRows Is Nothing Then Exit Sub
                If meDataTable IsNot Nothing Then
                    For Each dRow As System.Data.DataRow In meNewRows
                        meDataTable.Rows.Add(dRow)
                    Next
                End If
                meNewRows.Clear()
            End Sub
#End Region

#Region "Edit Functions"
            ''' <summary>
            ''' Columns of the listed numeric types start at 0, Boolean columns at False, and others
            ''' at the column default. The new row becomes the current row, so Value setters after
            ''' AddNew write into it.
            ''' </summary>
            Public Sub AddNew()
                Dim dr As System.Data.DataRow = meDataTable.NewRow
                For Each col As System.Data.DataColumn In meDataTable.Columns
                    If col.DataType Is GetType(Integer) Or _
                        col.DataType Is GetType(Double) Or _
                        col.DataType Is GetType(Int64) Or _
                        col.DataType Is GetType(Int16) Or _
                        col.DataType Is GetType(Single) Then
                        dr.Item(col.ColumnName) = 0
                    ElseIf col.DataType Is GetType(Boolean) Then
                        dr.Item(col.ColumnName) = False
                    Else
                        dr.Item(col.ColumnName) = col.DefaultValue
                    End If
                Next
                meDataRow = dr
                meNewRows.Add(dr)
            End Sub
            ''' <summary>
            ''' With uncritical True, a failed write reloads the record set by rerunning its query,
            ''' dropping pending rows and changes; with False, the exception propagates.
            ''' </summary>
            Public Sub Update(ByVal uncritical As Boolean)
                If uncritical Then
                    Try
                        Update()
                    Catch ex As Exception
                        Init(meConnection, meSqlQuery, meTransaction)
                    End Try
                Else
                    Update()
                End If
            End Sub
            Public Sub ArrayInsert(ByVal val As Int64(), _
                                   ByVal fieldName As String, _
                                   ByVal distinct As Boolean)
                Me.ArrayInsert(val, fieldName, distinct, 1000)
            End Sub
            ''' <summary>
            ''' Each value becomes a new row with fieldName set. distinct skips repeats within val
            ''' only, not values already in the table. Rows are written every iStep rows and once
            ''' more for the rest, so 2500 values with iStep 1000 are written after 1000, 2000 and
            ''' 2500.
            ''' </summary>
            Public Sub ArrayInsert(ByVal val As Int64(), _
                                   ByVal fieldName As String, _
                                   ByVal distinct As Boolean, _
                                   ByVal iStep As Integer)
                Dim valLst As New List(Of Int64)
                Dim cnt As Integer = 0

                For Each colVal As Int64 In val
                    If distinct Then
                        If valLst.Contains(colVal) Then Continue For
                        valLst.Add(colVal)
                    End If
                    Me.AddNew()
                    Me.ValNum(fieldName) = colVal
                    cnt += 1
                    If cnt = iStep Then
                        cnt = 0
                        Me.Update()
                    End If
                Next
                If cnt > 0 Then
                    Me.Update()
                End If
            End Sub
            Public Sub ArrayInsert(ByVal inTabName As String, _
                                   ByRef inRowValList As RSValueList())

                ArrayInsert(inTabName, inRowValList, 2500)
            End Sub
            ''' <summary>
            ''' Inserts rows in batches of iStep. When the table has primary-key columns, it skips
            ''' rows whose key tuple already exists or was added earlier in this call. This record
            ''' set must already hold the table's columns, since key detection and InitValueList
            ''' look them up in Columns. Errors while adding a row or writing a batch are ignored,
            ''' and the last batch uses Update(True). The key tree is cleared at the end.
            ''' </summary>
            Public Sub ArrayInsert(ByVal inTabName As String, _
                                   ByRef inRowValList As RSValueList(), _
                                   ByVal iStep As Integer)
                Dim keyColLst As List(Of String)
                Dim puKeyVal As Object() = {}
                Dim addCnt As Integer = 0
                Dim addNew As Boolean = True
                Dim hasKeyCol As Boolean = False
                Dim keyColNoLst As New Dictionary(Of String, Integer)
                Dim keyColLstInited As Boolean = False

                ' SQLite connections get no key columns, so every row is inserted without a
                ' duplicate check.
                If Me.meConnection.DatabaseType = Database.SipConnection.ConnectionType.sqLite Then
                    keyColLst = New List(Of String)
                Else
                    keyColLst = Me.GetKeyColList(inTabName)
                End If
                InitValueList(inTabName)
                If keyColLst.Count > 0 Then
                    hasKeyCol = True
                Else
                    hasKeyCol = False
                End If

                For Each keyValList As RSValueList In inRowValList
                    addNew = True
                    ' An empty tuple, which is what rows keep when the table has no key columns.
                    ReDim puKeyVal(-1)
                    'primary key values
                    If hasKeyCol Then
                        ' The name-to-position map is built from the first row only. Key columns
                        ' ("id", "name") and a row with "Name" and "ID" give Name→1 and ID→0.
                        ' Later rows must spell the key columns the same way, since the map
                        ' compares names exactly.
                        If Not keyColLstInited Then
                            For i = 0 To keyColLst.Count - 1
                                For Each colNam_val As RSKeyValue In keyValList.Values
                                    If keyColLst(i).Trim.ToLower.Equals(colNam_val.Key.Trim.ToLower) Then
                                        keyColNoLst.Add(colNam_val.Key, i)
                                    End If
                                Next
                            Next
                            keyColLstInited = True
                        End If
                        ReDim puKeyVal(keyColNoLst.Count - 1)
                        For Each colNam_val As RSKeyValue In keyValList.Values
                            If keyColNoLst.ContainsKey(colNam_val.Key) Then
                                puKeyVal(keyColNoLst(colNam_val.Key)) = colNam_val.Value
                            End If
                        Next
                    End If
                    If addNew Then
                        Try
                            ' AddNewKeyValRow registers each inserted tuple, so a repeat later in
                            ' inRowValList is skipped too.
                            If Not hasKeyCol Or Not mePrimaryKeys.ContainsKeys(puKeyVal) Then
                                Me.AddNewKeyValRow(keyValList, puKeyVal)
                                addCnt += 1
                            End If
                        Catch ex As Exception

                        End Try
                        If addCnt = iStep Then
                            Try : Me.Update() : Catch ex2 As Exception : End Try
                            addCnt = 0
                        End If
                    End If
                Next
                ' A failed last write reloads the record set through Update(True).
                Try : If addCnt > 0 Then Me.Update(True)
                Catch ex4 As Exception : End Try
                mePrimaryKeys.Clear()
            End Sub
            ''' <summary>
            ''' The key is registered before values are set; a failing assignment is reported and
            ''' leaves the new row with the values set so far.
            ''' </summary>
            Private Sub AddNewKeyValRow(ByVal keyValLst As RSValueList, _
                                       ByVal primKeys As Object())

                Me.AddNew()
                mePrimaryKeys.Add(primKeys)
                Try
                    For Each keyVal As RSKeyValue In keyValLst.Values
                        Me.Value(keyVal.Key) = keyVal.Value
                    Next
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                End Try
            End Sub
            ''' <summary>
            ''' Loads every existing key tuple of inTabName into mePrimaryKeys through a second
            ''' RecordSet on the same connection and transaction, such as "select id,name from
            ''' orders". DBNull values are stored as Nothing. Errors are reported and leave the keys
            ''' loaded so far.
            ''' </summary>
            Public Sub InitValueList(ByVal inTabName As String)
                Try
                    Dim cols As System.Data.DataColumnCollection = Me.meDataTable.Columns
                    Dim keyColLst As List(Of String) = Me.GetKeyColList(inTabName)
                    Dim rs As New Database.RecordSet
                    Dim puKey As Object = Nothing
                    Dim pukeyLst As List(Of Object)
                    Dim keys As String = ""
                    Dim fromCmd As String = ""

                    If keyColLst.Count > 0 Then
                        For Each key As String In keyColLst
                            keys = keys & key & ","
                        Next
                        keys = keys.Trim.Trim(",")
                        fromCmd = "select " & keys & " from " & inTabName
                        rs.Init(Me.meConnection, fromCmd, Me.meTransaction)
                        Me.mePrimaryKeys.Clear()
                        Do While rs.ReadNext
                            pukeyLst = New List(Of Object)
                            For iKey As Integer = 0 To keyColLst.Count - 1
                                puKey = rs.Value(keyColLst.Item(iKey))
                                If puKey Is DBNull.Value Then puKey = Nothing
                                pukeyLst.Add(puKey)
                            Next
                            Me.mePrimaryKeys.Add(pukeyLst.ToArray)
                        Loop
                        rs.Close()
                    End If
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                End Try
            End Sub
            ''' <summary>
            ''' Pending rows are added to the table even without an adapter; with one, every added
            ''' or changed row is written.
            ''' </summary>
            Public Sub Update()
                AddDataRowToTable()
                If meAdapter Is Nothing Then Exit Sub
                meAdapter.Update(meDataTable)
            End Sub
            ''' <summary>
            ''' Only AddNew rows not yet added are dropped; values already set on existing rows
            ''' stay.
            ''' </summary>
            Public Sub CancelUpdate()
                meNewRows.Clear()
            End Sub
#End Region

#Region "Values"
            ReadOnly Property HasRows() As Boolean
                Get
                    HasRows = False
                    If meDataTable.Rows.Count > 0 Then HasRows = True
                End Get
            End Property
            ''' <summary>
            ''' Compares names trimmed and ignoring case; with no current row the exception gives
            ''' False.
            ''' </summary>
            Private Function ActRowHasField(ByVal fieldName As String) As Boolean
                Dim hasField As Boolean

                Try
                    hasField = False
                    For Each col As System.Data.DataColumn In meDataRow.Table.Columns
                        If col.ColumnName.ToString.Trim.ToLower.Equals(fieldName.Trim.ToLower) Then
                            hasField = True
                            Exit For
                        End If
                    Next
                    Return hasField
                Catch ex As Exception
                    Return False
                End Try
            End Function
            ''' <summary>
            ''' Before the first ReadNext, the getter reads the first row itself, so rs("col") works
            ''' without a loop. An unknown field or a missing row gives Nothing, and DBNull is
            ''' returned as is. The setter writes into the current row or AddNew's row and throws
            ''' when there is none.
            ''' </summary>
            Default Property Value(ByVal fieldName As String) As Object
                Get
                    Try
                        Dim hasRow As Boolean = False
                        If meDataRow Is Nothing And meRowIndex = -1 Then
                            hasRow = Me.ReadNext
                        Else : hasRow = True
                        End If
                        If hasRow Then
                            If Me.ActRowHasField(fieldName) Then
                                Return meDataRow.Item(fieldName)
                            End If
                            Return Nothing
                        Else
                            Return Nothing
                        End If
                    Catch ex As Exception
                        Return Nothing
                    End Try
                End Get
                Set(ByVal value As Object)
                    meDataRow.Item(fieldName) = value
                End Set
            End Property
            ''' <summary>
            ''' Unlike the name version, this one does not read ahead; it returns Nothing until a
            ''' row is current.
            ''' </summary>
            Default Property Value(ByVal fieldNo As Integer) As Object
                Get
                    Try
                        If meDataRow Is Nothing Then Return Nothing
                        If fieldNo < Me.Columns.Count Then
                            Return meDataRow.Item(fieldNo)
                        End If
                        Return Nothing
                    Catch ex As Exception
                        Return Nothing
                    End Try
                End Get
                Set(ByVal value As Object)
                    meDataRow.Item(fieldNo) = value
                End Set
            End Property
            ''' <summary>
            ''' Nothing and DBNull both read as "".
            ''' </summary>
            Property ValStr(ByVal fieldName As String) As String
                Get
                    Try
                        Dim objTmp As Object = Me.Value(fieldName)
                        If objTmp Is Nothing Or objTmp Is DBNull.Value Then Return ""
                        Return objTmp.ToString
                    Catch ex As Exception
                        Return ""
                    End Try
                End Get
                Set(ByVal value As String)
                    Me.Value(fieldName) = value
                End Set
            End Property

            ''' <summary>
            ''' Nothing, DBNull and values that Convert.ToInt64 rejects give 0; fractions are
            ''' rounded, so 2.7 gives 3.
            ''' </summary>
            Property ValNum(ByVal fieldName As String) As Int64
                Get
                    Try
                        Dim objTmp As Object = Me.Value(fieldName)
                        If objTmp Is Nothing Or objTmp Is DBNull.Value Then Return 0
                        Return Convert.ToInt64(objTmp)
                    Catch ex As Exception
                        Return 0
                    End Try
                End Get
                Set(ByVal value As Int64)
                    Me.Value(fieldName) = value
                End Set
            End Property
            Property ValInt(ByVal fieldName As String) As Integer
                Get
                    Try
                        Dim objTmp As Object = Me.Value(fieldName)
                        If objTmp Is Nothing Or objTmp Is DBNull.Value Then Return 0
                        Return Convert.ToInt32(objTmp)
                    Catch ex As Exception
                        Return 0
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me.Value(fieldName) = value
                End Set
            End Property
            ''' <summary>
            ''' Nothing, DBNull and unconvertible values give 1 January 1899.
            ''' </summary>
            Property ValDate(ByVal fieldName As String) As Date
                Get
                    Try
                        Dim objTmp As Object = Me.Value(fieldName)
                        If objTmp Is Nothing Or objTmp Is DBNull.Value Then Return New Date(1899, 1, 1)
                        Return CDate(objTmp)
                    Catch ex As Exception
                        Return New Date(1899, 1, 1)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me.Value(fieldName) = value
                End Set
            End Property
            ''' <summary>
            ''' Values equal to 0 give False, and other numbers such as 1 or -1 give True; null, and
            ''' values the comparison cannot convert, give False.
            ''' </summary>
            Property ValBool(ByVal fieldName As String) As Boolean
                Get
                    Try
                        Dim objTmp As Object = Me.Value(fieldName)
                        If objTmp Is Nothing Or objTmp Is DBNull.Value Then Return False
                        If objTmp = 0 Then Return False
                        Return True
                    Catch ex As Exception
                        Return False
                    End Try
                End Get
                Set(ByVal value As Boolean)
                    Me.Value(fieldName) = value
                End Set
            End Property

#End Region

            ''' <summary>
            ''' On an empty table this leaves no current row.
            ''' </summary>
            Public Sub MoveFirst()
                meRowIndex = 0
                SetDataRow()
            End Sub
            ''' <summary>
            ''' Returns False and clears the current row when rowIdx is past the last row.
            ''' </summary>
            Public Function MoveTo(ByVal rowIdx As Int64) As Boolean
                meRowIndex = rowIdx
                Return SetDataRow()
            End Function

            ''' <summary>
            ''' Reads the index schema of inTabName and keeps the columns of primary-key entries,
            ''' lowercased and listed once each: Integer and Int64 columns first, then the rest. A
            ''' key of (name text, id integer) gives ("id", "name"), the order that ArrayInsert and
            ''' InitValueList use for key tuples. Column types come from this RecordSet's own
            ''' Columns. posTO marks the step reached, and the mutex is released both on success and
            ''' before the exception is rethrown.
            ''' </summary>
            Private Function GetKeyColList(ByVal inTabName As String) As List(Of String)
                Me.LockPrimKeys()
                Dim keyValLst As New List(Of String)
                Dim dTable As System.Data.DataTable = Nothing
                Dim restrict() As String = {Nothing, Nothing, Nothing, Nothing, inTabName}
                Dim posTO As Long = 0

                Try
                    posTO = 1
                    dTable = meConnection.GetSchema(New SipMetaDataCollectionNames(Me.meConnection).Indexes, restrict)
                    posTO = 5

                    For Each r As System.Data.DataRow In dTable.Rows
                        posTO = 6
                        If r.Item("PRIMARY_KEY").ToString.ToLower.Trim.Equals("true") Then
                            Dim colNme As String = r.Item("COLUMN_NAME").ToString.ToLower.Trim
                            posTO = 7
                            'int64
                            If colNme.Length > 0 AndAlso _
                               (Me.Columns.Item(colNme).DataType Is GetType(Integer) Or _
                               Me.Columns.Item(colNme).DataType Is GetType(Int64)) Then
                                If Not keyValLst.Contains(colNme) Then
                                    keyValLst.Add(colNme)
                                End If
                            End If
                        End If
                    Next
                    posTO = 8
                    For Each r As System.Data.DataRow In dTable.Rows
                        posTO = 9
                        If r.Item("PRIMARY_KEY").ToString.ToLower.Trim.Equals("true") Then
                            Dim colNme As String = r.Item("COLUMN_NAME").ToString.ToLower.Trim
                            posTO = 10
                            'string
                            If colNme.Length > 0 AndAlso _
                               Not (Me.Columns.Item(colNme).DataType Is GetType(Integer) Or _
                               Me.Columns.Item(colNme).DataType Is GetType(Int64)) Then
                                If Not keyValLst.Contains(colNme) Then
                                    keyValLst.Add(colNme)
                                End If
                            End If
                        End If
                    Next
                    posTO = 11
                Catch ex As Exception
                    Dim bt As String = "Error." & System.Environment.NewLine & _
                                       "GetKeyColList, Error-ID: " & posTO.ToString & System.Environment.NewLine & _
                                       ex.Message & System.Environment.NewLine & _
                                       "ConnectionString:" & meConnection.DatabasePath & System.Environment.NewLine & _
                                       "TabName:" & inTabName & System.Environment.NewLine

                    Me.ReleasePrimKeys()
                    Throw ex
                End Try
                Me.ReleasePrimKeys()
                Return keyValLst
            End Function
            ''' <summary>
            ''' Blocks until this RecordSet's mutex is free; a failed wait is reported and the
            ''' caller goes on.
            ''' </summary>
            Private Sub LockPrimKeys()
                Try
                    Me.mePrimKeyMutex.WaitOne()
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                End Try
            End Sub
            Private Sub ReleasePrimKeys()
                Try
                    Me.mePrimKeyMutex.ReleaseMutex()
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                End Try
            End Sub
            ''' <summary>
            ''' Copies the current row's values by column name into tarRs's current row, then writes
            ''' tarRs. tarRs needs a current row, such as one made by AddNew, and the same column
            ''' names.
            ''' </summary>
            Public Sub CopyToRecord(ByRef tarRs As RecordSet)
                Dim cols As System.Data.DataColumnCollection = Me.meDataTable.Columns

                For Each col As System.Data.DataColumn In cols
                    tarRs.Value(col.ColumnName) = Me.Value(col.ColumnName)
                Next
                tarRs.Update()
            End Sub
            ''' <summary>
            ''' Walks every row from the start and passes them to tarRs.ArrayInsert, so on
            ''' non-SQLite targets rows whose keys tarRs's table already has are skipped. Afterwards
            ''' this cursor is past the last row. Errors are reported.
            ''' </summary>
            Public Sub CopyToRecordSet(ByVal inTabName As String, ByRef tarRs As RecordSet)
                Dim cols As System.Data.DataColumnCollection = Me.meDataTable.Columns
                Dim rsValList As New List(Of RSValueList)
                Dim rsVal As RSValueList

                Try
                    Me.Reset()
                    Do While Me.ReadNext
                        rsVal = New RSValueList
                        'spalten-werte holen
                        For Each col As System.Data.DataColumn In cols
                            rsVal.Add(col.ColumnName, New RSKeyValue(col.ColumnName, Me.Value(col.ColumnName)))
                        Next
                        rsValList.Add(rsVal)
                    Loop
                    If rsValList.Count > 0 Then
                        tarRs.ArrayInsert(inTabName, rsValList.ToArray)
                    End If
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                End Try
            End Sub

#Region "Inherited Properties"
            ''' <summary>
            ''' The setter moves the index but not the current row; the next ReadNext continues from
            ''' the new index.
            ''' </summary>
            Property ActRowIndex() As Integer
                Get
                    Return meRowIndex
                End Get
                Set(ByVal value As Integer)
                    meRowIndex = value
                End Set
            End Property
            ReadOnly Property ActRow() As System.Data.DataRow
                Get
                    Return meDataRow
                End Get
            End Property
            ReadOnly Property Rows() As System.Data.DataRowCollection
                Get
                    Return meDataTable.Rows
                End Get
            End Property
            ReadOnly Property Columns() As System.Data.DataColumnCollection
                Get
                    Return meDataTable.Columns
                End Get
            End Property
#End Region
#Region "Inherited Methods"
            ''' <summary>
            ''' The current row stays until the next ReadNext or MoveTo.
            ''' </summary>
            Public Sub Reset()
                meRowIndex = -1
            End Sub
            Public Function ReadNext() As Boolean
                meRowIndex += 1
                ReadNext = SetDataRow()
            End Function
            ''' <summary>
            ''' Pending rows are written first, and that write can throw. Afterwards the table is
            ''' gone, so the record set needs a new Init before further use.
            ''' </summary>
            Public Sub Close()
                If Me.meNewRows.Count > 0 Then
                    Me.Update()
                End If
                If Not meNewRows Is Nothing Then meNewRows.Clear()
                If Not mePrimaryKeys Is Nothing Then mePrimaryKeys.Clear()
                If Not meDataTable Is Nothing Then meDataTable.Clear()
                meDataRow = Nothing
                meDataTable = Nothing
            End Sub
            ''' <summary>
            ''' Only the upper bound is checked; past it the current row is cleared.
            ''' </summary>
            Private Function SetDataRow() As Boolean
                If meRowIndex < meDataTable.Rows.Count Then
                    SetDataRow = True
                    meDataRow = meDataTable.Rows(meRowIndex)
                Else : SetDataRow = False
                    meDataRow = Nothing
                End If
            End Function
            ''' <summary>
            ''' Text without a space after trimming is taken as a table name, so "orders" becomes
            ''' "Select * from orders".
            ''' </summary>
            Private Function GetValidSQL(ByVal inSQL As String) As String
                If inSQL.Trim.IndexOf(" ") < 0 Then
                    inSQL = "Select * from " & inSQL
                End If
                Return inSQL
            End Function
#End Region

        End Class
    End Class
End Namespace
