' Builds a start page that shows one of two layouts, chosen once at construction from the active
' user's process-service flag: a hosted WPF dashboard, or a WinForms page with a title, a
' subtitle, a list of action links, a tip panel with an image, and a "don't show again" checkbox.
' Link clicks open the search dialog, the public segments view or a help topic. Show refreshes the
' dashboard model when present, makes sure a window handle exists, re-centres the content and
' becomes visible. Hide marshals through Invoke and raises HideDone. The WinForms layout relies on
' docking order, so controls are added bottom-up.
Imports VelneZa.HelpLink
Imports Common.UserNotification
Imports Common.AppSettings
Imports Common.LngManager
Imports INavOptions.InavUserIni
Imports System.Windows.Forms.Integration
Imports SIPStartPage.DashBoard
Imports VelneZa

''' <summary>
''' A Panel whose whole control tree is built in the constructor. Whether it holds the dashboard or
''' the classic layout cannot change later without rebuilding the page.
''' </summary>
Public Class DownloadAreaStartPage
    Inherits Panel

    'begin startpage
    'local vars

    'containing control  for all other gui controls
    Private pnlMainContent As System.Windows.Forms.Panel

    'page title
    Private lblTopTitle As Label

    'subtitle
    Private WithEvents lblTopText As Label

    'hint that you can press ctrl+F in result area
    Private WithEvents lblTipp As Common.Controls.SipFlatTextBox

    'helper to keep these to strange properties
    Private tmpLbl As Label = New Label()

    'container for texts and links
    Private tblContent As TableLayoutPanel

    'container for text links
    Private pnlContentLeft As Panel

    'container for tipp of the day
    Private pnlContentRight As Panel

    'result oriented links
    Private WithEvents lnkSearch As SipStartPageLink

    'intercompany links
    Private WithEvents lnkNetworkSearch As SipStartPageLink

    'links to public segments
    Private WithEvents lnkPublicSegments As SipStartPageLink

    'general help link
    Private WithEvents lnkHelp As SipStartPageLink

    'checkbox which prevents startpage of being displayed
    Private WithEvents chkDontShow As CheckBox

