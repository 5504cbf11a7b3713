' Loads an XML document into database tables within one transaction of the given Connector. Each
' child of the root names a table, and each record the XML manager yields becomes a new row whose
' child elements fill columns of the same names. Start commits when the write finishes without an
' exception and rolls back on invalid XML or any exception. Values are converted to the column
' types read from a "select *" on each table.
Imports Common.Diagnostics

Namespace Data
    Partial Public Class Database
        Public Class XMLToDatabase
            Public Sub New()

            End Sub
            ''' <summary>
            ''' The transaction starts after the XML is parsed; if parsing throws,
            ''' RollbackTransaction finds no transaction and does nothing. Commit happens only when
            ''' WriteToDb returned without an exception.
            ''' </summary>
            Public Function Start(ByRef db As Database.Connector, _
                                  ByVal xml As String, _
                                  ByRef outEx As System.Exception) As Boolean
                Dim x As XML.Manager
                Dim rc As Boolean = False

                Try
                    x = New XML.Manager(xml)
                    db.BeginTransaction()
                    If x.IsValid Then
                        WriteToDb(db, x)
                        rc = True
                    Else
                        outEx = New Exception("XML Error")
                        rc = False
                    End If
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    outEx = ex
                    rc = False
                End Try
                If rc Then
                    db.CommitTransaction()
                Else
                    db.RollbackTransaction()
                End If
                Return rc
            End Function
            ''' <summary>
            ''' A table is written only if SetTable accepts its element name and Next finds a first
            ''' record. "select *" supplies the column types and also loads the existing rows. A
            ''' table whose query fails is skipped.
            ''' </summary>
            Private Sub WriteToDb(ByRef db As Database.Connector, _
                                  ByRef x As XML.Manager)
                Dim rs As Database.RecordSet
                For Each tabNode As System.Xml.XmlNode In x.RootNode.ChildNodes
                    If x.SetTable(tabNode.Name) And _
                       x.Next Then

                        rs = db.GetRecordSet("select * from " & tabNode.Name)
                        If rs.LastQuerySuccessful Then
                            WriteTabToDb(rs, x)
                        End If
                    End If
                Next
            End Sub
            ''' <summary>
            ''' WriteToDb's Next has already positioned the first record, hence the Do ... Loop
            ''' While. Pending rows are written every 1000: with 2500 records, Update runs at the
            ''' start of records 1001 and 2001 and once after the loop. Returns the record count.
            ''' </summary>
            Private Function WriteTabToDb(ByRef rs As Database.RecordSet, _
                                          ByRef x As XML.Manager) As Int64
                Dim cnt As Int64 = 0
                Dim updCnt As Int64 = 0
                Dim colList As System.Data.DataColumnCollection = rs.Columns

                Do
                    If updCnt = 1000 Then
                        rs.Update()
                        updCnt = 0
                    End If
                    updCnt += 1
                    cnt += 1
                    rs.AddNew()
                    For Each attNode As System.Xml.XmlNode In x.ActRow.ChildNodes
                        Dim val As Object = DBNull.Value
                        Dim bCanAdd As Boolean = False

                        'val auf int64 oder string holen/setzen
                        val = FormatValue(attNode.Name, x, colList, bCanAdd)
                        If bCanAdd Then
                            rs.Value(attNode.Name) = val
                        End If
                    Next
                Loop While x.Next
                If updCnt > 0 Then
                    rs.Update()
                End If
                rs.Close()
                Return cnt
            End Function
            ''' <summary>
            ''' String columns take the text, and an empty text sets success to False so the column
            ''' keeps its AddNew default. Date columns use ValDate, and all other known columns use
            ''' ValNum, so Double or Boolean columns receive an Int64. Elements without a column
            ''' come back as text with success True, and the assignment to rs.Value that follows
            ''' throws, which ends in Start's rollback. On an exception, DBNull is returned with
            ''' success still True.
            ''' </summary>
            Private Function FormatValue(ByVal atNme As String,
                                           ByRef x As XML.Manager, _
                                           ByVal colList As System.Data.DataColumnCollection, _
                                           ByRef success As Boolean) As Object
                Dim rVal As Object = Nothing
                Try
                    success = True
                    If colList.Contains(atNme) Then
                        If colList.Item(atNme).DataType Is GetType(String) Then
                            rVal = x.ValStr(atNme)
                            If rVal.Length = 0 Then
                                success = False
                                rVal = ""
                            End If
                        ElseIf colList.Item(atNme).DataType Is GetType(Date) Or _
                             colList.Item(atNme).DataType Is GetType(DateTime) Then
                            rVal = x.ValDate(atNme)
                        Else
                            rVal = x.ValNum(atNme)
                        End If
                    Else
                        rVal = x.ValStr(atNme)
                    End If
                    Return rVal
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return DBNull.Value
                End Try
            End Function
        End Class
    End Class
End Namespace
