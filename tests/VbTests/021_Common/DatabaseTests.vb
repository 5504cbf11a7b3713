Imports Common.Data

''' <summary>
''' Each test builds its own database file in the temp folder and deletes it in a Finally block, so
''' no state carries over between tests.
''' </summary>
Public Class DatabaseTests

    <Fact>
    Public Sub SqliteDatabaseIsCreatedWrittenAndReadThroughRecordSet()
        ' A GUID in "N" format is 32 hex digits without hyphens, so the file name is unique for
        ' each run and cannot collide with a file left behind by another test.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "dbtest_" & Guid.NewGuid().ToString("N") & ".db")
        Try
            Dim db As New Database.Connector
            Assert.True(db.CreateDb(path))
            Assert.True(db.Execute("CREATE TABLE Options (nme TEXT, typ INTEGER, valT TEXT)"))
            Assert.True(db.Execute("INSERT INTO Options (nme, typ, valT) VALUES ('lang', 1, 'DE')"))
            Assert.True(db.TableExists("Options"))
            Assert.False(db.TableExists("Nothing"))
            ' The writer is closed before a second Connector opens the same path, so the read
            ' below goes through a fresh Connect and not through the connection that wrote the
            ' row.
            db.Close()

            Dim db2 As New Database.Connector
            Assert.True(db2.Connect(path))
            Dim rs As Database.RecordSet = db2.GetRecordSet("SELECT nme, valT FROM Options WHERE typ = 1")
            Assert.True(rs.ReadNext())
            Assert.Equal("DE", rs.ValStr("valT"))
            ' Only one row matches typ = 1, so a second ReadNext must report the end of the set
            ' instead of returning the row again.
            Assert.False(rs.ReadNext())
            rs.Close()
            db2.Close()
        Finally
            IO.File.Delete(path)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a file with an empty two-column Options table and returns its path. The setup
    ''' connector has UseOpenedConnections turned off, unlike the default Connectors that the tests
    ''' then create on that path.
    ''' </summary>
    Private Shared Function NewOptionsDb() As String
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "dbtest_" & Guid.NewGuid().ToString("N") & ".db")
        Dim db As New Database.Connector With {.UseOpenedConnections = False}
        Assert.True(db.CreateDb(path))
        Assert.True(db.Execute("CREATE TABLE Options (nme TEXT, valT TEXT)"))
        db.Close()
        Return path
    End Function

    <Fact>
    Public Sub SharedConnectionServesItsSecondConnectorAfterTheFirstCloses()
        Dim path As String = NewOptionsDb()
        Try
            Dim first As New Database.Connector
            Assert.True(first.Connect(path))
            Dim second As New Database.Connector
            Assert.True(second.Connect(path))
            ' Closing the first connector is the point of the test: the second one, opened on the
            ' same path before the close, must still execute and read afterwards.
            first.Close()

            Assert.True(second.Execute("INSERT INTO Options (nme, valT) VALUES ('lang', 'DE')"))
            Dim rs As Database.RecordSet = second.GetRecordSet("SELECT valT FROM Options")
            Assert.True(rs.ReadNext())
            Assert.Equal("DE", rs.ValStr("valT"))
            rs.Close()
            second.Close()
        Finally
            IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub XmlTableIsWrittenToTheDatabaseFromItsFirstRow()
        Dim path As String = NewOptionsDb()
        Try
            Dim db As New Database.Connector
            Assert.True(db.Connect(path))
            ' WriteXmlToDb hands a failure's exception back through this ByRef argument; the test
            ' checks only the Boolean result.
            Dim ex As Exception = Nothing
            ' The element under SipRoot names the target table, and each Row's child elements give
            ' the column values of one record.
            Assert.True(db.WriteXmlToDb("<SipRoot SipVersion=""1""><Options TabVersion=""1""><Row><nme>lang</nme><valT>DE</valT></Row><Row><nme>dir</nme><valT>out</valT></Row></Options></SipRoot>", ex))

            Dim names As New List(Of String)
            ' Ordering by rowid gives insertion order, so {"lang", "dir"} shows that both rows
            ' were written in document order and that the first Row was not skipped.
            Dim rs As Database.RecordSet = db.GetRecordSet("SELECT nme FROM Options ORDER BY rowid")
            While rs.ReadNext()
                names.Add(rs.ValStr("nme"))
            End While
            rs.Close()
            db.Close()
            Assert.Equal({"lang", "dir"}, names.ToArray())
        Finally
            IO.File.Delete(path)
        End Try
    End Sub
End Class
