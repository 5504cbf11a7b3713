Imports Common.Data

Public Class DatabaseTests

    <Fact>
    Public Sub SqliteDatabaseIsCreatedWrittenAndReadThroughRecordSet()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "dbtest_" & Guid.NewGuid().ToString("N") & ".db")
        Try
            Dim db As New Database.Connector
            Assert.True(db.CreateDb(path))
            Assert.True(db.Execute("CREATE TABLE Options (nme TEXT, typ INTEGER, valT TEXT)"))
            Assert.True(db.Execute("INSERT INTO Options (nme, typ, valT) VALUES ('lang', 1, 'DE')"))
            Assert.True(db.TableExists("Options"))
            Assert.False(db.TableExists("Nothing"))
            db.Close()

            Dim db2 As New Database.Connector
            Assert.True(db2.Connect(path))
            Dim rs As Database.RecordSet = db2.GetRecordSet("SELECT nme, valT FROM Options WHERE typ = 1")
            Assert.True(rs.ReadNext())
            Assert.Equal("DE", rs.ValStr("valT"))
            Assert.False(rs.ReadNext())
            rs.Close()
            db2.Close()
        Finally
            IO.File.Delete(path)
        End Try
    End Sub
End Class
