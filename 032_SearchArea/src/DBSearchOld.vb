' Lists, renames and deletes searches kept in an older layout: an SrchIdx index table plus the
' SrchFld tables and SrchType, all keyed by idx. Listed searches are marked with the old format,
' typed as generic and given the negated idx as their id. Deletion removes the idx rows from each
' table one statement at a time, without a transaction.
Imports IxsaLix
Imports IxsaLix.Types
Imports IxsaLix.Types.KeyNameType
Imports Common.Data
Imports Common.Data.Database
Imports MeGlob
Imports IxsaLix.Definitions
Imports Common.Diagnostics
Public Class DBSearchOLD

    ''' <summary>
    ''' Only rows with typ 1 and idx below 999999 are read, in idx order; idx 12 becomes key -12. A
    ''' duplicate idx makes list.Add throw. Any error is reported and shown, and the entries read up
    ''' to that point are returned.
    ''' </summary>
    Public Shared Function GetSearchList() As Hashtable
        Dim db As New Connector
        Dim list As New Hashtable
        Dim srchObj As Types.Search.Object
        Dim rs As RecordSet = Nothing
        Dim msgIndex As Integer = 0
        msgIndex = 0
        Dim i As Integer = 0
        Dim connected As Boolean = False
        Try
            ' This connects through the INavOptions path, while the other methods here use
            ' Glob.SearchDbPath.
            connected = db.Connect((INavOptions.ExtendedInterface.Default.SearchDbPath))
            If connected Then
                If Methods.GetRecordset(db, "Select * from SrchIdx where idx < 999999 and typ = 1 order by idx", rs) Then
                    While rs.ReadNext
                        i = rs.ValNum("idx")

                        srchObj = New Types.Search.Object
                        srchObj.id = -rs.ValNum("idx")
                        srchObj.name = rs.ValStr("Name")
                        srchObj.crTme = rs.ValDate("crTme")
                        srchObj.version = Types.Search.Format.cCondOld
                        srchObj.type = Types.Search.Location.cGeneric
                        list.Add(srchObj.id, srchObj)


                    End While
                End If
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox("error load old searches, Message: " & Environment.NewLine & ex.Message & Environment.NewLine & "Error-Id: " & msgIndex.ToString)
        Finally
            ' Runs on both success and error, so the recordset and connection are always released.
            If Not rs Is Nothing Then rs.Close()
            If connected Then db.Close()
        End Try

        Return list
    End Function

    ''' <summary>
    ''' searchId is compared with idx exactly as given, so the negated id from GetSearchList does
    ''' not match a row. True means only that the connection opened.
    ''' </summary>
    Public Shared Function RenameSearch(ByVal searchId As Integer, ByVal newName As String) As Boolean
        Dim db As New Connector
        Dim result As Boolean = False
        If db.Connect(Glob.SearchDbPath) Then
            db.Execute("update SrchIdx set name = '" & Replace(newName, "'", "''") & "' where idx = " & searchId.ToString)
            result = True
            db.Close()
        End If
        Return result
    End Function

    ''' <summary>
    ''' Opens its own connection, delegates to the overload below, and closes the connection again.
    ''' </summary>
    Public Shared Function RemoveSearch(ByVal inSrchiId As Long) As Boolean
        Dim db As New Connector
        Dim result As Boolean = False

        If db.Connect(Glob.SearchDbPath) Then
            result = RemoveSearch(inSrchiId, db)
            db.Close()
        End If
        Return result
    End Function
    ''' <summary>
    ''' The field rows and SrchType are deleted before the SrchIdx row. Execute results are not
    ''' checked, and the function returns True in every case.
    ''' </summary>
    Public Shared Function RemoveSearch(ByVal inSrchiId As Long, ByVal db As Connector) As Boolean
        db.Execute("delete from SrchFld0 where idx =" & inSrchiId.ToString)
        db.Execute("delete from SrchFld1 where idx =" & inSrchiId.ToString)
        db.Execute("delete from SrchFld2 where idx =" & inSrchiId.ToString)
        db.Execute("delete from SrchFld3 where idx =" & inSrchiId.ToString)
        db.Execute("delete from SrchFld3_1 where idx =" & inSrchiId.ToString)
        db.Execute("delete from SrchFld4 where idx =" & inSrchiId.ToString)
        db.Execute("delete from SrchFld4_1 where idx =" & inSrchiId.ToString)
        db.Execute("delete from SrchFld5 where idx =" & inSrchiId.ToString)
        db.Execute("delete from SrchFld5_1 where idx =" & inSrchiId.ToString)
        db.Execute("delete from SrchFld5_2 where idx =" & inSrchiId.ToString)
        db.Execute("delete from SrchFld6 where idx =" & inSrchiId.ToString)
        db.Execute("delete from SrchFld7 where idx =" & inSrchiId.ToString)
        db.Execute("delete from SrchFld7_1 where idx =" & inSrchiId.ToString)
        db.Execute("delete from SrchFld8 where idx =" & inSrchiId.ToString)
        db.Execute("delete from SrchFld9 where idx =" & inSrchiId.ToString)
        db.Execute("delete from SrchFld10 where idx =" & inSrchiId.ToString)
        db.Execute("delete from SrchFld10_1 where idx =" & inSrchiId.ToString)
        db.Execute("delete from SrchFld11 where idx =" & inSrchiId.ToString)
        db.Execute("delete from SrchFld12 where idx =" & inSrchiId.ToString)
        db.Execute("delete from SrchFld13 where idx =" & inSrchiId.ToString)
        db.Execute("delete from SrchFld14 where idx =" & inSrchiId.ToString)
        db.Execute("delete from SrchType where idx =" & inSrchiId.ToString)
        db.Execute("delete from Srchidx where idx =" & inSrchiId.ToString)
        Return True
    End Function
End Class
