' Gives callers one object for working with a database. A Connector holds a SipConnection. While
' UseOpenedConnections is true, it shares open connections through the global list
' GlobMain.Glob2.DbConnections, where each Connector owns one entry under its integer key and
' entries are matched by trimmed, lowercased path. Connect reuses a connection already listed for
' the path, or opens a new one and registers it; Close drops this Connector's entry and closes the
' connection once no entry names the path. Execute, GetRecordSet and the schema, export and id
' helpers all work on that connection and use the Connector's single open transaction, if any.
' Members such as DatabaseType and SetPassword use the connection without a null check, so Connect
' or CreateDb has to come first.
Imports System.Data.Common
Imports System.IO
Imports System.Windows.Forms
Imports Common.Diagnostics

Namespace Data
    Partial Public Class Database
        ''' <summary>
        ''' One entry of the shared connection list. Connect stores the path trimmed and lowercased,
        ''' and several entries can carry the same connection object when Connectors share it.
        ''' </summary>
        Public Class ConnectionListType
            Public Path As String = ""
            Public Connection As SipConnection = Nothing

            Public Sub New(ByVal inConnection As SipConnection, _
                           ByVal inPath As String)
                Connection = inConnection
                Path = inPath
            End Sub
        End Class
        Public Class Connector
            ''' <summary>
            ''' Key of this Connector's entry in the shared list; it is set once in the constructor
            ''' and used by every later Connect and Close.
            ''' </summary>
            Private meUniqueKey As Integer = 0
            Private meConnection As SipConnection = Nothing
            ''' <summary>
            ''' The one transaction this Connector tracks. Execute sets it on each command and
            ''' GetRecordSet passes it to the RecordSet, so statements run inside it until
            ''' CommitTransaction or RollbackTransaction clears it.
            ''' </summary>
            Private meTransaction As DbTransaction
            Private meUseOpenedConnections As Boolean = True

            ''' <summary>
            ''' Starts from a new value of the shared key generator and steps up past keys already
            ''' in the list; a new value of 7 with 7 and 8 listed gives 9. The key is checked here
            ''' but is not added to the list until Connect succeeds.
            ''' </summary>
            Public Sub New()
                meUniqueKey = GlobMain.Glob2._UniqKey.GetNew
                Do While GlobMain.Glob2.DbConnections.ContainsKey(meUniqueKey)
                    meUniqueKey += 1
                Loop
            End Sub

            ReadOnly Property Connection() As SipConnection
                Get
                    Return meConnection
                End Get
            End Property

            Public Function Connect(ByVal inDatabasePath As String) As Boolean
                Return Connect(inDatabasePath, False)
            End Function
            Public Function Connect(ByVal inDatabasePath As String, bReadOnly As Boolean) As Boolean
                Return Connect(inDatabasePath, "", bReadOnly)
            End Function
            ''' <summary>
            ''' Unlike the other overloads, this one catches what Open throws, such as
            ''' FileNotFoundException for a path that is neither a file nor a connection string. It
            ''' hands the exception back through outEx and returns False.
            ''' </summary>
            Public Function Connect(ByVal inDatabasePath As String, _
                                    ByRef outEx As Exception) As Boolean
                Try
                    Return Connect(inDatabasePath, "", False)
                Catch ex As Exception
                    outEx = ex
                    Return False
                End Try
            End Function
            Public Function CreateDb(ByVal inDatabasePath As String) As Boolean
                Return CreateDb(inDatabasePath, "")
            End Function
            ''' <summary>
            ''' Creates a new SQLite file and keeps its open connection. No list entry is made here,
            ''' so a later Connect on the same path by another Connector opens its own connection.
            ''' </summary>
            Public Function CreateDb(ByVal inDatabasePath As String, ByVal pw As String) As Boolean
                meConnection = New SipConnection
                Return meConnection.CreateDb(inDatabasePath, pw)
            End Function
            Public Function Connect(ByVal inDatabasePath As String, _
                                    ByVal inPw As String, _
                                    ByVal bReadOnly As Boolean) As Boolean
                Dim result As Boolean = False
                ' The lookup gets the trimmed, lowercased path; Open gets the path as it is spelled.
                Dim databasePath As String = inDatabasePath.Trim.ToLower

                If Me.UseOpenedConnections Then
                    ' Moving to another path first gives up this Connector's share of the old one; the
                    ' entry holds the path trimmed and lowercased, like databasePath.
                    If GlobMain.Glob2.DbConnections.ContainsKey(meUniqueKey) AndAlso Not meConnection Is Nothing AndAlso GlobMain.Glob2.DbConnections(meUniqueKey).Path <> databasePath Then
                        Me.Close()
                    End If
                    'bereits offen?
                    If GlobMain.Glob2.DbConnections.ContainsPath(databasePath) Then
                        ' A reused connection keeps the password and read-only mode it was opened
                        ' with; inPw and bReadOnly are ignored. This Connector adds a list entry
                        ' of its own.
                        meConnection = GlobMain.Glob2.DbConnections.GetByPath(databasePath).Connection
                        If Not GlobMain.Glob2.DbConnections.ContainsKey(meUniqueKey) Then
                            GlobMain.Glob2.DbConnections.Add(meUniqueKey, New ConnectionListType(meConnection, databasePath))
                        End If
                        Return True
                    End If
                    ' Nothing is listed for this path, so a new connection is opened. Open returns
                    ' True or throws, and an exception leaves the list as it was.
                    meConnection = New SipConnection
                    result = meConnection.Open(inDatabasePath.Trim, inPw, bReadOnly)
                    If result Then
                        ' An entry can still exist here when the Close above was skipped because
                        ' meConnection was Nothing; it is removed so that Dictionary.Add does not
                        ' throw on the duplicate key.
                        If GlobMain.Glob2.DbConnections.ContainsKey(meUniqueKey) Then
                            GlobMain.Glob2.DbConnections.Remove(meUniqueKey)
                        End If
                        GlobMain.Glob2.DbConnections.Add(meUniqueKey, New ConnectionListType(meConnection, databasePath))
                    End If
                Else
                    ' With sharing off, the global list is neither read nor written, and each
                    ' Connect makes a separate connection.
                    meConnection = New SipConnection
                    result = meConnection.Open(inDatabasePath.Trim, inPw, bReadOnly)
                End If
                Return result
            End Function
            ''' <summary>
            ''' For a reused connection this is the password that the first Connector opened it
            ''' with.
            ''' </summary>
            ReadOnly Property DatabasePassword As String
                Get
                    Return meConnection.DatabasePassword
                End Get
            End Property
            ''' <summary>
            ''' Works only on SQLite connections; on other types SipConnection.SetPassword reports
            ''' the failed cast and returns False.
            ''' </summary>
            Function SetPassword(ByVal pw As String) As Boolean
                Return meConnection.SetPassword(pw)
            End Function
            ''' <summary>
            ''' Changes the password of a database by path, through a temporary connection opened
            ''' with oldPw, without needing a Connector.
            ''' </summary>
            Public Shared Function SetPassword(ByVal inDatabasePath As String, ByVal oldPw As String, ByVal newPw As String) As Boolean
                Return SipConnection.SetPassword(inDatabasePath, oldPw, newPw)
            End Function
            ''' <summary>
            ''' Connects to baseDbPath under the usual sharing rules and attaches the second file
            ''' there, so every Connector holding that shared SipConnection sees the attachment. A
            ''' trailing dot is cut from the name, so "aux." becomes "aux". An empty name makes
            ''' Substring throw, which is reported and returns False.
            ''' </summary>
            Public Function AttachDb(ByVal baseDbPath As String, _
                                     ByVal attachDbPath As String, _
                                     ByVal attachDbName As String) As Boolean
                Try
                    If Me.Connect(baseDbPath) Then
                        If attachDbName.Substring(attachDbName.Length - 1, 1) = "." Then
                            attachDbName = attachDbName.Substring(0, attachDbName.Length - 1)
                        End If
                        Return meConnection.AttachDb(attachDbPath, attachDbName)
                    Else : Return False
                    End If
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Close reads this value when it runs, so changing it between Connect and Close
            ''' changes whether the list entry is removed and whether a shared connection is closed
            ''' outright.
            ''' </summary>
            Public Property UseOpenedConnections() As Boolean
                Get
                    Return meUseOpenedConnections
                End Get
                Set(ByVal value As Boolean)
                    meUseOpenedConnections = value
                End Set
            End Property
            ''' <summary>
            ''' Throws NullReferenceException before Connect, unlike DatabasePath and
            ''' ConnectionState, which return a default.
            ''' </summary>
            ReadOnly Property DatabaseType() As SipConnection.ConnectionType
                Get
                    Return meConnection.DatabaseType
                End Get
            End Property
            ReadOnly Property DatabasePath() As String
                Get
                    If meConnection Is Nothing Then Return ""
                    Return meConnection.DatabasePath
                End Get
            End Property

            ''' <summary>
            ''' Without a connection no transaction starts, and later commands run without one.
            ''' </summary>
            Public Sub BeginTransaction()
                If Not meConnection Is Nothing Then
                    meTransaction = meConnection.BeginTransaction
                End If
            End Sub
            ''' <summary>
            ''' The field is cleared either way, so later Execute and GetRecordSet calls run outside
            ''' a transaction.
            ''' </summary>
            Public Sub CommitTransaction()
                If Not meTransaction Is Nothing Then
                    meTransaction.Commit()
                End If
                meTransaction = Nothing
            End Sub
            Public Sub RollbackTransaction()
                If Not meTransaction Is Nothing Then
                    meTransaction.Rollback()
                End If
                meTransaction = Nothing
            End Sub

            ReadOnly Property ConnectionState() As System.Data.ConnectionState
                Get
                    If Not meConnection Is Nothing Then
                        Return meConnection.State
                    End If
                    Return System.Data.ConnectionState.Closed
                End Get
            End Property

            ''' <summary>
            ''' Commits the pending transaction and reopens the same path through Close and Connect.
            ''' With sharing on, Close keeps the connection open while another Connector holds the
            ''' path, so the reconnect just reuses it. The reconnect uses an empty password and
            ''' read-write mode, whatever the first Connect used.
            ''' </summary>
            Public Sub Update()
                Dim path As String
                If Me.ConnectionState = ConnectionState.Open Then
                    path = meConnection.DatabasePath
                    Me.CommitTransaction()
                    Me.Close()
                    Me.Connect(path)
                End If
            End Sub
            ''' <summary>
            ''' A RecordSet is returned even when the query fails; callers test LastQuerySuccessful
            ''' and read the error from outException.
            ''' </summary>
            Public Function GetRecordSet(ByVal inSqlQuery As String, _
                                         ByRef outException As System.Exception) As RecordSet
                Dim rs As New RecordSet

                rs.Init(meConnection, inSqlQuery, meTransaction, outException)
                Return rs
            End Function
            ''' <summary>
            ''' Here a failed query shows only through LastQuerySuccessful; no exception is handed
            ''' back.
            ''' </summary>
            Public Function GetRecordSet(ByVal inSqlQuery As String) As RecordSet
                Return New RecordSet(meConnection, inSqlQuery, meTransaction)
            End Function
            ''' <summary>
            ''' For every row of the query, copies column 2k+1 into column 2k for k from 0 to
            ''' updCnt-1, then writes the rows back through the record set's adapter. For example,
            ''' updCnt = 2 with "select a, a_new, b, b_new from t" sets a = a_new and b = b_new in
            ''' each row. With updCnt = 0 the rows are written back unchanged.
            ''' </summary>
            Public Function SqlUpdate(ByVal inSQL As String, ByVal updCnt As Integer) As Boolean
                Dim updRs As Database.RecordSet
                Dim i As Integer
                Dim ex As New Exception

                Try
                    updRs = GetRecordSet(inSQL, ex)
                    If updRs.LastQuerySuccessful Then
                        Do While updRs.ReadNext
                            ' i runs 1, 3, ..., 2*updCnt-1, so the pairs are (0,1), (2,3) and so
                            ' on.
                            For i = 1 To updCnt * 2 Step 2
                                updRs.Value(i - 1) = updRs.Value(i)
                            Next
                        Loop
                        updRs.Update()
                        updRs.Close()
                        Return True
                    Else
                        Return False
                    End If
                Catch gfx As Exception
                    ErrorReporting.ReportError(gfx)
                    ex = gfx
                    Return False

                End Try
            End Function
            ''' <summary>
            ''' XMLToDatabase.Start begins a transaction on this Connector and commits or rolls it
            ''' back itself.
            ''' </summary>
            Public Function WriteXmlToDb(ByVal xml As String, ByRef outEx As Exception) As Boolean
                Dim x2b As New XMLToDatabase
                Return x2b.Start(Me, xml, outEx)
            End Function
            '*************************************************
            'Public Methods
            '************************************************
            Public Function DropTable(ByVal inTab As String) As Boolean
                ' Execute returns True for a failing "drop table" statement, so dropping a table
                ' that does not exist still reports success.
                Return Execute("drop table " & inTab)
            End Function
            Public Function Execute(ByVal inSQL As String) As Boolean
                Return Execute(inSQL, 0)
            End Function
            Public Function Execute(ByVal inSQL As String, ByRef outAffected As Integer) As Boolean
                Return Execute(inSQL, outAffected, Nothing)
            End Function
            ''' <summary>
            ''' Normalises whitespace, rewrites the statement for the database type, then runs it as
            ''' a non-query with the current transaction; outAffected receives the provider's
            ''' affected-row count. On failure the error is reported, outAffected becomes 0 and
            ''' outException holds the exception.
            ''' </summary>
            Public Function Execute(ByVal inSQL As String, _
                                    ByRef outAffected As Integer, _
                                    ByRef outException As System.Exception) As Boolean
                Dim dbObj As DbCommand
                Dim result As Boolean = False

                'query-String formatieren
                inSQL = ClearTrash(inSQL)
                ' ParseSelectAsCommand searches for " as " and " from " with single spaces, which
                ' the whitespace cleanup just above provides.
                inSQL = ParseSelectAsCommand(inSQL)
                'ausführen
                Try
                    dbObj = meConnection.GetSqlCommand(inSQL)
                    SetTransaction(dbObj)
                    outAffected = dbObj.ExecuteNonQuery()
                    result = True
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    ' Checked on the cleaned statement, ignoring case: "DROP  TABLE x" becomes
                    ' "DROP TABLE x" and matches. The method then returns True and leaves
                    ' outAffected and outException as the caller passed them.
                    If inSQL.Length > 10 AndAlso inSQL.Substring(0, 10).ToLower = "drop table" Then
                        Return True
                    End If
                    result = False
                    outAffected = 0
                    outException = ex
                End Try
                Return result
            End Function
            ''' <summary>
            ''' Calls GetOraPar directly, so any "user/password@target" string counts, including
            ''' targets with a dot, which SipConnection.Open treats as SQL Server.
            ''' </summary>
            Public Shared Function IsOraConnection(ByVal dbPath As String) As Boolean
                Return SipConnection.GetOraPar(dbPath, "", "", "")
            End Function

            ''' <summary>
            ''' Adapts a statement to the connection. For sqLite, now() becomes date('now'); for
            ''' access, "create table T as select ... from ..." is rewritten to "select ... into T
            ''' from ..."; other types pass through. For "create table t2 as select a, b from t1":
            ''' selStr is "select a, b from t1", fromPos 13, tabNmePos 15, tabNme "t2", newSel "
            ''' from t1", giving "select a, b into t2  from t1". The select list comes out
            ''' lowercased, and any error returns the statement unchanged after reporting.
            ''' DatabaseType is read outside the Try, so a connection is needed.
            ''' </summary>
            Private Function ParseSelectAsCommand(ByVal sqlCmd As String) As String
                Dim fromPos As Long
                Dim tabNmePos As Long
                Dim selStr As String
                Dim newSel As String
                Dim tabNme As String
                Dim tmpCmd As String
                If Me.DatabaseType = SipConnection.ConnectionType.sqLite Then
                    If sqlCmd.Contains("now()") Then
                        sqlCmd = sqlCmd.Replace("now()", "date('now')")
                    End If
                    If sqlCmd.Contains("now ()") Then
                        sqlCmd = sqlCmd.Replace("now ()", "date('now')")
                    End If
                    Return sqlCmd
                End If
                If Not Me.DatabaseType = SipConnection.ConnectionType.access Then Return sqlCmd

                Try
                    tmpCmd = sqlCmd
                    If InStr(1, LCase(tmpCmd), "create table ") > 0 And InStr(1, LCase(tmpCmd), " as ") > 0 Then
                        tmpCmd = Replace(tmpCmd, vbCrLf, " ")
                        tmpCmd = Replace(tmpCmd, vbLf & vbCr, " ")
                        tmpCmd = Replace(tmpCmd, vbCrLf, " ")
                        tmpCmd = Replace(tmpCmd, vbLf, " ")
                        tmpCmd = Replace(tmpCmd, vbCr, " ")
                        ' Everything after the first " as ", including the select keyword, such as
                        ' "select a, b from t1".
                        selStr = Mid(tmpCmd, InStr(1, LCase(tmpCmd), " as ") + 4)
                        fromPos = tmpCmd.ToLower.IndexOf("create table ") + _
                                  Convert.ToString("create table ").Length
                        tabNmePos = tmpCmd.ToLower.IndexOf(" ", Convert.ToInt32(fromPos))
                        tabNme = sqlCmd.Substring(fromPos, tabNmePos - fromPos)
                        newSel = selStr.Substring(selStr.ToLower.IndexOf(" from "))
                        selStr = selStr.ToLower.Substring(0, selStr.ToLower.IndexOf(" from "))
                        tmpCmd = selStr & " into " & tabNme & " " & newSel

                    End If
                    Return tmpCmd
                Catch ex4 As Exception
                    ErrorReporting.ReportError(ex4)
                    Return sqlCmd
                End Try
            End Function
            ''' <summary>
            ''' Turns tabs and line breaks into spaces, then shortens runs of spaces in passes of 5,
            ''' 4, 3 and 2. A run of 7 becomes 3 after the first pass and 1 after the 3-space pass.
            ''' Quoted literals inside the SQL are changed the same way.
            ''' </summary>
            Private Function ClearTrash(ByVal inSQL As String) As String
                inSQL = inSQL.Replace(vbTab, " ")
                inSQL = inSQL.Replace(vbLf, " ")
                inSQL = inSQL.Replace(vbCr, " ")

                inSQL = inSQL.Replace(StrDup(5, " "c), " ")
                inSQL = inSQL.Replace(StrDup(4, " "c), " ")
                inSQL = inSQL.Replace(StrDup(3, " "c), " ")
                inSQL = inSQL.Replace(StrDup(2, " "c), " ")
                inSQL = inSQL.Replace(StrDup(1, " "c), " ")
                Return inSQL
            End Function
            ''' <summary>
            ''' The table name goes in the fifth restriction value. The returned RecordSet wraps the
            ''' schema table and has no adapter, so its Update writes nothing.
            ''' </summary>
            Public Function GetTableIndexRecordset(ByVal inTabName As String) As Database.RecordSet
                Dim restrict() As String = {Nothing, Nothing, Nothing, Nothing, inTabName}
                Dim dTable As System.Data.DataTable = Nothing
                Dim rs As New Database.RecordSet

                dTable = meConnection.GetSchema(New SipMetaDataCollectionNames(Me.meConnection).Indexes, restrict)
                rs.Init(dTable)
                Return rs
            End Function

            ''' <summary>
            ''' Same restriction layout as GetTableIndexRecordset, with the foreign-key collection
            ''' name chosen for the connection type.
            ''' </summary>
            Public Function GetTableForeignKeysRecordset(ByVal inTabName As String) As Database.RecordSet
                Dim restrict() As String = {Nothing, Nothing, Nothing, Nothing, inTabName}
                Dim dTable As System.Data.DataTable = Nothing
                Dim rs As New Database.RecordSet

                dTable = Me.meConnection.GetSchema(New SipMetaDataCollectionNames(Me.meConnection).ForeignKeys, restrict)
                rs.Init(dTable)
                Return rs
            End Function
            ''' <summary>
            ''' Writes CSV through ExportSQLToExcel; the table name is both the query source and
            ''' part of the suggested file name.
            ''' </summary>
            Public Sub ExportTabToExcel(tabName As String)
                Me.ExportSQLToExcel(tabName, "select * from " & tabName)
            End Sub
            ''' <summary>
            ''' Asks for a target file and writes the query result as CSV. The dialog starts in the
            ''' database's folder if it exists, else on the desktop, and suggests "&lt;database name
            ''' without extension&gt;_&lt;tabName&gt;.csv", such as shop_orders.csv for
            ''' C:\data\shop.db and "orders". Each value is quoted with inner quotes doubled, values
            ''' are separated by ';', there is no header row, and the file is UTF-8.
            ''' </summary>
            Public Sub ExportSQLToExcel(tabName As String, sqlCmd As String)
                Dim path As String = My.Computer.FileSystem.SpecialDirectories.Desktop
                Dim rs As Database.RecordSet = Nothing
                Dim fi As FileInfo = New IO.FileInfo(Me.meConnection.DatabasePath)
                Dim line As New System.Text.StringBuilder
                Dim res As String
                Dim saveDlg As New SaveFileDialog

                Try
                    If IO.Directory.Exists(fi.DirectoryName) Then
                        path = fi.DirectoryName
                    End If
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    path = My.Computer.FileSystem.SpecialDirectories.Desktop
                End Try

                saveDlg.InitialDirectory = path
                Try
                    saveDlg.FileName = fi.Name.Replace(fi.Extension, "") & "_" & tabName & ".csv"
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    saveDlg.FileName = fi.Name & "_" & tabName & ".csv"
                End Try
                saveDlg.Filter = "Comma-Separated-Values (*.csv)|*.csv"
                saveDlg.DefaultExt = ".csv"
                If saveDlg.ShowDialog = DialogResult.OK Then
                    Dim ex As Exception = Nothing
                    rs = Me.GetRecordSet(sqlCmd, ex)
                    If rs.LastQuerySuccessful Then
                        Do While (rs.ReadNext)
                            'write and save
                            res = ""
                            For Each col As DataColumn In rs.Columns
                                res &= """" & rs.ValStr(col.ColumnName).Replace("""", """""") & """;"
                            Next
                            ' Trim drops the separator after the last value; every value starts
                            ' and ends with a quote, so no other semicolon is lost.
                            line.Append(res.Trim(";"c) & Environment.NewLine)
                        Loop
                        System.IO.File.WriteAllText(saveDlg.FileName, line.ToString, System.Text.Encoding.UTF8)
                        rs.Close()
                    Else
                        ' Nothing is written when the query fails; the user sees the error text if
                        ' one was returned.
                        If Not ex Is Nothing Then MsgBox(ex.Message)
                    End If
                End If

            End Sub
            ''' <summary>
            ''' Here the table name is the third restriction value.
            ''' </summary>
            Public Function GetTableColumnsRecordset(ByVal inTabName As String) As Database.RecordSet
                Dim restrict() As String = {Nothing, Nothing, inTabName}
                Dim dTable As System.Data.DataTable = Nothing
                Dim rs As New Database.RecordSet

                dTable = meConnection.GetSchema(New SipMetaDataCollectionNames(Me.meConnection).Columns, restrict)
                rs.Init(dTable)
                Return rs
            End Function
            ''' <summary>
            ''' Returns an empty array when the schema read fails, for example before Connect.
            ''' </summary>
            Public Function GetTableList() As String()
                Dim dTable As System.Data.DataTable = Nothing
                Dim tabLst As New List(Of String)

                Try
                    dTable = meConnection.GetSchema("Tables")
                    For Each tabRow As DataRow In dTable.Rows
                        tabLst.Add(tabRow.Item("TABLE_NAME").ToString)
                    Next
                    Return tabLst.ToArray
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return New String() {}
                End Try
            End Function
            ''' <summary>
            ''' Compares column names trimmed and ignoring case; any error gives False.
            ''' </summary>
            Public Function TableHasColumn(ByVal sTabName As String, ByVal sColName As String) As Boolean
                Dim result As Boolean = False
                Dim rsTmp As Database.RecordSet
                Try
                    rsTmp = Me.GetTableColumnsRecordset(sTabName)
                    If rsTmp.LastQuerySuccessful Then
                        Do While rsTmp.ReadNext
                            If rsTmp.ValStr("COLUMN_NAME").Trim.ToLower.Equals(sColName.Trim.ToLower) Then
                                result = True
                                Exit Do
                            End If
                        Loop
                        rsTmp.Close()
                    End If
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    result = False
                End Try
                Return result
            End Function

            ''' <summary>
            ''' restrict(3) creates four slots, with the table name in the third; whether the match
            ''' ignores case is up to the provider. Errors give False.
            ''' </summary>
            Public Function TableExists(ByVal sTabName As String) As Boolean
                Dim restrict(3) As String
                Try
                    restrict(2) = sTabName
                    Dim dt As DataTable = meConnection.GetSchema("Tables", restrict)
                    If dt.Rows.Count = 0 Then
                        Return False
                    End If
                    Return True
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return False
                End Try
            End Function
            ''' <summary>
            ''' The late-bound assignment sets the command's Transaction so the command runs inside
            ''' the Connector's open transaction. With no transaction open, the command is left
            ''' unchanged.
            ''' </summary>
            Private Sub SetTransaction(ByRef inDBObj As Object)
                If meTransaction Is Nothing Then Exit Sub
                inDBObj.Transaction = meTransaction
            End Sub

            ''' <summary>
            ''' Only a Connector whose key is registered removes its entry. It closes the connection
            ''' when no other entry holds the same path. A Connector that reused another's
            ''' connection has its own entry, so the connection stays open until the last closes.
            ''' </summary>
            Public Sub Close()
                Try
                    If Not meConnection Is Nothing Then
                        If Me.UseOpenedConnections Then
                            If GlobMain.Glob2.DbConnections.ContainsKey(meUniqueKey) Then
                                GlobMain.Glob2.DbConnections.Remove(meUniqueKey)
                                ' ContainsPath compares trimmed, lowercased paths, so the
                                ' unaltered DatabasePath still finds the lowercased entries that
                                ' Connect stored.
                                If Not GlobMain.Glob2.DbConnections.ContainsPath(meConnection.DatabasePath) Then
                                    If Not meConnection.State = ConnectionState.Closed Then
                                        meConnection.Close()
                                    End If
                                    ' When another entry still names the path, meConnection stays
                                    ' set even though this Connector's entry is gone, so
                                    ' ConnectionState can still report Open.
                                    meConnection = Nothing
                                End If
                            End If
                        Else
                            'close
                            If Not meConnection.State = ConnectionState.Closed Then
                                meConnection.Close()
                            End If
                            ' With sharing off, the connection is closed without consulting the
                            ' list.
                            meConnection = Nothing

                        End If
                    End If
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                End Try
            End Sub
            Public Function GetFreeId(ByVal tabName As String, ByVal fldName As String) As Int64
                Return GetFreeId(tabName, fldName, New Int64() {})
            End Function
            ''' <summary>
            ''' Reads fldName in ascending order and returns the first gap not in excludeIds. With
            ''' ids 1, 2, 5, the gap 3 is found at 5; with 3 excluded, the loop runs on and returns
            ''' 6, because 4 is never tried. Ids starting at 3 give 1. With no gap it returns the
            ''' largest id plus 1. An empty table gives 1, and so does a failed query, whose table
            ''' stays empty.
            ''' </summary>
            Public Function GetFreeId(ByVal tabName As String, ByVal fldName As String, ByVal excludeIds As Int64()) As Int64
                Dim rs As Database.RecordSet
                Dim freeId As Int64 = 0I
                Dim actId As Int64 = 0I
                Dim sid As Int64 = 0I

                rs = GetRecordSet("Select " & fldName & " from " & tabName & " order by " & fldName)
                If rs Is Nothing Then
                    freeId = -1I
                ElseIf rs.HasRows Then
                    Do While rs.ReadNext
                        actId = rs.ValNum(fldName)
                        If actId > sid + 1I And Not IdInArr(sid + 1I, excludeIds) Then
                            freeId = sid + 1I
                            Exit Do
                        End If
                        sid = actId
                    Loop
                    If freeId = 0 Then freeId = sid + 1I
                Else
                    freeId = 1I
                End If
                Return freeId

            End Function
            ''' <summary>
            ''' Linear search; an empty array excludes nothing.
            ''' </summary>
            Private Function IdInArr(ByVal id As Int64, ByVal arr As Int64()) As Boolean
                Dim res As Boolean = False
                For Each arrId As Int64 In arr
                    If arrId = id Then
                        res = True
                        Exit For
                    End If
                Next
                Return res
            End Function
        End Class
    End Class
End Namespace
