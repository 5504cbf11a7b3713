Imports MindFusion.Diagramming

''' <summary>
''' The family chart of a patent of the stand-in server's data: family 1 has the DE application as
''' priority of US, WO and JP; the WO application entered the EP phase (legal event WWE).
''' </summary>
<Collection("SipServer")>
Public Class FamilyChartTests
    Implements IClassFixture(Of UserAppDataFixture)

    Public Sub New(ByVal server As SipServerFixture)
        Assert.True(VelneZa.SimpleInterface.InitServer(""))
        Assert.True(VelneZa.User.Login.Login("demo", "demo", Nothing, Nothing))
        INavOptions.ExtendedInterface.Default.InitOptionsDB()
    End Sub

    ''' <summary>
    ''' Runs the UI thread until the condition holds (the chart is built on a worker thread that
    ''' reaches the form through Invoke).
    ''' </summary>
    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim until As Date = Now.AddSeconds(30)
        While Not condition() AndAlso Now < until
            System.Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Assert.True(condition())
    End Sub

    Private Shared Function Name(ByVal n As DiagramNode) As String
        Return n.Text.Split(" "c)(0)
    End Function

    <Fact>
    Public Sub ChartHasOneBoxPerMemberLinkedFromItsPriority()
        INavOptions.SimpleInterface.Default.OptionNum("stndFamChartLayt") = 3
        Dim chart As New SIPFamilyChart.FamilyChart_Itf(VelneZa.User.Login.ActiveUser)
        chart.ShowFamilyChart(101)
        Dim form As SIPFamilyChart.FormFamilyChart = SIPFamilyChart.FormFamilyChart.FormFamilyChartInstance
        Try
            WaitFor(Function() form.getFamDiagView().Visible)
            Dim diag As Diagram = form.getFamDiag()

            Dim boxes = diag.Nodes.Where(Function(n) Not CStr(n.Id).StartsWith("Legend")).Select(AddressOf Name)
            Assert.Equal({"DE10001234", "EP1120001", "JP2002123456", "US6500001", "WO0155555"}, boxes.OrderBy(Function(s) s))
            Dim shown = diag.Links.Where(Function(l) l.Visible).Select(Function(l) Name(l.Origin) & ">" & Name(l.Destination))
            Assert.Equal({"DE10001234>JP2002123456", "DE10001234>US6500001", "DE10001234>WO0155555", "WO0155555>EP1120001"}, shown.OrderBy(Function(s) s))
            ' The DE priority of the EP member runs through WO: an indirect link, hidden.
            Assert.Single(diag.Links, Function(l) Not l.Visible AndAlso Name(l.Origin) = "DE10001234" AndAlso Name(l.Destination) = "EP1120001")
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ChartShownAgainForAnotherPatentHoldsOnlyThatFamily()
        INavOptions.SimpleInterface.Default.OptionNum("stndFamChartLayt") = 3
        Dim chart As New SIPFamilyChart.FamilyChart_Itf(VelneZa.User.Login.ActiveUser)
        ' The second patent is asked for while the first family is still loading.
        chart.ShowFamilyChart(101)
        chart.ShowFamilyChart(200)
        Dim form As SIPFamilyChart.FormFamilyChart = SIPFamilyChart.FormFamilyChart.FormFamilyChartInstance
        Try
            Dim diag As Diagram = form.getFamDiag()
            WaitFor(Function() form.getFamDiagView().Visible AndAlso diag.Nodes.Any(Function(n) Name(n) = "DE19750000"))
            ' Time for a worker of the first build to add anything it still would.
            Dim until As Date = Now.AddSeconds(2)
            While Now < until
                System.Windows.Forms.Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While

            Dim boxes = diag.Nodes.Where(Function(n) Not CStr(n.Id).StartsWith("Legend")).Select(AddressOf Name)
            Assert.Equal({"DE19750000"}, boxes)
        Finally
            form.Close()
        End Try
    End Sub
End Class