#Region "event"
    ''' <summary>
    ''' Raised from HideMe after Visible has been set to False, on the thread that owns the handle.
    ''' </summary>
    Public Event HideDone()
#End Region


#Region "local vars"

    'tipp of the day image
    Private imgTipp As Image

    'tells if gui is ready for manipulation
    Private guiReady As Boolean = False
#End Region
#Region "public methods"
    'constructor
    Public Sub New(inImageList As ImageList)
        InitGUI()

    End Sub

    ' setter for visibility
    Public Shadows Sub Show()

        Try

            ' Checks the same flag InitGUI used, so _wpfHost should hold the DashBoard whose
            ' DataContext was set to a DashBoardViewModel there.
            If VelneZa.User.Login.ActiveUser.IsProcessServiceActive Then

                Dim model As DashBoardViewModel = CType(CType(_wpfHost.Child, DashBoard).DataContext, DashBoardViewModel)
                model.Refresh()
            End If

            ' A handle must exist before the page can be shown, and Hide needs one so it can
            ' Invoke.
            DoCreateHandle()
            PerformResize()
            Visible = True

        Catch ex As Exception

            ' Failures are reported in a message box and swallowed, so callers never see an
            ' exception from Show.
            MsgBox("Error in method StartPage.Show: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub DoCreateHandle()
        Try
            If Not Me.IsHandleCreated Then
                CreateHandle()
            End If
        Catch ex As Exception
            MsgBox("Error in method StartPage.DoCreateHandle: " & ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ' setter for visibility
    Public Overloads Sub Hide()
        Try
            If Visible Then
                If Not Me.IsHandleCreated Then
                    DoCreateHandle()
                End If
                ' Invoke runs HideMe synchronously on the thread that owns the handle. Hide may
                ' therefore be called from another thread, and HideDone has been raised by the
                ' time Hide returns.
                Me.Invoke(New Windows.Forms.MethodInvoker(Sub() HideMe(False)))
            End If
        Catch ex As Exception

            MsgBox("Error in method StartPage.Hide: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub HideMe(ByVal isVisible As Boolean)
        Visible = isVisible
        RaiseEvent HideDone()
    End Sub
#End Region
#Region "event handler"
    ' redirect to help mapper if help key is pressed 
    Private Sub me_helprequested(ByVal sender As Object, ByVal args As System.EventArgs) Handles Me.HelpRequested
        Try

            ' This key already ends with the underscore that the other help handlers append.
            VelneZa.HelpLink.OpenHelp("G_Lnk_Help_Search4ip_")
        Catch ex As Exception

            MsgBox("Error in handler StartPage.HelpRequested: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ' init new search form
    Private Sub lnkResearch_LinkClicked(ByVal sender As SipStartPageLink) Handles lnkSearch.LinkClicked, lnkNetworkSearch.LinkClicked
        Dim internal As Boolean

        ' One handler serves both search links. internal is True only when the event comes from
        ' lnkNetworkSearch and False for lnkSearch.
        internal = (sender Is lnkNetworkSearch)

        MeGlob.Glob1.Search.OpenSearchDialog(False, Nothing, internal)
    End Sub

    ' init new segmnt form
    Private Sub lnkSegment_LinkClicked(ByVal sender As SipStartPageLink) Handles lnkPublicSegments.LinkClicked
        MeGlob.Glob1.FormOverView.ShowPublicSegments(0, 0)

    End Sub


    'redirect to help mapper if user clicks on help link of lblTipp
    Private Sub lblTipp_SipLinkClicked(l As Common.Controls.Link) Handles lblTipp.SipLinkClicked
        Try
            ' Appends an underscore to the link key, so a key "G_Lnk_Help_Search" opens the topic
            ' "G_Lnk_Help_Search_".
            Dim url As String = l.Key & "_"

            VelneZa.HelpLink.OpenHelp(url)
        Catch ex As Exception
            MsgBox("Error in handler lblTipp.SipLinkClicked: " & ex.Message, MsgBoxStyle.Critical)

        End Try
    End Sub

    'redirect to help mapper if user clicks on help link
    Private Sub HelpLink_HelpClicked(sender As SipStartPageLink) Handles lnkSearch.HelpClicked,
        lnkNetworkSearch.HelpClicked, lnkPublicSegments.HelpClicked
        ' Each link's LinkKey is fixed in CreateLinks. lnkPublicSegments, for example, opens
        ' "G_Lnk_Help_Segments_".
        Dim url As String = sender.LinkKey & "_"
        VelneZa.HelpLink.OpenHelp(url)
    End Sub


    'redirect to help mapper if user clicks on help link
    Private Sub Link_LinkClicked(sender As SipStartPageLink) Handles lnkHelp.LinkClicked
        ' The main help link opens "G_Lnk_Help_OnlineHelp_" as its link action instead of through
        ' a separate help icon.
        Dim url As String = sender.LinkKey & "_"
        VelneZa.HelpLink.OpenHelp(url)
    End Sub


#End Region
#Region "private methods"

    'start default browser with given url
    Private Sub NavigateURL(ByVal inUrl As String)
        Try
            ' Process.Start hands the string to the shell, which opens a URL in the default
            ' browser.
            System.Diagnostics.Process.Start(inUrl)

        Catch ex As Exception

            MsgBox("Error in method StartPage.NavigateURL: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    'resize pnlMainContent if form is resized
    Private Sub DownloadAreaStartPage_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        PerformResize()
    End Sub

    'resize pnlMainContent if form is resized
    Private Sub PerformResize()
        Dim newLeft As Integer
        ' In dashboard mode pnlMainContent is never created, so resizing does nothing and the
        ' ElementHost fills the page through its own docking.
        If pnlMainContent IsNot Nothing Then
            ' Centres the content horizontally. A page 1000 wide with a 600-wide panel gives 500 -
            ' 300 = 200.
            newLeft = Convert.ToInt32(Width / 2 - pnlMainContent.Width / 2)
            ' When the content is wider than the page, newLeft is zero or negative and the
            ' previous Left is kept, so the panel is never pushed off the left edge.
            If newLeft > 0 Then
                pnlMainContent.Left = newLeft
            End If

            ' The content panel always spans the full page height so its Bottom-docked checkbox
            ' sits at the page bottom.
            pnlMainContent.Height = Height
        End If
    End Sub

    'set user ini option if user hides the greeting page
    Private Sub chkDontShow_CheckedChanged(sender As Object, e As EventArgs) Handles chkDontShow.CheckedChanged
        ' InitDontShowCheckBox sets Checked while guiReady is still False. The guard keeps that
        ' initial assignment from being written back to the user ini.
        If guiReady Then
            ' The checkbox is the inverse of the stored option: ticking it stores ShowStartPage =
            ' False.
            INavOptions.InavUserIni.Instance.ShowStartPage = Not chkDontShow.Checked
        End If

    End Sub


#End Region

    Public Sub Translate()
        lblTopTitle.Text = LngSelect.My.Resources.strings.fastAccessToWeldaBexPortable
        lblTopText.Text = LngSelect.My.Resources.strings.selectWhatYouWantToDo
        lnkNetworkSearch.Text = LngSelect.My.Resources.strings.searchInOwnStock
        lnkSearch.Text = LngSelect.My.Resources.strings.searchInSearch4ipDatabase
        lnkPublicSegments.Text = LngSelect.My.Resources.strings.folderSegments
        lnkHelp.Text = LngSelect.My.Resources.strings.onlineHelp

        lblTipp.ParseTextWithLinks(LngSelect.My.Resources.strings.hintUseSynonymHighlighting)
        chkDontShow.Text = LngSelect.My.Resources.strings.dontDisplayThisPageAgain
        tmpLbl.Text = LngSelect.My.Resources.strings.thisSiteCanBeOpenedInTheMenuBar
        'adjust width of layout
        Dim s As SizeF
        ' Re-measures the title because translated text changes its width.
        Using g As System.Drawing.Graphics = CreateGraphics()
            s = g.MeasureString(lblTopTitle.Text, lblTopTitle.Font)
        End Using
        ' Content width is the title width plus 5 %. A title measured at 400 px gives a 420 px
        ' panel.
        pnlMainContent.Width = CInt(1.05 * s.Width)
    End Sub
#Region "contruction of gui"
    ''' <summary>
    ''' Assigned only in the dashboard branch of InitGUI and Nothing otherwise.
    ''' </summary>
    Private _wpfHost As Integration.ElementHost

    'construction of gui 
    Private Sub InitGUI()


        ' Stays False until every control exists, so event handlers fired during construction can
        ' tell they are not user actions.
        guiReady = False
        If VelneZa.User.Login.ActiveUser.IsProcessServiceActive Then
            _wpfHost = New Integration.ElementHost()
            _wpfHost.Dock = DockStyle.Fill
            Dim ctlDashBoard = New DashBoard() With {.DataContext = New DashBoardViewModel()}
            _wpfHost.Child = ctlDashBoard
            ' The dashboard fills the whole page and replaces the classic layout entirely.
            Controls.Add(_wpfHost)
        Else
            imgTipp = My.Resources.TippImage_Question
            BackColor = Color.White
            ' The main panel must exist first because every later Init step adds to it.
            InitMainPanel()
            ' A Top-docked control added later sits above earlier ones. So the calls run from the
            ' bottom of the page up, ending with the title at the very top.
            InitDontShowCheckBox()
            AddSpacePanel(30)
            InitContentTable()
            AddSpacePanel(25)
            InitTopText()
            AddSpacePanel(30)
            InitTopTitle()
            AddSpacePanel(25)
        End If
        guiReady = True
    End Sub

    'creates empty panel as container for all other ctrls
    Private Sub InitMainPanel()
        pnlMainContent = New Panel()
        pnlMainContent.Top = 0

        ' This width is provisional. InitTopTitle later replaces it with the measured title width.
        pnlMainContent.Width = CInt(0.8 * Width)
        Controls.Add(pnlMainContent)
    End Sub

    'creates label as page title
    Private Sub InitTopTitle()
        Dim s As SizeF

        lblTopTitle = New Label()
        lblTopTitle.Text = LngSelect.My.Resources.strings.fastAccessToWeldaBexPortable
        lblTopTitle.Font = New Font("Verdana", 18, FontStyle.Bold)
        ' Only the height of 40 matters, because Dock Top stretches the label to the panel width.
        lblTopTitle.Size = New Size(50, 40)
        lblTopTitle.Dock = DockStyle.Top
        lblTopTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'adjust width of layout
        Using g As System.Drawing.Graphics = CreateGraphics()
            s = g.MeasureString(lblTopTitle.Text, lblTopTitle.Font)
        End Using
        ' Same sizing rule as Translate: the title text decides the width of the whole content
        ' column.
        pnlMainContent.Width = CInt(1.05 * s.Width)
        pnlMainContent.Controls.Add(lblTopTitle)
    End Sub

    'creates label as page subtitle
    Private Sub InitTopText()
        lblTopText = New Label()
        lblTopText.Font = New Font("Verdana", 11, FontStyle.Regular)
        lblTopText.Size = New Size(100, 100)
        lblTopText.Dock = DockStyle.Top
        lblTopText.BackColor = Color.White
        lblTopText.Cursor = Cursors.Arrow
        lblTopText.ContextMenuStrip = Nothing


        lblTopText.Text = LngSelect.My.Resources.strings.selectWhatYouWantToDo


        pnlMainContent.Controls.Add(lblTopText)

    End Sub

    'creates table panel for  texts and links
    Private Sub InitContentTable()

        tblContent = New TableLayoutPanel()
        tblContent.Name = "tblContent"

        ' With Dock Top the width follows the parent, while the height stays 1000 and gives the
        ' two columns their vertical room.
        tblContent.Size = New Size(1000, 1000)
        tblContent.Dock = DockStyle.Top
        tblContent.ColumnCount = 2
        tblContent.RowCount = 1
        ' Two equal columns: the links on the left and the tip on the right.
        tblContent.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
        tblContent.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
        tblContent.RowStyles.Add(New RowStyle(SizeType.Percent, 50))
        pnlMainContent.Controls.Add(tblContent)
        InitLeftPanel()
        InitRightPanel()
    End Sub

    'creates panel for links
    Private Sub InitLeftPanel()
        pnlContentLeft = New Panel()
        pnlContentLeft.Size = New Size(1000, 1000)
        pnlContentLeft.BackColor = Color.Transparent
        pnlContentLeft.Dock = DockStyle.Fill
        pnlContentLeft.AutoSize = True
        ' The links must be added before the panel goes into the table, because AddLinks fills
        ' pnlContentLeft.
        AddLinks()
        tblContent.Controls.Add(pnlContentLeft, 0, 0)
    End Sub

    'creates panel for tipp of the day
    Private Sub InitRightPanel()
        pnlContentRight = New Panel()
        pnlContentLeft.Size = New Size(1000, 1000)
        pnlContentRight.BackColor = Color.Transparent
        pnlContentRight.Dock = DockStyle.Fill
        Dim pnlIndent As Panel
        Dim pnlImg As Panel


        pnlIndent = New Panel()
        pnlImg = New Panel()
        pnlImg.Dock = DockStyle.Fill
        pnlIndent.Dock = DockStyle.Left
        pnlIndent.Width = 30


        pnlContentRight.Controls.Add(pnlImg)
        ' Added after pnlImg, the indent docks first and takes 30 px on the left. The Fill panel
        ' gets the remaining space.
        pnlContentRight.Controls.Add(pnlIndent)

        InitTippImage(pnlImg)
        tblContent.Controls.Add(pnlContentRight, 1, 0)

    End Sub
    'creates panel which contains tipp text and image
    Private Sub InitTippImage(cont As Panel)
        Dim img As PictureBox
        Dim pnl As Panel
        img = New PictureBox()
        pnl = New Panel()
        pnl.Size = New Size(150, 110)
        pnl.Dock = DockStyle.Top
        img.Dock = DockStyle.Left
        img.Size = New Size(150, 110)
        ' Zoom keeps the image's aspect ratio inside 150 x 110.
        img.SizeMode = PictureBoxSizeMode.Zoom

        img.Image = imgTipp

        lblTipp = New Common.Controls.SipFlatTextBox()
        lblTipp.ScrollEnabled = False
        lblTipp.Size = New Size(50, 80)
        lblTipp.Font = New Font("Verdana", 11, FontStyle.Regular)
        lblTipp.Dock = DockStyle.Top
        lblTipp.BorderColor = Color.White
        lblTipp.BackColor = Color.White
        lblTipp.Cursor = Cursors.Arrow
        lblTipp.ContextMenuStrip = Nothing
        ' ParseTextWithLinks turns marked parts of the resource text into links that raise
        ' SipLinkClicked, handled by lblTipp_SipLinkClicked.
        lblTipp.ParseTextWithLinks(LngSelect.My.Resources.strings.hintUseSynonymHighlighting)

        pnl.Controls.Add(img)
        cont.Controls.Add(lblTipp)
        cont.Controls.Add(GetSpacePanel(30))
        ' Added last, the image panel docks at the top, with a 30 px gap and then the tip text
        ' below it.
        cont.Controls.Add(pnl)

    End Sub
