Imports IPCSelect

Public Class IPCListTests
    <Fact>
    Public Sub TreeLoadsFromCatalogueAndKeysFindClasses()
        ' Two levels below the root: the sections and their classes, nothing deeper.
        Dim tree As Dictionary(Of Integer, IPCItem) = IPCList.GetTree(100000, 2)
        Dim keys = tree.Values.Select(Function(i) i.GetKey(True)).OrderBy(Function(k) k).ToArray
        Assert.Equal({"", "A", "A01", "B", "C", "D", "E", "F", "G", "G06", "H", "H01", "Y", "Y02"}, keys)

        Dim ipc As New IPCSelect.Itf
        Dim itm As IPCItem = ipc.GetItemByKey("a01b 33/00")
        Assert.StartsWith("A01B 33/00 Tilling", itm.Text)
        Assert.Equal({"A01B", "A01", "A"}, IPCList.GetAllParents(itm.ParId).Values.Select(Function(i) i.GetKey(True)))
        Assert.Equal({"A01B 33/00", "A01B 33/02"}, ipc.GetItemsByKey("A01B 33", 10).Select(Function(i) i.GetKey(True)))
        Assert.Null(ipc.GetItemByKey("A01B 34/00"))
    End Sub

    ''' <summary>99999 is not in the catalogue, whose first record is 100000.</summary>
    <Fact>
    Public Sub IdRightAfterAnAbsentOneIsStillFound()
        Assert.Equal({100000, 100001}, IPCList.GetItemsById({99999, 100000, 100001}).Keys.ToArray())
    End Sub

    ''' <summary>The DEPATISnet link of a subclass or a class holds only the parts it has.</summary>
    <Fact>
    Public Sub LinkOfASubclassOrClassHoldsOnlyItsParts()
        Dim ipc As New IPCSelect.Itf
        Assert.Equal("http://depatisnet.dpma.de/ipc/ipc.do?s=A01B&l=EN#A01B", ipc.GetItemByKey("A01B").GetLink())
        Assert.Equal("http://depatisnet.dpma.de/ipc/ipc.do?s=A01&l=EN#A01", ipc.GetItemByKey("A01").GetLink())
    End Sub
End Class
