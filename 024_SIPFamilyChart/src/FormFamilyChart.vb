' Shows a family chart in a MindFusion diagram view and gives it a toolbar for zooming, fitting,
' locking the view, showing or hiding the legend and connection links, JPEG export and printing.
' Chart content does not come from this form: a listener builds it through getFamDiag and answers
' the PatChange, Refreseh and Rebuild events, which this form only raises. The listener calls
' disableAll while the chart is not ready and enableAll once it is. The form keeps a shared
' reference to its latest instance, and the locked flag links the view behaviour to the lock
' button's icons.
Imports MindFusion.Diagramming
Imports MindFusion.Diagramming.WinForms
Imports MindFusion.Diagramming.Layout
Imports MindFusion.Drawing
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports LngSelect.LocalisationDb


Public Class FormFamilyChart
    ''' <summary>
    ''' Raised when a node is double-clicked, carrying that node's Id converted with CStr; the form
    ''' itself does nothing else with the click.
    ''' </summary>
    Public Event PatChange(ByVal docId As String)
    Public Event Refreseh()
    Public Event Rebuild(ByVal style As Short)

    ''' <summary>
    ''' True keeps the view in ScrollingZooming behaviour; it also decides which lock icon
    ''' disableAll and enableAll pick, so toggling the lock must keep this flag in step.
    ''' </summary>
    Dim locked As Boolean = True

    Private Shared _instance As FormFamilyChart

    ''' <summary>
    ''' The chart window last opened, while it is not closed; Nothing before the first chart. The
    ''' main window hides and shows it with its own.
    ''' </summary>
    Public Shared ReadOnly Property FormFamilyChartInstance As FormFamilyChart
        Get
            ' A disposed form is reported as Nothing, so callers can test for Nothing instead of
            ' touching a closed window.
            If _instance Is Nothing OrElse _instance.IsDisposed Then Return Nothing
            Return _instance
        End Get
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Each new form overwrites the shared reference, so only the most recently created chart
        ' is reachable through the property.
        _instance = Me

        ' Add any initialization after the InitializeComponent() call.
        Dim ae As New MindFusion.Diagramming.AeroEffect
        ae.Opacity = 0.9
        ae.ShadeColor = Color.WhiteSmoke
        famDiag.EnableEmbossEffects = True
        famDiag.NodesExpandable = False
        famDiag.NodeEffects.Add(New GlassEffect)
        famDiag.NodeEffects.Add(ae)
        famDiag.NodeEffects.Add(New SmoothShadowEffect)
        Me.Text = GetLng(1952) 'Familienanzeige
        sipBtnLck.ButtonText = GetLng(1944) 'Ansicht sperren
    End Sub

    Private Sub frmShwDiag_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        ' Only Ctrl plus wheel zooms; a positive delta zooms in, and zero or a negative delta
        ' zooms out.
        If My.Computer.Keyboard.CtrlKeyDown Then
            If e.Delta > 0 Then
                famDiagView.ZoomIn()
            Else
                famDiagView.ZoomOut()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The loading circle is a WPF control in an ElementHost. Where WPF cannot load (Mono), an empty
    ''' control stands in its place and the label alone shows the loading.
    ''' </summary>
    Private Function NewLoadingHost() As Control
        ' Any exception while creating the host falls back to an empty plain Control, so the
        ' caller always gets a control.
        Try
            Return NewElementHost()
        Catch ex As Exception
            Return New Control()
        End Try
    End Function

    ''' <summary>
    ''' Keeping the ElementHost and WPF types in their own non-inlined method means a failure to
    ''' load them is thrown when this method is compiled, which happens inside the Try of
    ''' NewLoadingHost.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Function NewElementHost() As Control
        Return New System.Windows.Forms.Integration.ElementHost() With {.Child = New WPFCommon.LoadingCircle()}
    End Function

    Public Function getFamDiag() As Diagram
        Return famDiag
    End Function

    Public Function getFamDiagView() As DiagramView
        Return famDiagView
    End Function

    Private Sub frmShwDiag_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The help button is styled here, at Load, rather than in the constructor.
        btnHelp.Text = "?"
        btnHelp.Font = New System.Drawing.Font(btnHelp.Font, FontStyle.Bold)
        btnHelp.ForeColor = Color.Blue
        btnHelp.ToolTip = LngSelect.LocalisationDb.GetLng(2511) 'HELP
        btnHelp.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal

    End Sub
    Private Sub sipBtnLck_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sipBtnLck.Click
        ' Unlocking switches to Design behaviour so the chart can be edited; locking returns to
        ' ScrollingZooming, and the button's image and localised text follow.
        If (locked) Then
            locked = False
            famDiagView.Behavior = MindFusion.Diagramming.Behavior.Design
            sipBtnLck.Image = My.Resources.unlocked
            sipBtnLck.Text = LngSelect.LocalisationDb.GetLng(1948) ' ansicht entsperren
        Else
            locked = True
            famDiagView.Behavior = MindFusion.Diagramming.Behavior.ScrollingZooming
            sipBtnLck.Image = My.Resources.locked
            sipBtnLck.Text = LngSelect.LocalisationDb.GetLng(1944) ' ansicht sperren
        End If
    End Sub

    Private Sub sipBtnZoomIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sipBtnZoomIn.Click
        famDiagView.ZoomIn()

    End Sub

    Private Sub sipBtnZoomOut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sipBtnZoomOut.Click
        famDiagView.ZoomOut()
    End Sub

    Private Sub sipBtnCentre_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sipBtnCentre.Click
        famDiagView.ZoomToFit()
        famDiagView.ZoomToFit()
    End Sub

    Private Sub sipBtnExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sipBtnExport.Click
        Try
            saveFile.FileName = "FamilyChart"
            saveFile.Filter = "JPEG Files (*.jpg)|*.jpg"
            If saveFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim fileName As String = saveFile.FileName
                ' The image covers the whole diagram, not just the visible part, and is disposed
                ' once it is saved.
                Using img As Bitmap = famDiag.CreateImage()
                    img.Save(fileName, Imaging.ImageFormat.Jpeg)
                End Using
            End If
        Catch ex As Exception When TypeOf ex Is OutOfMemoryException OrElse TypeOf ex Is ArgumentException
            MsgBox("The Family chart is too big to be exported!")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub sipShwLegendChk_CheckedChanged(ByVal sender As Object, ByVal newCheckState As Boolean, ByRef cancel As Boolean) Handles sipShwLegendChk.CheckedChanged
        ' After the legend is shown or hidden the view is refit, so the changed diagram extent
        ' fits the window.
        Dim DiagBuilder As New DiagramBuilder
        If newCheckState Then
            DiagBuilder.ShowHideLegend(famDiag, True)
        Else
            DiagBuilder.ShowHideLegend(famDiag, False)
        End If

        famDiagView.ZoomToFit()
        famDiagView.ZoomToFit()
    End Sub

    Private Sub sipBtnCreateNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sipBtnCreateNew.Click
        ' The style is read after the dialog closes and Rebuild is raised whatever result the
        ' dialog returned.
        Using frm As FormChartStyle = New FormChartStyle
            Dim Fam As New DiagramBuilder
            frm.ShowDialog()
            Dim style As Short = frm.getDiagStyle
            RaiseEvent Rebuild(style)
        End Using
    End Sub

    Private Sub chkShowLinks_CheckedChanged(ByVal sender As Object, ByVal newCheckState As Boolean, ByRef cancel As Boolean) Handles chkShowLinks.CheckedChanged
        ' When links are turned on, the arrow style is reset before the connections are shown;
        ' turning them off only hides them.
        Dim Fam As New FlowChartManager(Me)
        If newCheckState Then
            Dim fcm As New DiagramBuilder
            fcm.resetArrowStyle(2, famDiag)
            Fam.ShowConnections(2)
        Else
            Fam.HideConnections(2)
        End If
    End Sub

    Private Sub famDiag_NodeDoubleClicked(sender As Object, e As NodeEventArgs) Handles famDiag.NodeDoubleClicked
        RaiseEvent PatChange(CStr(e.Node.Id))
    End Sub

    ''' <summary>
    ''' Clears the diagram, greys the icons, disables every toolbar control and the view, and hides
    ''' the loading label and host.
    ''' </summary>
    Public Sub disableAll()

        If (locked) Then
            sipBtnLck.Image = My.Resources.lockedGray
        Else
            sipBtnLck.Image = My.Resources.unlockedGray
        End If
        sipBtnZoomIn.Image = My.Resources.ZoomPlusGray
        sipBtnZoomOut.Image = My.Resources.ZoomMinusGray
        sipBtnExport.Image = My.Resources.File_ExportGray
        sipBtnCentre.Image = My.Resources.FitGray
        famDiag.ClearAll()

        sipBtnCreateNew.Enabled = False
        sipBtnCentre.Enabled = False
        sipBtnExport.Enabled = False
        sipBtnLck.Enabled = False
        sipBtnZoomIn.Enabled = False
        sipBtnZoomOut.Enabled = False
        chkShowLinks.Enabled = False
        sipShwLegendChk.Enabled = False
        famDiagView.Enabled = False
        lblLoading.Visible = False
        hostLoading.Visible = False
    End Sub
    ''' <summary>
    ''' Re-enables the controls and restores the coloured icons, choosing the lock icon from the
    ''' current locked state; it neither refills the diagram nor shows the loading indicators.
    ''' </summary>
    Public Sub enableAll()
        sipBtnCreateNew.Enabled = True
        sipBtnCentre.Enabled = True
        sipBtnExport.Enabled = True
        sipBtnLck.Enabled = True
        sipBtnZoomIn.Enabled = True
        sipBtnZoomOut.Enabled = True
        chkShowLinks.Enabled = True
        sipShwLegendChk.Enabled = True
        famDiagView.Enabled = True

        If (locked) Then
            sipBtnLck.Image = My.Resources.locked
        Else
            sipBtnLck.Image = My.Resources.unlocked
        End If
        sipBtnZoomIn.Image = My.Resources.ZoomPlus
        sipBtnZoomOut.Image = My.Resources.ZoomMinus
        sipBtnExport.Image = My.Resources.File_Export
        sipBtnCentre.Image = My.Resources.Fit
        Refresh()
    End Sub
    Private Sub sipBtnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sipBtnRefresh.Click
        RaiseEvent Refreseh()
    End Sub
    ''' <summary>
    ''' The form size is captured when a resize starts so ResizeEnd can tell whether the window
    ''' grew.
    ''' </summary>
    Private widthBeforeResize As Integer
    Private heightBeforeResize As Integer
    Private Sub frmShwDiag_ResizeBegin(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeBegin
        widthBeforeResize = Me.Width
        heightBeforeResize = Me.Height
    End Sub

    Private Sub frmShwDiag_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        ' Refits only when neither dimension shrank: for example 800x600 to 900x600 refits, while
        ' 800x600 to 900x500 leaves the zoom as it was.
        If (Me.Width >= widthBeforeResize And Me.Height >= heightBeforeResize) Then
            famDiagView.ZoomToFit()

        End If
    End Sub

    Private Sub sipBtnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sipBtnPrint.Click
        Dim PrintDlg As New PrintDialog
        ' Printing is landscape; Print raises PrintPage, which draws the whole chart on a single
        ' page.
        PrintDocument1.DefaultPageSettings.Landscape = True
        PrintDocument1.DocumentName = "FamilyChart"
        PrintDlg.Document = PrintDocument1
        If (PrintDlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            PrintDocument1.Print()
        End If
        PrintDlg.Dispose()
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Const Padding As Integer = 50

        Dim g1 As Graphics = e.Graphics
        Dim bmp As Bitmap = famDiag.CreateImage()

        Dim iWidth As Int32 = 0
        Dim iHeight As Int32 = 0
        Dim wRatio As Double = 0
        Dim hRatio As Double = 0
        Dim ScaleFactor As Double = 0

        iWidth = 0
        iHeight = 0
        wRatio = 0
        hRatio = 0
        ScaleFactor = 0

        ' The width cap is the printable width plus 200 and the height cap is the printable height
        ' minus 450, each in page units; a smaller bitmap dimension is kept as it is.
        If (bmp.Width > e.PageSettings.PrintableArea.Width + 200) Then
            iWidth = e.PageSettings.PrintableArea.Width + 200
        Else
            iWidth = bmp.Width
        End If
        If (bmp.Height > e.PageSettings.PrintableArea.Height - 450) Then
            iHeight = e.PageSettings.PrintableArea.Height - 450
        Else
            iHeight = bmp.Height
        End If

        ' The names are swapped: wRatio holds the height ratio and hRatio holds the width ratio; a
        ' ratio stays 0 when its dimension fits.
        If iHeight < bmp.Height Then
            wRatio = bmp.Height / iHeight
        End If

        If iWidth < bmp.Width Then
            hRatio = bmp.Width / iWidth
        End If

        ' The larger ratio wins so that both dimensions fit while the aspect ratio is kept. With a
        ' printable area of 1100x850 and a 2600x600 bitmap, the caps are 1300 and 400, the ratios
        ' are 1.5 and 2, and the scale of 2 gives 1300x300.
        If wRatio > 0 Or hRatio > 0 Then
            If (wRatio > hRatio) Then
                ScaleFactor = wRatio
            Else
                ScaleFactor = hRatio
            End If
        End If

        ' A ScaleFactor of 0 means nothing was over its cap, and the bitmap is drawn at its own
        ' size.
        If ScaleFactor > 0 Then
            iWidth = bmp.Width / ScaleFactor
            iHeight = bmp.Height / ScaleFactor
        End If

        ' The image is drawn 50 units from the top-left corner of the page.
        g1.DrawImage(bmp, Padding, Padding, iWidth, iHeight)
        bmp.Dispose()

        ' Output is always one page, even when the chart had to be shrunk.
        e.HasMorePages = False
    End Sub
End Class
