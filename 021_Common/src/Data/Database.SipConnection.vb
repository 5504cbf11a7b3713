' Wraps one ADO.NET connection and chooses the provider from the path string. An existing file, or
' ":memory:", opens with SQLite when IsSQlLite accepts it, otherwise as .xls/.xlsx or as an Access
' file through OLE DB. A "user/password@target" string goes to Oracle, or to SQL Server when the
' target contains a dot. After Open, GetSqlCommand, GetDataAdapter and GetCommandBuilder create
' SQLite or OleDb objects to match DatabaseType, and Connector and RecordSet run their queries
' through them. Databases attached by AttachDb are tracked by name so Close can detach them first.
' Password changes go through the SQLite API.
Imports System.Data.SQLite
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.IO
Imports Common.Diagnostics

Namespace Data
    Partial Public Class Database
        '*************************************************
        'Kapselung der Datenbank-Verbindung
        '- sqLite, oracle
        '- strukturiertes update mit rollback-Möglichkeit
        '- Objektorientiertes Recordset
        '**************************************************
        Public Class SipConnection
            Private meConnection As DbConnection
            Private meDatabaseType As ConnectionType = ConnectionType.notSet
            Private meDatabasePath As String = ""
            Private meDatabasePassword As String = ""
            ''' <summary>
            ''' Names attached through AttachDb, stored as both key and value; DetachDb treats a
            ''' name not listed here as already detached.
            ''' </summary>
            Private attachDbLst As New Dictionary(Of String, String)
            '*************************************************
            'Enumerations
            '*************************************************
            Public Enum ConnectionType
                notSet
                oracle
                access
                excel
                sqlServer
                mySql
                sqLite
            End Enum
            '*************************************************
            'NewObject
            '*************************************************
            Public Sub New()
            End Sub
            ''' <summary>
            ''' Opens right away, read-write and without a password; anything Open throws leaves the
            ''' constructor.
            ''' </summary>
            Public Sub New(ByVal inDatabasePath As String)
                Open(inDatabasePath, "", False)
            End Sub
            '*************************************************
            'Properties
            '*************************************************
            ReadOnly Property DatabasePassword() As String
                Get
                    Return meDatabasePassword
                End Get
            End Property
            ''' <summary>
            ''' The connection string comes from a throwaway instance, since GetSQLiteConnection is
            ''' an instance method. Using disposes the temporary connection even when Open or
            ''' ChangePassword throws, and the error is reported as False.
            ''' </summary>
            Public Shared Function SetPassword(ByVal inDatabasePath As String, ByVal oldPw As String, ByVal newPw As String) As Boolean
                Try
                    Using tmpConn As New System.Data.SQLite.SQLiteConnection(New SipConnection().GetSQLiteConnection(inDatabasePath, oldPw, False))
                        tmpConn.Open()
                        tmpConn.ChangePassword(newPw)
                        tmpConn.Close()
                    End Using
                    Return True
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return False
                End Try
            End Function
            ''' <summary>
            ''' The cast throws for OleDb connections, which is reported and returns False; the
            ''' stored password changes only after ChangePassword succeeds.
            ''' </summary>
            Public Function SetPassword(ByVal pw As String) As Boolean
                Try
                    CType(meConnection, System.Data.SQLite.SQLiteConnection).ChangePassword(pw)
                    meDatabasePassword = pw
                    Return True
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return False
                End Try
            End Function
            '*************************************************
            'Methods
            '*************************************************
            Public Function CreateDb(ByVal inDatabasePath As String,
                                    ByVal pw As String) As Boolean
                ' Creates the file, opens it without a password, then applies pw. A failed
                ' SetPassword returns False only when a password was asked for; for an empty pw
                ' its result is ignored. DatabasePath is set last, so it stays empty after a
                ' failure.
                Try
                    'create
                    SQLiteConnection.CreateFile(inDatabasePath)
                    meConnection = New SQLiteConnection(GetSQLiteConnection(inDatabasePath, "", False))
                    meDatabaseType = ConnectionType.sqLite
                    meConnection.Open()
                    If Not SetPassword(pw) AndAlso pw <> "" Then Return False

                    meDatabasePath = inDatabasePath
                    Return True
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return False
                End Try
            End Function

            Public Function Open(ByVal inDatabasePath As String, _
                                 ByVal inPw As String, _
                                 ByVal bReadOnly As Boolean) As Boolean
                If (File.Exists(inDatabasePath) Or inDatabasePath.Trim.ToLower.Equals(":memory:")) Then
                    ' IsSQlLite decides first. The spreadsheet tests below run on the trimmed
                    ' path, so "book.XLS " opens as .xls, and the extension picks the connection
                    ' string.
                    If IsSQlLite(inDatabasePath) Then
                        'sqLite-DB
                        If inDatabasePath.Length > 2 AndAlso inDatabasePath.Substring(0, 2) = "\\" Then
                            ' A UNC path gets two more leading backslashes before going into the
                            ' SQLite connection string, so \\srv\share\a.db becomes
                            ' \\\\srv\share\a.db; that longer form is what DatabasePath returns
                            ' afterwards.
                            inDatabasePath = "\\" & inDatabasePath
                        End If
                        meConnection = New SQLiteConnection(GetSQLiteConnection(inDatabasePath, inPw, bReadOnly))
                        meDatabaseType = ConnectionType.sqLite
                    ElseIf Right(inDatabasePath.Trim, 4).ToLower.Equals(".xls") Then
                        'Excel-File
                        meConnection = New OleDbConnection(GetExcelConnectionString(inDatabasePath, False))
                        meDatabaseType = ConnectionType.excel
                    ElseIf Right(inDatabasePath.Trim, 5).ToLower.Equals(".xlsx") Then
                        meConnection = New OleDbConnection(GetExcelConnectionString(inDatabasePath, True))
                        meDatabaseType = ConnectionType.excel
                    Else
                        'access-DB
                        meConnection = New OleDbConnection(GetAccessConnectionString(inDatabasePath, inPw))
                        ' Any other existing file is taken as an Access database; an empty
                        ' password is replaced inside GetAccessConnectionString.
                        meDatabaseType = ConnectionType.access
                    End If
                    'Oracle-DB
                ElseIf IsOraConnection(inDatabasePath) Then
                    meConnection = New OleDbConnection(GetOraConnectionString(inDatabasePath))
                    meDatabaseType = ConnectionType.oracle
                ElseIf IsSqlServerConnection(inDatabasePath) Then
                    'sql-Server
                    meConnection = New OleDbConnection(GetSqlServerConnectionString(inDatabasePath))
                    meDatabaseType = ConnectionType.sqlServer
                Else
                    Throw New FileNotFoundException("File not found: " & inDatabasePath)
                End If

                Dim tmpCnn As New System.Data.SQLite.SQLiteConnection

                ' Path and password are stored only after the open succeeds; by then the
                ' connection object and type have already been replaced.
                meConnection.Open()
                meDatabasePath = inDatabasePath
                meDatabasePassword = inPw
                Return True
            End Function
            ''' <summary>
            ''' The names are copied to an array first because DetachDb removes them from
            ''' attachDbLst, and a Dictionary cannot change while it is being enumerated.
            ''' </summary>
            Public Sub Close()
                Dim allDbs(attachDbLst.Count - 1) As String
                Dim iCnt As Integer = 0
                For Each attDb As String In attachDbLst.Values
                    allDbs(iCnt) = attDb
                    iCnt += 1
                Next
                For iCnt = 0 To allDbs.Length - 1
                    DetachDb(allDbs(iCnt))
                Next
                Me.meConnection.Close()
            End Sub
            ''' <summary>
            ''' Works only on SQLite. Single quotes in the path are doubled, while the name is
            ''' inserted as given. An attachment with the same name is detached first, so
            ''' re-attaching a name replaces it. The name is recorded only after ATTACH succeeds.
            ''' </summary>
            Public Function AttachDb(ByVal attachDbPath As String,
                                     ByVal attachNme As String) As Boolean
                Dim inCmd As String = "ATTACH DATABASE '" & attachDbPath.Replace("'", "''") & "' as " & attachNme
                If Not Me.DatabaseType = ConnectionType.sqLite Then
                    Return False
                End If
                Try
                    DetachDb(attachNme)
                    Me.GetSqlCommand(inCmd).ExecuteNonQuery()
                    attachDbLst.Add(attachNme, attachNme)
                    Return True
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return False
                End Try
            End Function
            ''' <summary>
            ''' A name not in attachDbLst counts as success without running DETACH; on failure the
            ''' name stays listed.
            ''' </summary>
            Public Function DetachDb(ByVal attachNme As String) As Boolean
                Dim inCmd As String = "DETACH DATABASE '" & attachNme & "'"

                If Not (attachDbLst.ContainsKey(attachNme)) Then Return True
                If Not Me.DatabaseType = ConnectionType.sqLite Then Return False

                Try
                    Me.GetSqlCommand(inCmd).ExecuteNonQuery()
                    attachDbLst.Remove(attachNme)
                    Return True
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return False
                End Try
            End Function
            Public Function BeginTransaction() As DbTransaction
                Return meConnection.BeginTransaction
            End Function

            ReadOnly Property DBConnection() As DbConnection
                Get
                    Return meConnection
                End Get
            End Property
            ReadOnly Property DatabasePath() As String
                Get
                    Return meDatabasePath
                End Get
            End Property
            ReadOnly Property DatabaseType() As ConnectionType
                Get
                    Return meDatabaseType
                End Get
            End Property
            ''' <summary>
            ''' Reports Closed when there is no connection or reading its state throws, so callers
            ''' get a value even before Open.
            ''' </summary>
            ReadOnly Property State() As System.Data.ConnectionState
                Get
                    Try
                        If meConnection Is Nothing Then
                            Return ConnectionState.Closed
                        End If
                        Return Me.meConnection.State
                    Catch ex As Exception
                        Return ConnectionState.Closed
                    End Try
                End Get
            End Property

            Public Function GetSchema(ByVal collectionName As String, ByVal restrictionValues() As String) As System.Data.DataTable
                Return meConnection.GetSchema(collectionName, restrictionValues)
            End Function
            Public Function GetSchema(ByVal collectionName As String) As System.Data.DataTable
                Return meConnection.GetSchema(collectionName)
            End Function

            ''' <summary>
            ''' SQLite types for sqLite; every other type, notSet included, gets OleDb objects.
            ''' GetDataAdapter and GetCommandBuilder choose the same way.
            ''' </summary>
            Public Function GetSqlCommand(ByVal inSql As String) As System.Data.Common.DbCommand
                If DatabaseType = ConnectionType.sqLite Then
                    Return New SQLiteCommand(inSql, meConnection)
                End If
                Return New OleDbCommand(inSql, meConnection)
            End Function
            Public Function GetDataAdapter(ByVal inSql As String) As System.Data.Common.DbDataAdapter
                If DatabaseType = ConnectionType.sqLite Then
                    Return New SQLiteDataAdapter(inSql, meConnection)
                End If
                Return New OleDbDataAdapter(inSql, meConnection)
            End Function
            Public Function GetCommandBuilder(ByVal inAdapter As DbDataAdapter) As System.Data.Common.DbCommandBuilder
                If DatabaseType = ConnectionType.sqLite Then
                    Return New SQLiteCommandBuilder(inAdapter)
                End If
                Return New OleDbCommandBuilder(inAdapter)
            End Function


            '*************************************************
            'private
            '*************************************************
            Private Function GetSqlServerConnectionString(ByVal inCnnStr As String) As String
                Dim pw As String = ""
                Dim usr As String = ""
                Dim db As String = ""
                Dim server As String = ""
                Dim instance As String = ""

                GetOraPar(inCnnStr, usr, pw, db)

                If db.Contains(".") Then
                    Dim pt1 As Integer = db.IndexOf(".")
                    Dim pt2 As Integer = db.IndexOf(".", pt1 + 1)
                    If pt1 > -1 Then
                        server = db.Substring(0, pt1).Trim(".")
                    End If
                    If pt2 > -1 Then
                        instance = db.Substring(pt1, pt2 - pt1).Trim("."c)
                        db = db.Substring(pt2).Trim(".")
                    Else
                        db = db.Substring(pt1).Trim("."c)
                    End If
                End If
                Return "Provider=SQLOLEDB;OLEDB.NET=True;Data Source=" & server & If(instance.Length > 0, "\" & instance, "") & ";Initial Catalog=" & db & ";User ID=" & usr & ";Password=" & pw
            End Function
            ''' <summary>
            ''' The whole target after "@" becomes the Data Source.
            ''' </summary>
            Private Function GetOraConnectionString(ByVal inCnnStr As String) As String
                Dim pw As String = ""
                Dim usr As String = ""
                Dim db As String = ""

                GetOraPar(inCnnStr, usr, pw, db)
                Return "Provider=OraOLEDB.ORACLE;OLEDB.NET=True;Password=" & pw & ";User ID=" & usr & ";Data Source=" & db
            End Function
            ''' <summary>
            ''' isXLSX selects both the provider and the Excel version in Extended Properties.
            ''' </summary>
            Private Function GetExcelConnectionString(ByVal inCnnStr As String, ByVal isXLSX As Boolean) As String

                If isXLSX Then
                    Return "Provider=Microsoft.ACE.OLEDB.12.0;Persist Security Info=False;Data Source=" & inCnnStr & ";Extended Properties=Excel 12.0"
                End If
                Return "Provider=Microsoft.Jet.OLEDB.4.0;Persist Security Info=False;Data Source=" & inCnnStr & ";Extended Properties=Excel 5.0"
            End Function
            ''' <summary>
            ''' A password that is empty or only spaces is replaced by GetDatabasePassword; a given
            ''' one is used as is.
            ''' </summary>
            Private Function GetAccessConnectionString(ByVal inCnnStr As String, _
                                                       ByVal inPw As String) As String
                If inPw.Trim.Length = 0 Then
                    inPw = GetDatabasePassword()
                End If
                Return "Provider=Microsoft.Jet.OLEDB.4.0;Persist Security Info=False;Data Source=" & inCnnStr & ";Jet OLEDB:Database Password=" & inPw & ";"
            End Function
            ''' <summary>
            ''' Builds, for example, "Data Source=a.db;UseUTF16Encoding=False; Read
            ''' Only=True;Password=p;" for read-only mode with password "p"; an empty password adds
            ''' no Password key.
            ''' </summary>
            Public Function GetSQLiteConnection(ByVal inCnnStr As String, _
                                                ByVal inPw As String, _
                                                ByVal bReadOnly As Boolean) As String
                Dim res As String = String.Format("Data Source={0};UseUTF16Encoding=False;", inCnnStr)
                If bReadOnly Then
                    res &= " Read Only=True;"
                End If
                If inPw.Length > 0 Then
                    res &= "Password=" & inPw & ";"
                End If
                Return res
            End Function
            ''' <summary>
            ''' Splits at the first "/" and the first "@": "usr/pw@db" gives "usr", "pw", "db" and
            ''' True. A missing "/" or "@", or a "/" after the "@", leaves all three outputs empty
            ''' and returns False.
            ''' </summary>
            Public Shared Function GetOraPar(ByVal oraStr As String, _
                                             ByRef oraUsr As String, _
                                             ByRef oraPw As String, _
                                             ByRef oraDb As String) As Boolean
                Dim pp1 As Integer
                Dim pp2 As Integer
                Dim res As Boolean = False

                'anmeldedaten
                pp1 = oraStr.IndexOf("/")
                pp2 = oraStr.IndexOf("@")

                oraUsr = ""
                oraPw = ""
                oraDb = ""

                If pp1 < 0 Or pp2 < 0 Or pp1 > pp2 Then
                    res = False
                Else
                    oraUsr = oraStr.Substring(0, pp1)
                    oraPw = oraStr.Substring(pp1 + 1, pp2 - pp1 - 1)
                    oraDb = oraStr.Substring(pp2 + 1)
                    res = True
                End If
                Return res
            End Function
            ''' <summary>
            ''' Returns the result boxed as Object: True when the string parses and its target
            ''' contains a dot.
            ''' </summary>
            Public Shared Function IsSqlServerConnection(ByVal str As String) As Object
                Dim oraDb As String = ""
                If GetOraPar(str, "", "", oraDb) Then Return oraDb.Contains(".")
                Return False
            End Function
            ''' <summary>
            ''' The counterpart of IsSqlServerConnection: True when the string parses and its target
            ''' has no dot.
            ''' </summary>
            Public Shared Function IsOraConnection(ByVal oraStr As String) As Boolean
                Dim oraDb As String = ""
                If GetOraPar(oraStr, "", "", oraDb) Then Return Not oraDb.Contains(".")
                Return False
            End Function
            ''' <summary>
            ''' Fallback password for Access files opened without one.
            ''' </summary>
            Private Function GetDatabasePassword() As String
                Return "<ACCESS_DATABASE_PASSWORD>"
            End Function

            ''' <summary>
            ''' A ".db" extension is accepted without reading the file. Otherwise the first six
            ''' bytes must read "sqlite" ignoring case, the start of the SQLite file header. Files
            ''' of five bytes or fewer are rejected and ":memory:" is accepted. A read error gives
            ''' False, which sends the file to the spreadsheet or Access branches of Open.
            ''' </summary>
            Public Shared Function IsSQlLite(ByVal dbPath As String) As Boolean
                Dim isSQLite As Boolean = False
                Try
                    If File.Exists(dbPath) Then
                        If New IO.FileInfo(dbPath).Extension.ToLower.Equals(".db") Then Return True
                        Dim fStr As New FileStream(dbPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                        Dim headerStr As String = ""
                        Dim header(5) As Byte
                        If fStr.Length > 5 Then
                            fStr.Read(header, 0, 6)
                            For iPos As Integer = 0 To header.Length - 1
                                headerStr &= Convert.ToChar(header(iPos))
                            Next
                            If headerStr.Trim.ToLower.Equals("sqlite") Then
                                isSQLite = True
                            End If
                        End If
                        fStr.Close()
                    ElseIf dbPath.Trim.ToLower.Equals(":memory:") Then
                        isSQLite = True
                    End If
                    Return isSQLite
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return False
                End Try
            End Function
        End Class
    End Class
End Namespace
