Imports System.Windows.Forms
Imports Common
Imports Common.Data
Imports Common.Diagnostics

''' <summary>
''' Storage of Options
''' </summary>
Public Class OptionList
	Inherits System.Collections.Generic.Dictionary(Of String, OptionValue)

	''' <summary>
	''' Selects both the table and the database path an instance uses; the value given to the
	''' constructor decides every branch in Item, SetOption, GetValueFromDB and the Database
	''' property.
	''' </summary>
	Public Enum DatabaseType
		Options = 1
		[Init] = 2
		InavInit = 3
		Specific = 4
		[Login] = 5
	End Enum

	''' <summary>
	''' Connection to database
	''' </summary>
	Private meDB As Database.Connector = Nothing

	''' <summary>
	''' Type of database
	''' </summary>
	Private meType As OptionList.DatabaseType = DatabaseType.Options
	''' <summary>
	''' Constructor with database type
	''' </summary>
	Public Sub New(inType As DatabaseType)
		MyBase.New()
		' The type is assigned only here, so one instance always reads and writes the same table.
		meType = inType
	End Sub

	''' <summary>
	''' Get or insert option
	''' </summary>
	Public Default Shadows ReadOnly Property Item(ByVal optName As String) As OptionValue
		Get
			' Keys are always stored lower-cased, so lookups ignore case: "Lang" and "LANG" hit
			' the same entry, and a cached entry is returned without touching the database.
			If MyBase.ContainsKey(optName.ToLower) Then
				Return MyBase.Item(optName.ToLower)
			End If
			' On a cache miss the database is queried; GetValueFromDB returns a default value when
			' no row exists, so the result is never Nothing and that default is cached as well.
			Dim opt As OptionValue = Me.GetValueFromDB(optName)
			Try
				' Checked again before adding so an existing key is not added twice; any failure
				' from Add is reported instead of thrown, and the fetched value is returned
				' anyway.
				If Not MyBase.ContainsKey(optName.ToLower) Then
					MyBase.Add(optName.ToLower, opt)
				End If
			Catch ex As Exception
				ErrorReporting.ReportError(ex)
			End Try
			Return opt
		End Get
	End Property

	''' <summary>
	''' Set a value in the database and dictionary
	''' </summary>
	Public Sub SetOption(ByVal inOpt As OptionValue, Optional ByVal inOpt2 As OptionValue = Nothing)

		' Each branch first deletes the stored row and the cache entry for the name and then
		' inserts the new value, so saving replaces rather than duplicates.
		If meType = DatabaseType.Options Then
			Me.Database.Execute(String.Format("delete from Options where lower(nme) = '{0}'", SqlText(inOpt.Name.ToLower)))
			If MyBase.ContainsKey(inOpt.Name.ToLower) Then
				MyBase.Remove(inOpt.Name.ToLower)
			End If
			' An empty text value works as a delete: the row and the cache entry are gone, and
			' nothing is re-inserted or re-cached.
			If inOpt.Type = OptionType.Text And inOpt.ValText.Length = 0 Then
				Exit Sub
			End If

			Dim sq As String = ""
			Dim fld As String = ""
			Dim val As String = ""
			' Only the column that matches the type is filled; the typ column written below tells
			' GetValueFromDB which column to read back.
			If inOpt.Type = OptionType.Number Then
				fld = "valN"
				val = inOpt.ValNum.ToString
			ElseIf inOpt.Type = OptionType.Text Then
				fld = "valT"
				val = "'" & SqlText(inOpt.ValText) & "'"
			ElseIf inOpt.Type = OptionType.Memo Then
				fld = "valM"
				val = "'" & SqlText(inOpt.ValText) & "'"
			ElseIf inOpt.Type = OptionType.Bool Then
				fld = "valB"
				If inOpt.ValBool = True Then
					val = "1"
				Else
					val = "0"
				End If
			End If
			' For example, a Text option named Lang with value de becomes: insert into Options
			' (nme, typ, valT) values('Lang',<typ code>,'de').
			sq = "insert into Options (nme, typ, " & fld & ") " _
			   & "values('" & SqlText(inOpt.Name) & "'," & Convert.ToInt32(inOpt.Type).ToString & "," & val & ")"
			Me.Database.Execute(sq)
		ElseIf meType = DatabaseType.Init Then
			'INIT -----------
			Me.Database.Execute(String.Format("delete from Init where lower(Par) = '{0}'", SqlText(inOpt.Name.ToLower)))
			If MyBase.ContainsKey(inOpt.Name.ToLower) Then
				MyBase.Remove(inOpt.Name.ToLower)
			End If
			' Init keeps every value as text in the Value column, whatever the option's Type.
			Me.Database.Execute(String.Format("insert into Init (Par, [Value]) values('{0}', '{1}')", SqlText(inOpt.Name), SqlText(inOpt.ValText)))
		ElseIf meType = DatabaseType.InavInit Then
			'nav INIT -----------
			Me.Database.Execute(String.Format("delete from Init where lower(Par) = '{0}'", SqlText(inOpt.Name.ToLower)))
			If MyBase.ContainsKey(inOpt.Name.ToLower) Then
				MyBase.Remove(inOpt.Name.ToLower)
			End If
			' Only Text and Number are written; for other types the row stays deleted, although
			' the value is still cached at the end.
			If inOpt.Type = OptionType.Text Then
				Me.Database.Execute(String.Format("insert into Init (Par, valStr) values('{0}', '{1}')", SqlText(inOpt.Name), SqlText(inOpt.ValText)))
			ElseIf inOpt.Type = OptionType.Number Then
				Me.Database.Execute(String.Format("insert into Init (Par, valLng) values('{0}', '{1}')", SqlText(inOpt.Name), inOpt.ValNum))
			End If
		ElseIf meType = DatabaseType.Login Then
			' TEST if login-table exists
			If Me.Database.TableExists(meType.Login.ToString) = False Then
				' Reached only when the Login table is missing; it is created with the user name
				' as primary key, so each user has at most one row.
				Dim sq As String
				sq = "CREATE TABLE """ & meType.Login.ToString & """ ([usrNme] TEXT(253) PRIMARY KEY, [pw] TEXT(253), [tme] TEXT(23))"
				Me.Database.Execute(String.Format(sq))
			End If


			' LOGIN ------------
			Me.Database.Execute(String.Format("delete from Login where lower(usrNme) = '{0}'", SqlText(inOpt.Name.ToLower)))
			If MyBase.ContainsKey(inOpt.Name.ToLower) Then
				MyBase.Remove(inOpt.Name.ToLower)
			End If
			' With an empty text or no second value the call only deletes: inOpt.Name picks the
			' row to remove, and nothing is cached.
			If inOpt.Type = OptionType.Text And inOpt.ValText.Length = 0 OrElse inOpt2 Is Nothing Then
				Exit Sub
			End If
			' Here inOpt.ValText is the user name and inOpt2.ValText fills the pw column; the row
			' for that user is replaced and stamped with the current local time as text.
			Me.Database.Execute(String.Format("delete from Login where (usrNme) = '" & SqlText(inOpt.ValText) & "'"))
			Me.Database.Execute(String.Format("insert into Login (usrNme,pw,tme) values('{0}','{1}','{2}')", SqlText(inOpt.ValText), SqlText(inOpt2.ValText), DateTime.Now.ToString))
		End If
		' Every path that did not exit early caches the passed object itself, so later Item reads
		' return this same instance.
		If MyBase.ContainsKey(inOpt.Name.ToLower) = False Then
			MyBase.Add(inOpt.Name.ToLower, inOpt)
		End If
	End Sub

	''' <summary>
	''' Doubles single quotes for use inside SQL text literals
	''' </summary>
	Private Shared Function SqlText(ByVal inText As String) As String
		' Nothing passes through unchanged; otherwise O'Brien becomes O''Brien so it fits inside a
		' quoted SQL literal.
		If inText Is Nothing Then
			Return inText
		End If
		Return inText.Replace("'", "''")
	End Function

	''' <summary>
	''' Get Option from Database
	''' </summary>
	Private Function GetValueFromDB(ByVal optName As String) As OptionValue
		' Starts as a Number option with value 0; Options mode keeps this when no row is found,
		' and Login mode has no branch below, so it always returns this default.
		Dim opt As New OptionValue(optName, OptionType.Number)

		If meType = DatabaseType.Options Then
			Dim rs As Database.RecordSet = Me.Database.GetRecordSet(String.Format("select typ, valN, valT, valM, valB from Options where lower(nme) = '{0}'", SqlText(optName.ToLower)))
			If rs IsNot Nothing Then
				If rs.LastQuerySuccessful Then
					If rs.ReadNext = True Then
						' The stored typ code decides which of the four value columns is read.
						opt.Type = CType(rs.ValNum("typ"), OptionType)
						If opt.Type = OptionType.Number Then
							opt.ValNum = rs.ValNum("valN")
						ElseIf opt.Type = OptionType.Text Then
							opt.ValText = rs.ValStr("valT")
						ElseIf opt.Type = OptionType.Memo Then
							opt.ValText = rs.ValStr("valM")
						ElseIf opt.Type = OptionType.Bool Then
							opt.ValBool = rs.ValBool("valB")
						End If
					End If
				End If
				' The record set is closed whether or not a row was found.
				rs.Close()
			End If
		ElseIf meType = DatabaseType.Init Then
			'INIT -----------
			Dim rs2 As Database.RecordSet = Me.Database.GetRecordSet(String.Format("select Value from Init where lower(Par) = '{0}'", SqlText(optName.ToLower)))
			opt.Type = OptionType.Text
			If rs2 IsNot Nothing Then
				If rs2.LastQuerySuccessful Then
					If rs2.ReadNext = True Then
						opt.ValText = rs2.ValStr("Value")
					End If
				End If
				rs2.Close()
			End If
		ElseIf meType = DatabaseType.InavInit Then
			'nav INIT -----------
			Dim rs2 As Database.RecordSet = Me.Database.GetRecordSet(String.Format("select valStr, valLng from Init where lower(Par) = '{0}'", SqlText(optName.ToLower)))
			' Reported as Text even though both the text and the numeric column are read.
			opt.Type = OptionType.Text
			If rs2 IsNot Nothing Then
				If rs2.LastQuerySuccessful Then
					If rs2.ReadNext = True Then
						opt.ValText = rs2.ValStr("valStr")
						opt.ValNum = rs2.ValStr("valLng")
					End If
				End If
				rs2.Close()
			End If
		ElseIf meType = DatabaseType.Specific Then
			'INIT-nav values -----------
			Dim rs As Database.RecordSet = Me.Database.GetRecordSet(String.Format("select pathVal from SpecificPaths where lower(pathName) = '{0}'", SqlText(optName.ToLower)))
			' SpecificPaths lives in the same database as InavInit (see the Database property);
			' SetOption has no branch for this type and only caches the value.
			opt.Type = OptionType.Text
			If rs IsNot Nothing Then
				If rs.LastQuerySuccessful Then
					If rs.ReadNext = True Then
						opt.ValText = rs.ValStr("pathVal")
					End If
				End If
				rs.Close()
			End If
		End If

		Return opt
	End Function

	''' <summary>
	''' Set Database
	''' </summary>
	Public Function SetDatabase(ByVal dbPath As String, ByVal dbPw As String) As Boolean
		' Replaces any earlier connection; the Database property keeps using this one while it
		' stays open, instead of the path chosen by type.
		meDB = New Database.Connector
		Dim ex As System.Exception = Nothing
		' Never returns False: a failed connect throws.
		If meDB.Connect(dbPath, dbPw, False) = True Then
			Return True
		Else
			If ex Is Nothing Then
				Throw New Exception("Could not connect to database")
			Else
				Throw ex
			End If
		End If
	End Function

	''' <summary>
	''' Database
	''' </summary>
	Private ReadOnly Property Database() As Database.Connector
		Get
			' A closed connection is dropped so the block below reconnects, which lets the
			' property recover after CloseDatabase.
			If Not (meDB Is Nothing) AndAlso meDB.ConnectionState = System.Data.ConnectionState.Closed Then
				meDB = Nothing
			End If

			Dim connected As Boolean = False

			If meDB Is Nothing Then
				Dim myApp As ExtendedInterface = ExtendedInterface.Default
				Dim ex As System.Exception = Nothing

				meDB = New Database.Connector
				' Options and Login share the options database path, InavInit and Specific share
				' the last navigator database path, and Init uses its own path.
				If meType = DatabaseType.Options Then
					connected = meDB.Connect(myApp.OptionsDbPath, ex)
				ElseIf meType = DatabaseType.Init Then
					connected = meDB.Connect(myApp.InitDbPath, ex)
				ElseIf meType = DatabaseType.InavInit Then
					connected = meDB.Connect(myApp.LastInavDbPath, ex)
				ElseIf meType = DatabaseType.Specific Then
					connected = meDB.Connect(myApp.LastInavDbPath, ex)
				ElseIf meType = DatabaseType.Login Then
					connected = meDB.Connect(myApp.OptionsDbPath, ex)
				End If

				' Failure throws, preferring the error reported by Connect, so callers never
				' receive an unconnected connector.
				If connected = False Then
					If ex Is Nothing Then
						Throw New Exception("Could not connect to database")
					Else
						Throw ex
					End If
				End If
			End If

			Return meDB
		End Get
	End Property

	''' <summary>
	''' Database close
	''' </summary>
	Private Sub CloseDatabase()
		' meDB is kept here; the Database property discards it once its state reads Closed.
		If Not (meDB Is Nothing) Then
			meDB.Close()
		End If
	End Sub

End Class
''' <summary>
''' Class for Option-Values
''' </summary>
Public Class OptionValue
	Public Name As String = ""
	''' <summary>
	''' One object carries fields for every type, and Type decides which field is meaningful.
	''' </summary>
	Public Type As OptionType = OptionType.Number
	Public ValNum As Int64 = 0
	Public Property ValInt() As Integer
		Get
			' Convert.ToInt32 throws an OverflowException when ValNum is outside the Integer
			' range, for example 3000000000.
			Return Convert.ToInt32(Me.ValNum)
		End Get
		Set(ByVal value As Integer)
			Me.ValNum = Convert.ToInt64(value)
		End Set
	End Property
	Public ValText As String = ""
	Public ValBool As Boolean = False
	Public Sub New()
		'does nothing
	End Sub
	Public Sub New(ByVal inName As String, ByVal inType As OptionType)
		MyBase.New()
		Me.Type = inType
		Me.Name = inName
	End Sub
End Class
