''' <summary>
''' The word statistics of a text profile: one row per word with its count, its share of all words
''' and its counts in title, abstract, claims and description. The check boxes choose how the words
''' are counted. Closing only hides the window, so the program can show it again.
''' </summary>
Public Class WordCountDialog
    Inherits Form

    ''' <summary>
    ''' mCreator keeps the collected words. mProfile holds their counts under the current check-box
    ''' settings and is rebuilt from mCreator whenever a setting or the creator changes.
    ''' </summary>
    Private mCreator As TextProfileCreator
    Private mProfile As TextProfile = Nothing
    ''' <summary>
    ''' The initial check states, stop words left out and case and numbers off, give the first
    ''' profile's GetTextprofile arguments.
    ''' </summary>
    Private WithEvents chkStopWords As New CheckBox With {.Text = "Without stop words", .Checked = True, .AutoSize = True}
    Private WithEvents chkCase As New CheckBox With {.Text = "Case sensitive", .AutoSize = True}
    Private WithEvents chkNumbers As New CheckBox With {.Text = "Numbers", .AutoSize = True}
    Friend ReadOnly lstWords As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
                                                        .RowHeadersVisible = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}

    Public Sub New(ByVal textProfile As TextProfileCreator)
        ' A Nothing creator becomes an empty one, so later calls never meet a null creator; the
        ' grid then stays empty.
        mCreator = If(textProfile, New TextProfileCreator)
        Text = LngSelect.My.Resources.strings.wordStatistic
        Size = New Size(560, 600)
        Dim options As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        options.Controls.AddRange({chkStopWords, chkCase, chkNumbers})
        ' WinForms docks in reverse z-order, so the grid, added first, fills whatever space the
        ' top options panel leaves.
        Controls.Add(lstWords)
        Controls.Add(options)
        ' The column order must match the Rows.Add values in CreateOutPut: word, count, score,
        ' then section counts 1 to 4. Free text, section 0, has no column.
        lstWords.Columns.Add("clmWord", LngSelect.My.Resources.strings.word)
        lstWords.Columns.Add("clmCount", LngSelect.My.Resources.strings.count)
        lstWords.Columns.Add("clmScore", LngSelect.My.Resources.strings.score)
        lstWords.Columns.Add("clmTitle", LngSelect.My.Resources.strings.title)
        lstWords.Columns.Add("clmAbstract", "Abstract")
        lstWords.Columns.Add("clmClaims", "Claims")
        lstWords.Columns.Add("clmDescription", "Description")
    End Sub

    Public Sub CreateTextProfile()
        mProfile = mCreator.GetTextprofile(chkStopWords.Checked, chkCase.Checked, chkNumbers.Checked)
    End Sub

    Public Sub CreateOutPut()
        ' A profile is built only when none exists. After changing a setting, call
        ' CreateTextProfile first, or the old counts are shown.
        If mProfile Is Nothing Then CreateTextProfile()
        lstWords.Rows.Clear()
        ' GetTop(-1) returns every word and sets each Score to its percent of all counted words;
        ' for example, 3 of 200 gives 1.5.
        For Each kv In mProfile.GetTop(-1)
            lstWords.Rows.Add(kv.Word, kv.WordCount, kv.Score, kv.SectionCount(1), kv.SectionCount(2), kv.SectionCount(3), kv.SectionCount(4))
        Next
    End Sub

    Public Sub SetTextProfile(ByVal textProfile As TextProfileCreator)
        If InvokeRequired Then
            ' Invoke runs the call on the UI thread and waits for it, so the caller returns only
            ' after the grid is refilled.
            Invoke(New MethodInvoker(Sub() SetTextProfile(textProfile)))
            Return
        End If
        mCreator = If(textProfile, New TextProfileCreator)
        CreateTextProfile()
        CreateOutPut()
    End Sub

    ''' <summary>
    ''' Each check box recounts the words already stored in mCreator; no text has to be processed
    ''' again.
    ''' </summary>
    Private Sub Options_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkStopWords.CheckedChanged, chkCase.CheckedChanged, chkNumbers.CheckedChanged
        CreateTextProfile()
        CreateOutPut()
    End Sub

    Private Sub WordCountDialog_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only closes by the user are turned into Hide. Closes by the program or by Windows
        ' shutdown go through and end the form.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Hide()
        End If
    End Sub
End Class

''' <summary>
''' Takes a text that the user pastes, for its word statistics.
''' </summary>
Public Class CustomTextPasteDialog
    Inherits Form

    Private ReadOnly txtText As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ScrollBars = ScrollBars.Vertical}

    Public Sub New()
        Text = LngSelect.My.Resources.strings.wordStatistic
        Size = New Size(480, 360)
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft}
        Dim btnCancel As New Button With {.Text = LngSelect.My.Resources.strings.cancel, .DialogResult = DialogResult.Cancel}
        ' Each button's DialogResult closes a modal ShowDialog with that result, and CancelButton
        ' makes Escape cancel as well.
        Dim btnOk As New Button With {.Text = LngSelect.My.Resources.strings.ok, .DialogResult = DialogResult.OK}
        buttons.Controls.AddRange({btnCancel, btnOk})
        Controls.Add(txtText)
        Controls.Add(buttons)
        CancelButton = btnCancel
    End Sub

    ''' <summary>
    ''' This is read after ShowDialog returns OK and gives the box's current text as typed.
    ''' </summary>
    Public ReadOnly Property PastedText As String
        Get
            Return txtText.Text
        End Get
    End Property
End Class
