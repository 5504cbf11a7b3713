Imports Common.Data

''' <summary>
''' These tests write tables with XML.Manager and read them back, both from its own tag output and
''' from attribute-style server replies.
''' </summary>
Public Class XmlManagerTests

    <Fact>
    Public Sub RequestWrittenInTagDialectReadsBack()
        Dim req As New XML.Manager()
        ' AddField declares usrid and srchId. The setters below also write isNew and name, which
        ' were never declared.
        req.AddTable("info")
        req.AddField("usrid")
        req.AddField("srchId")
        req.AddNew()
        req.ValNum("usrid") = 42
        req.ValBool("isNew") = True
        ' "<" has to be escaped on writing and restored on reading.
        req.ValStr("name") = "a<b"

        Dim x As New XML.Manager(req.Source)
        Assert.True(x.IsValid)
        Assert.True(x.SetTable("info"))
        Assert.True(x.Next())
        Assert.Equal(42L, x.ValNum("usrid"))
        Assert.True(x.ValBool("isNew"))
        Assert.Equal("a<b", x.ValStr("name"))
        Assert.Equal("", x.ValStr("srchId"))
        ' srchId was declared but never set; it is still written as an element and reads back as
        ' "".
        Assert.Contains("<srchId", req.Source)
    End Sub

    <Fact>
    Public Sub ServerReplyWithAttributeRowsIsReadRowByRow()
        ' An eight-digit dte is a date only (20240131 is 31 Jan 2024, 00:00); fourteen digits add
        ' the time (20240201123000 is 1 Feb 2024, 12:30:00). An ok of 1 or 0 reads as True or
        ' False.
        Dim reply As String = "<SipRoot><rows><Row id=""1"" ok=""1"" dte=""20240131""/><Row id=""2"" ok=""0"" dte=""20240201123000""/></rows></SipRoot>"
        Dim x As New XML.Manager(reply)
        Dim ids As New List(Of Long)
        Assert.True(x.SetTable("rows"))
        While Not x.EOF
            ids.Add(x.ValNum("id"))
            If ids.Count = 1 Then
                Assert.True(x.ValBool("ok"))
                Assert.Equal(New Date(2024, 1, 31), x.ValDate("dte"))
            Else
                Assert.False(x.ValBool("ok"))
                Assert.Equal(New Date(2024, 2, 1, 12, 30, 0), x.ValDate("dte"))
            End If
            x.MoveNext()
        End While
        Assert.Equal({1L, 2L}, ids.ToArray())
        Assert.False(x.SetTable("missing"))
    End Sub

    <Fact>
    Public Sub EmptyTableIsAtEofAtOnce()
        ' A table element with no Row children gives EOF right after SetTable.
        Dim x As New XML.Manager("<SipRoot SipVersion=""1""><info TabVersion=""1""/></SipRoot>")
        Assert.True(x.SetTable("info"))
        Assert.True(x.EOF)
    End Sub

    <Fact>
    Public Sub NumericEntityBeyondTheBasicPlaneIsDecoded()
        ' The XML parser turns &amp; into &, which leaves "&#128512;" for the Manager to decode.
        ' 128512 is above U+FFFF, so the result is a surrogate pair of two chars.
        Dim x As New XML.Manager("<SipRoot><rows><Row nme=""smile &amp;#128512; here""/></rows></SipRoot>")
        Assert.True(x.SetTable("rows"))
        Assert.True(x.Next())
        Assert.Equal("smile " & Char.ConvertFromUtf32(128512) & " here", x.ValStr("nme"))
    End Sub
End Class