#Region "menu links"


    Private Sub AddLinks()


        Dim added As Control()
        added = CreateLinks()

        ' Walks the array backwards so ret(0) ends up on top. Each spacer is added after its link
        ' and so lies just above it. Top to bottom the result is spacer, ret(0), spacer, ret(1),
        ' and so on.
        For i As Integer = added.Length - 1 To 0 Step -1
            pnlContentLeft.Controls.Add(added(i))
            pnlContentLeft.Controls.Add(GetSpacePanel(10))
        Next

    End Sub
    'creates panel for links
    Private Function CreateLinks() As Control()
        Dim ret As Control()

        ' All four links are always created, even when lnkSearch is not shown, so Translate and
        ' the Handles clauses always have an object to use.
        lnkNetworkSearch = New SipStartPageLink(LngSelect.My.Resources.strings.searchInOwnStock, "G_Lnk_Help_Search")
        lnkSearch = New SipStartPageLink(LngSelect.My.Resources.strings.searchInSearch4ipDatabase, "G_Lnk_Help_Search")
        lnkPublicSegments = New SipStartPageLink(LngSelect.My.Resources.strings.folderSegments, "G_Lnk_Help_Segments")
        lnkHelp = New SipStartPageLink(LngSelect.My.Resources.strings.onlineHelp, "G_Lnk_Help_OnlineHelp", False)


        ' With search active, the list shows segments, network search, search and help; otherwise
        ' the same without lnkSearch.
        If IsSearchActive() Then
            ReDim ret(3)

            ret(0) = lnkPublicSegments
            ret(1) = lnkNetworkSearch
            ret(2) = lnkSearch
            ret(3) = lnkHelp
        Else

            ReDim ret(2)

            ret(0) = lnkPublicSegments
            ret(1) = lnkNetworkSearch
            ret(2) = lnkHelp
        End If

        Return ret
    End Function

