''' <summary>
''' Provides a search block in which the user types comment text, and turns that text into either a
''' CommentSearch object or an XML search condition. CreateControls builds date and comment
''' checkboxes, day/month/year labels and a rich text box, but only the text box is registered
''' through AddControl, and OnLayoutPerformed keeps it stretched to the block's width. MakeGlobXML
''' writes the text and the whole-family flag under a "netcmt" break, and OpenGlobal restores the
''' text from a saved document. Toggling the date checkbox goes straight to SetDateCtrlsEnabled,
''' while the initial state is applied later from a worker thread that marshals back to the UI
''' thread.
''' </summary>
Public Class SBFamComment
    Inherits BaseSearchBlock


    Sub New()
        MyBase.New(False)

    End Sub

#Region " Controls "


    Private WithEvents ctrlFamCmt As CleanRichTextBox
    Private WithEvents chkDate As System.Windows.Forms.CheckBox
    Private WithEvents chkCmt As System.Windows.Forms.CheckBox
    Private lblDay As System.Windows.Forms.Label
    Private lblMonth As System.Windows.Forms.Label
    Private lblYear As System.Windows.Forms.Label
#End Region


    Public Overrides Sub InitBlock()
        MyBase.InitBlock()

        meTitleExpand = LngSelect.LocalisationDb.GetLng(2429)
        ' The collapsed title repeats the expanded one, so the header text stays the same when the
        ' block is folded.
        meTitleCollapsed = meTitleExpand
        Title = meTitleExpand

        meHelpLinkKey = "G_Lnk_Help_SBFamCmt"
    End Sub


    Protected Overrides Sub CreateControls()
        Me.chkDate = Me.MakeCtrl(New System.Windows.Forms.CheckBox, "chkDate", New System.Drawing.Size(95, 15), New System.Drawing.Point(7, 18), "Date")
        Me.chkCmt = Me.MakeCtrl(New System.Windows.Forms.CheckBox, "chkCmt", New System.Drawing.Size(95, 15), New System.Drawing.Point(7, 44), "Comment")
        Me.lblDay = Me.MakeCtrl(New System.Windows.Forms.Label, "lblDay", New System.Drawing.Size(30, 15), New System.Drawing.Point(105, 3), 1597)
        Me.lblMonth = Me.MakeCtrl(New System.Windows.Forms.Label, "lblMonth", New System.Drawing.Size(30, 15), New System.Drawing.Point(155, 3), 1598)
        Me.lblYear = Me.MakeCtrl(New System.Windows.Forms.Label, "lblYear", New System.Drawing.Size(70, 15), New System.Drawing.Point(205, 3), 1599)
        ' The box starts at x=155, so the left 155 px hold the checkboxes and labels;
        ' OnLayoutPerformed subtracts 162 to keep a 7 px right margin, e.g. a block 612 px wide
        ' gives the initial width of 450.
        Me.ctrlFamCmt = Me.MakeCtrl(New CleanRichTextBox, "ctrlFamCmt", New System.Drawing.Size(450, 100), New System.Drawing.Point(155, 4), 0)

        Me.chkCmt.Checked = True
        Me.chkDate.Checked = False
        ' The initial date state is not applied here but after a 50 ms pause on another thread,
        ' and only if the block's window handle exists by then.
        SetDateCtrlsEnabledDelayed(Me.chkDate.Checked)

    End Sub


    Protected Overrides Sub AddControls()

        Me.AddControl(Me.ctrlFamCmt)
    End Sub

    Protected Overrides Sub OnLayoutPerformed()
        MyBase.OnLayoutPerformed()

        If Not ctrlFamCmt Is Nothing Then
            ctrlFamCmt.Width = Me.Width - 162
        End If

    End Sub

    Private Sub chkCmt_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCmt.CheckedChanged
        Me.ctrlFamCmt.SetEnabledAdv(Me.chkCmt.Checked, System.Drawing.Color.DimGray)

    End Sub

    Private Sub chkDate_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDate.CheckedChanged
        SetDateCtrlsEnabled(Me.chkDate.Checked)
    End Sub


    Private Sub SetDateCtrlsEnabled(ByVal isEnabled As Boolean)

    End Sub

    Private Sub SetDateCtrlsEnabledDelayed(ByVal isEnabled As Boolean)
        Dim SetDateCtrlsEnabledDelayedThread As New System.Threading.Thread(AddressOf THREAD_SetDateCtrlsEnabledDelayed)
        SetDateCtrlsEnabledDelayedThread.Name = "SetDateCtrlsEnabledDelayed"
        SetDateCtrlsEnabledDelayedThread.Start(isEnabled)

    End Sub

    ''' <summary>
    ''' Runs off the UI thread; Invoke marshals the update onto the UI thread and waits for it, and
    ''' if no handle has been created the update is skipped.
    ''' </summary>
    Private Sub THREAD_SetDateCtrlsEnabledDelayed(ByVal isEnabled As Boolean)
        System.Threading.Thread.Sleep(50)

        If Me.IsHandleCreated = True Then
            Me.Invoke(New MethodInvoker(Sub() Me.SetDateCtrlsEnabled(isEnabled)))
        End If
    End Sub



    Protected Overrides Sub MakeGlobXML(ByVal prs As DownLoadCommon.Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
        ' The break holds a single equality column with value 0; the text and whole-family flag
        ' travel as extra attributes on it, and makeShort has no effect here.
        prs.xmlSrch.AddBrk(pos, "netcmt")
        prs.xmlSrch.AddCol("netcmt", 0, xmlSearch.compareType.xsEqual)
        prs.xmlSrch.AddMoreAttribute("wholefam", Me.IncludeWholeFamNum.ToString)
        prs.xmlSrch.AddMoreAttribute("txt", Me.ctrlFamCmt.Text)

    End Sub
    Public Overrides Function GetSearch() As SearchBase
        Dim lSearch As New CommentSearch()

        lSearch.Text = ctrlFamCmt.Text
        lSearch.FullFamily = Me.IncludeWholeFam

        Return lSearch
    End Function
    Protected Overrides Sub OpenGlobal(ByVal xDoc As System.Xml.XmlDocument, ByVal isSearchTest As Boolean)
        Try

            Dim xNde As System.Xml.XmlNode
            ' Only the "txt" attribute of the first child of the document's first node is read
            ' back; a missing node or attribute raises an exception that is reported, leaving the
            ' text unchanged.
            xNde = xDoc.FirstChild.FirstChild

            Me.ctrlFamCmt.Text = xNde.Attributes("txt").Value.ToString

        Catch ex As System.Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try

    End Sub

    Public Overrides Sub SetFocus()
        Me.ctrlFamCmt.Focus()

    End Sub

    Protected Overrides Sub CheckIsValid()

    End Sub


    Public Overrides Function CheckIsEmpty() As Boolean
        ' The block never reports itself as empty, even when the text box is blank.
        Return False
    End Function

    Public Overrides Sub ClearBlock()
        Me.ctrlFamCmt.Text = ""
    End Sub

End Class
