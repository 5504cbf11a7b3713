Imports System.Drawing
Imports MindFusion.Diagramming
Imports MindFusion.Diagramming.WinForms
Imports SIPCitationTree

''' <summary>
''' The citation tree of member 11 (EP1120001B1, filed 2001) of the stand-in server's data: it cites
''' FR (1993), US (1996) and DE (1997) patents and is cited by US (2004), DE (2005) and CN (2006).
''' </summary>
<Collection("SipServer")>
Public Class CitationTreeTests
    Implements IClassFixture(Of UserAppDataFixture)

    Private ReadOnly tree As New CitationTree_Itf
    Private ReadOnly diag As Diagram

    Public Sub New(ByVal server As SipServerFixture)
        Assert.True(VelneZa.SimpleInterface.InitServer(""))
        Assert.True(VelneZa.User.Login.Login("demo", "demo", Nothing, Nothing))
        INavOptions.ExtendedInterface.Default.InitOptionsDB()
        INavOptions.SimpleInterface.Default.OptionNum("stndCitTreeLayt") = 2
        tree.setCitationTree(11)
        diag = View(CType(tree.getStatus(), System.Windows.Forms.Control)).Diagram
    End Sub

    Private Shared Function View(ByVal c As System.Windows.Forms.Control) As DiagramView
        If TypeOf c Is DiagramView Then Return c
        For Each child As System.Windows.Forms.Control In c.Controls
            Dim v As DiagramView = View(child)
            If v IsNot Nothing Then Return v
        Next
        Return Nothing
    End Function

    Private Shared Function Name(ByVal n As DiagramNode) As String
        Return n.Text.Replace("<b>", "").Replace("</b>", "").Split(ControlChars.Cr)(0)
    End Function

    <Fact>
    Public Sub CitingPatentsComeAfterTheRootAndCitedOnesBefore()
        Dim root As DiagramNode = diag.Nodes.Single(Function(n) Name(n) = "EP1120001B1")
        Dim citing = root.OutgoingLinks.Select(Function(l) l.Destination).ToList()
        Dim cited = root.IncomingLinks.Select(Function(l) l.Origin).ToList()
        Assert.Equal({"CN1900001A", "DE102005000111A1", "US7000001B2"}, citing.Select(AddressOf Name).OrderBy(Function(s) s))
        Assert.Equal({"DE19750000A1", "FR2700000A1", "US5800000A"}, cited.Select(AddressOf Name).OrderBy(Function(s) s))
        ' Lanes run by filing year: cited patents lie left of the root, citing ones right of it.
        Assert.All(citing, Sub(n) Assert.True(n.Bounds.Left > root.Bounds.Right))
        Assert.All(cited, Sub(n) Assert.True(n.Bounds.Right < root.Bounds.Left))
    End Sub

    ''' <summary>
    ''' As the window's filter button applies the dialog's choice: the listed countries are hidden.
    ''' </summary>
    <Fact>
    Public Sub CountryFilterHidesTheCitationsOfTheListedCountries()
        Dim builder As New TreeBuilder
        builder.CreateNewTab(11, CType(tree.getStatus(), frmShwTree))
        builder.useCCFilter = True
        builder.ccFilterLst = New List(Of String) From {"US"}
        Dim disabler As New NodeDisabler(builder)
        disabler.enableAllCountrys()
        disabler.disableByCountrys()
        builder.recreateDiagAfterFilters(diag)

        Dim names = diag.Nodes.Select(AddressOf Name).ToList()
        Assert.DoesNotContain(names, Function(s) s.StartsWith("US"))
        Assert.Contains("DE19750000A1", names)
        Assert.Contains("CN1900001A", names)
        Assert.Contains("EP1120001B1", names)
    End Sub

    ''' <summary>
    ''' A right click on a node opens its tree in a tab; once that tab is closed with its closer,
    ''' the next right click on the node opens the tree again.
    ''' </summary>
    <Fact>
    Public Sub ClosedTreeTabOpensAgainOnTheNextRightClick()
        Dim frm As frmShwTree = CType(tree.getStatus(), frmShwTree)
        Dim tabs As System.Windows.Forms.TabControl = frm.Controls.Find("TabCtrl", True).Single()
        Dim dv As DiagramView = View(frm)
        Dim mouse = Sub(c As System.Windows.Forms.Control, handler As String, x As Integer, y As Integer, b As System.Windows.Forms.MouseButtons)
                        GetType(System.Windows.Forms.Control).GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {New System.Windows.Forms.MouseEventArgs(b, 1, x, y, 0)})
                    End Sub
        Dim rightClick = Sub(node As String)
                             Dim r As RectangleF = dv.Diagram.Nodes.Single(Function(n) Name(n) = node).Bounds
                             Dim x As Integer = CInt((r.X + r.Width / 2 - dv.ScrollX) * dv.ZoomFactor / 100)
                             Dim y As Integer = CInt((r.Y + r.Height / 2 - dv.ScrollY) * dv.ZoomFactor / 100)
                             mouse(dv, "OnMouseDown", x, y, System.Windows.Forms.MouseButtons.Right)
                             mouse(dv, "OnMouseUp", x, y, System.Windows.Forms.MouseButtons.Right)
                         End Sub
        Dim tabOf31 = Function() tabs.TabPages.Cast(Of System.Windows.Forms.TabPage)().FirstOrDefault(Function(p) p.Name = "31")

        rightClick("US7000001B2")
        Assert.NotNull(tabOf31())
        Dim closer As Rectangle = tabs.GetTabRect(tabs.TabPages.IndexOf(tabOf31()))
        mouse(tabs, "OnMouseUp", closer.Right - 8, closer.Top + closer.Height \ 2, System.Windows.Forms.MouseButtons.Left)
        Assert.Null(tabOf31())

        rightClick("US7000001B2")
        Assert.NotNull(tabOf31())
    End Sub
End Class
