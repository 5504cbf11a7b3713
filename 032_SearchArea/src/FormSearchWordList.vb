' Shows one reusable word-list search window: the user enters a pattern, a background thread
' fetches matching words from the server, and the words and their count are posted back to the UI.
' ExecuteSearch checks the pattern, aborts any running search and starts ExecuteSearchInThread.
' That thread reaches controls only through PostIfCurrent, which drops updates from any thread
' that is no longer searchTh. Window options are loaded in the Load handler and written back to
' the shared option store as they change, and a context-menu entry turns selected result lines
' into an OR-joined query on the clipboard.
Imports LngSelect
Imports IxsaLix.Forms

Partial Public Class FormSearchWordList
    Inherits SipSimpleForm
    'implementing singleton
    Private Shared m_default As FormSearchWordList
    ''' <summary>
    ''' Creates the shared instance on first access and returns that same instance afterwards; [New]
    ''' below bypasses it and gives a separate window on each call.
    ''' </summary>
    Public Shared ReadOnly Property [Default]() As FormSearchWordList
        Get
            If m_default Is Nothing Then
                m_default = New FormSearchWordList()
            End If
            Return m_default
        End Get
    End Property
    Public Shared ReadOnly Property [New]() As FormSearchWordList
        Get
            Return New FormSearchWordList
        End Get
    End Property

    ''' <summary>
    ''' Number of words requested from the server on each search; SetWordCount also compares against
    ''' it to show "&gt; 250,000" once the result reaches it.
    ''' </summary>
    Private Const WORD_SEARCH_LIMIT As Long = 250000
    ''' <summary>
    ''' Thread of the latest search; PostIfCurrent compares against it to discard output from
    ''' searches that were replaced.
    ''' </summary>
    Private searchTh As Threading.Thread
    ''' <summary>
    ''' Stays False until Load has finished, so setting optLimit.Value during loading is not written
    ''' back to the options.
    ''' </summary>
    Private initDone As Boolean = False

    Private Sub New()
        Me.InitializeComponent()
        Me.Text = LocalisationDb.GetLng(2292)
    End Sub
    ''' <summary>
    ''' Shows the form, then searches at once only when a non-blank word is passed; otherwise the
    ''' search box is left as it was.
    ''' </summary>
    Public Overloads Sub ShowExecute(owner As Form, inSearchWord As String)
        Me.ShowForm(owner, True)
        If Not inSearchWord Is Nothing AndAlso inSearchWord.Trim.Length <> 0 Then
            Me.txtSearchWord.Text = inSearchWord
            ExecuteSearch()
        End If
    End Sub


    Private Sub FormSearchWordList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = Icon.FromHandle(My.Resources.loupe_2.GetHicon())
        Me.btnOptions.Items.Add(optHalfTransparent)
        Me.btnOptions.Items.Add(optLimitText)
        Me.btnOptions.Items.Add(optLimit)
        optLimit.Value = WORD_SEARCH_LIMIT
        optHalfTransparent.Checked = INavOptions.SimpleInterface.Default.OptionBool("SearchWordListHalfTrans")
        optLimitText.Checked = INavOptions.SimpleInterface.Default.OptionBool("SearchWordListLimitEnabled")
        ' SetLimitEnabled also writes the loaded value back to the option store and enables or
        ' disables the limit field to match.
        SetLimitEnabled(optLimitText.Checked)
        InitMenu()
        initDone = True
    End Sub
    Private Sub InitMenu()
        ' The cast requires the word list's context menu to be a StandardContextMenu; the new item
        ' is placed directly after Copy.
        Dim mnu = CType(Me.txtWordList.ContextMenuStrip, IxsaLix.Controls.StandardContextMenu)
        mnu.InsertItem("Copy and split with 'OR'", 1000001, _
         mnu.GetItemIndex(IxsaLix.Controls.StandardContextMenu.ItemType.Copy) + 1)
        AddHandler mnu.ItemClicked, AddressOf MENU_ItemClicked
    End Sub
    Private Sub MENU_ItemClicked(ByVal sender As Object, ByVal srcCtrl As Control, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        Try
            ' The inserted item is recognised by its Name parsing to 1000001, the number given to
            ' InsertItem; every other item of the menu passes through untouched.
            If IsNumeric(e.ClickedItem.Name) AndAlso _
            Convert.ToInt32(e.ClickedItem.Name) = 1000001 AndAlso Me.txtWordList.SelectedText.Trim.Length > 0 Then
                ' Splits on line feeds only; Trim then strips a trailing carriage return, so CRLF
                ' lines work. Example: a selection of "cat\r\ndog\r\n\r\nbird" gives "cat OR dog
                ' OR bird", with the blank line skipped.
                Dim Words() As String = txtWordList.SelectedText.Split(Chr(10))
                Dim c As Integer = 0
                Dim sb As New System.Text.StringBuilder
                For Each Wordstr As String In Words
                    If Wordstr.Trim.Length > 0 Then
                        If c > 0 Then
                            sb.Append(" OR ")
                        End If
                        sb.Append(Wordstr.Trim)
                        c += 1
                    End If
                Next
                ' Guard keeps an empty string away from Clipboard.SetText, which rejects it.
                If sb.Length > 0 Then
                    Clipboard.SetText(sb.ToString.Trim)
                End If
            End If

        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try

    End Sub

    Private Sub btnOptions_CheckClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles btnOptions.CheckClicked
        ' Only the limit toggle has an immediate effect here; the half-transparent state is saved
        ' on Deactivate.
        If sender Is optLimitText Then
            SetLimitEnabled(optLimitText.Checked)
        End If
    End Sub

    Private Sub optLimit_ValueChanged(sender As Object, newVal As Integer) Handles optLimit.ValueChanged
        If initDone Then
            INavOptions.SimpleInterface.Default.OptionInt("SearchWordListLimit") = newVal
        End If
    End Sub
    Private Sub SetLimitEnabled(ByVal val As Boolean)
        INavOptions.SimpleInterface.Default.OptionBool("SearchWordListLimitEnabled") = val
        Me.optLimit.Enabled = val
    End Sub

    Private Sub Me_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        Me.Opacity = 1
    End Sub

    ''' <summary>
    ''' Dims the window to 30% while it is inactive when the option is checked, and saves the option
    ''' each time focus leaves.
    ''' </summary>
    Private Sub Me_Deactivate(sender As Object, e As EventArgs) Handles MyBase.Deactivate
        If optHalfTransparent.Checked Then
            Me.Opacity = 0.3
        End If
        INavOptions.SimpleInterface.Default.OptionBool("SearchWordListHalfTrans") = optHalfTransparent.Checked
    End Sub

    Private Sub txtSearchWord_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtSearchWord.KeyDown
        If e.KeyCode = Keys.Enter Then
            ExecuteSearch()
        End If
    End Sub

    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        ExecuteSearch()
    End Sub
    Private Sub ExecuteSearch()
        Dim blSearch As Boolean = False
        ' A pattern made only of characters in the Asc range 65–122 is searched at once, even an
        ' empty one; if any other character such as a space or * appears, more than two in-range
        ' characters are needed, so "ab*" is rejected and "abc*" accepted.
        If ContainsSpecialChar(Me.txtSearchWord.Text) = False Then
            blSearch = True
        Else
            If GetCharCount(Me.txtSearchWord.Text) > 2 Then
                blSearch = True
            End If
        End If
        If blSearch Then
            ' Aborts the earlier search; updates it has already queued are still ignored, because
            ' PostIfCurrent checks against searchTh, which is about to point to the new thread.
            If (Not Me.searchTh Is Nothing) Then
                If (Me.searchTh.IsAlive) Then
                    Me.searchTh.Abort()
                End If
                Me.searchTh = Nothing
            End If
            Me.txtWordList.Text = LocalisationDb.GetLng(2297)

            ' searchTh is assigned before Start, so the new thread's first PostIfCurrent already
            ' finds itself current.
            Me.searchTh = New Threading.Thread(AddressOf Me.ExecuteSearchInThread)
            Me.searchTh.Start(Me.txtSearchWord.Text)

        Else
            MessageBox.Show(LocalisationDb.GetLng(2326), "Invalid search parameter", MessageBoxButtons.OK, MessageBoxIcon.Information, _
            MessageBoxDefaultButton.Button1)
        End If
    End Sub
    Private Delegate Sub SetCtrlEnabledHandler(ctrl As Control, isEnabled As Boolean)
    Private Delegate Sub SetWordListTextHandler(ByRef inStrWordList() As String, inSearchWord As String)
    Private Delegate Sub SetWordCountHandler(inCount As Long)

    Private Sub ExecuteSearchInThread(ByVal strSrchWord As Object)
        ' Captured so every UI update can be tagged with the thread that produced it.
        Dim th As Threading.Thread = Threading.Thread.CurrentThread
        Try
            Dim xml As New IxsaLix.Data.XML.Manager
            Dim strRet As String = Nothing
            Dim CacheValue As String = ""
            Dim Words() As String = Nothing

            Dim searchWord As String = CStr(strSrchWord)

            ' Search box and button are disabled only for the duration of the server call and
            ' re-enabled before parsing.
            PostIfCurrent(th, New SetCtrlEnabledHandler(AddressOf SetCtrlEnabled), Me.txtSearchWord, False)
            PostIfCurrent(th, New SetCtrlEnabledHandler(AddressOf SetCtrlEnabled), Me.btnSearch, False)

            Dim srv = New VelneZa.WordList(MeGlob.Glob.User.Id, MeGlob.Glob.User.PW, MeGlob.Glob.User.License)
            ' The reply is XML; only the wordResult value of its WordList table is used.
            strRet = srv.GetWordListFromSvr(searchWord, WORD_SEARCH_LIMIT)

            PostIfCurrent(th, New SetCtrlEnabledHandler(AddressOf SetCtrlEnabled), Me.txtSearchWord, True)
            PostIfCurrent(th, New SetCtrlEnabledHandler(AddressOf SetCtrlEnabled), Me.btnSearch, True)

            xml.Source = strRet
            ' count stays 0 and Words stays Nothing when the XML is invalid, the table is missing
            ' or the value is blank, so the list shows "No words found." and the title a count of
            ' 0.
            Dim count As Long
            If xml.IsValid AndAlso xml.SetTable("WordList") Then
                CacheValue = xml.Value("wordResult")
                If CacheValue.Trim.Length > 0 Then
                    Words = VelneZa.WordList.GetWordlist(CacheValue, count)
                End If
            End If
            ' On this worker thread InvokeRequired is normally true, so the result goes through
            ' PostIfCurrent; otherwise the setter is called directly.
            If Me.txtWordList.InvokeRequired Then
                PostIfCurrent(th, New SetWordListTextHandler(AddressOf SetWordListText), Words, searchWord)
            Else
                SetWordListText(Words, searchWord)
            End If
            If Me.InvokeRequired Then
                PostIfCurrent(th, New SetWordCountHandler(AddressOf SetWordCount), count)
            Else
                SetWordCount(count)
            End If
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            ' On any other failure the error is reported, the list is cleared and the inputs are
            ' re-enabled, again only while this thread is still current.
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            Try
                PostIfCurrent(th, New MethodInvoker(Sub() Me.txtWordList.Text = String.Empty))
                PostIfCurrent(th, New SetCtrlEnabledHandler(AddressOf SetCtrlEnabled), Me.txtSearchWord, True)
                PostIfCurrent(th, New SetCtrlEnabledHandler(AddressOf SetCtrlEnabled), Me.btnSearch, True)
            Catch ex2 As Exception
                IxsaLix.Diagnostics.ErrorReporting.ReportError(ex2)
            End Try
        End Try

    End Sub
    ''' <summary>
    ''' Queues d on the UI thread with BeginInvoke and returns without waiting; the thread check
    ''' runs when the call executes, not when it is queued, so a search replaced in between has no
    ''' effect.
    ''' </summary>
    Private Sub PostIfCurrent(ByVal th As Threading.Thread, ByVal d As [Delegate], ByVal ParamArray args() As Object)
        Me.BeginInvoke(New MethodInvoker(Sub()
                                             If th Is Me.searchTh Then d.DynamicInvoke(args)
                                         End Sub))
    End Sub
    Private Sub SetCtrlEnabled(ctrl As Control, isEnabled As Boolean)
        ctrl.Enabled = isEnabled
    End Sub
    ''' <summary>
    ''' Nothing from the worker means no result; otherwise the words are shown one per line.
    ''' </summary>
    Private Sub SetWordListText(ByRef inStrWordList() As String, inSearchWord As String)
        Dim tmp As String = ""

        If Not inStrWordList Is Nothing Then
            txtWordList.Text = String.Join(Environment.NewLine, inStrWordList)
        Else
            txtWordList.Text = "No words found."
        End If
    End Sub
    ''' <summary>
    ''' Fills lstWordList with one row per string, the first cell holding the zero-based index.
    ''' </summary>
    Private Sub SetRows(inRows() As String)
        Me.lstWordList.Rows.Clear()
        For row As Integer = 0 To inRows.Length - 1
            lstWordList.Rows.Add(row, inRows(row))
        Next
    End Sub
    ''' <summary>
    ''' Title is the GetLng(1050) label plus the count. Counts of 10 or more use "{0:0,0}" grouping,
    ''' e.g. 12345 becomes "12,345" in a comma-grouping culture, and at or above the limit it shows
    ''' "&gt; 250,000"; single digits skip the format because "0,0" would pad 5 to "05".
    ''' </summary>
    Private Sub SetWordCount(ByVal inCount As Long)
        Dim strTit As String
        If inCount.ToString.Length > 1 Then
            If inCount >= WORD_SEARCH_LIMIT Then
                strTit = LocalisationDb.GetLng(1050) + ": " + "> " + String.Format("{0:0,0}", WORD_SEARCH_LIMIT)
            Else
                strTit = LocalisationDb.GetLng(1050) + ": " + String.Format("{0:0,0}", inCount)
            End If
        Else
            strTit = LocalisationDb.GetLng(1050) + ": " + inCount.ToString
        End If
        Me.Text = strTit
    End Sub

    ''' <summary>
    ''' True as soon as one character falls outside Asc 65–122; null input and errors give False.
    ''' </summary>
    Private Function ContainsSpecialChar(inStr As String) As Boolean
        Try
            If Not inStr Is Nothing Then

                Dim achar() As Char = inStr.ToCharArray()
                Dim tmp As String = ""
                Dim aLetter As Integer
                For aLetter = 0 To achar.Length - 1

                    If Not ((Asc(achar(aLetter)) > 64) And (Asc(achar(aLetter)) < 123)) Then
                        Return True
                    End If
                Next aLetter
                Return False
            Else
                Return False
            End If
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Counts the characters inside Asc 65–122, the same range ContainsSpecialChar accepts; null
    ''' input and errors give 0.
    ''' </summary>
    Private Function GetCharCount(inStr As String) As Long
        Try
            If Not inStr Is Nothing Then
                Dim achar() As Char = inStr.ToCharArray()
                Dim tmp As String = ""
                Dim aLetter As Integer
                For aLetter = 0 To achar.Length - 1
                    If (Asc(achar(aLetter)) > 64) And (Asc(achar(aLetter)) < 123) Then
                        tmp += achar(aLetter).ToString
                    End If
                Next aLetter
                Return tmp.Length
            Else
                Return 0
            End If
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            Return 0
        End Try
    End Function
End Class