#End Region
    'creates dont show checkbox 
    Private Sub InitDontShowCheckBox()
        chkDontShow = New CheckBox()
        chkDontShow.Dock = DockStyle.Bottom
        chkDontShow.Font = New Drawing.Font("Verdana", 12, FontStyle.Bold)
        chkDontShow.Text = LngSelect.My.Resources.strings.dontDisplayThisPageAgain

        ' The box is ticked when the stored option says the page should not be shown.
        chkDontShow.Checked = Not INavOptions.InavUserIni.Instance.ShowStartPage

        tmpLbl.Dock = DockStyle.Bottom
        tmpLbl.Font = New Drawing.Font("Verdana", 12, FontStyle.Regular)

        tmpLbl.Text = LngSelect.My.Resources.strings.thisSiteCanBeOpenedInTheMenuBar
        pnlMainContent.Controls.Add(chkDontShow)

        pnlMainContent.Controls.Add(tmpLbl)
        ' For Bottom docking the last control added sits lowest. From the bottom up this gives a
        ' 30 px gap, the hint label, then the checkbox.
        pnlMainContent.Controls.Add(GetSpacePanel(30, DockStyle.Bottom))
    End Sub

    Private Sub AddSpacePanel(h As Integer)
        pnlMainContent.Controls.Add(GetSpacePanel(h))
    End Sub

    'creates a empty space panel
    Private Function GetSpacePanel(h As Integer) As Control
        ' Top docking is the default used for vertical spacing in stacked layouts.
        Return GetSpacePanel(h, DockStyle.Top)
    End Function

    'creates a empty space panel
    Private Function GetSpacePanel(h As Integer, d As DockStyle) As Control

        ' An empty Label serves as a fixed-height spacer. Its width comes from docking.
        Return New Label() With {
            .Dock = d,
            .Height = h
            }

    End Function

    ' these link can be disabled on server side if search license fails
    Private Function IsSearchActive() As Boolean

        ' And evaluates both sides. The search links appear only when search is active and its
        ' validity lasts at least one more day: a licence ending in 12 hours already hides them.
        Return User.Login.ActiveUser.SearchActive And User.Login.ActiveUser.SearchValid >= DateTime.Now.AddDays(1)
    End Function
#End Region
End Class
