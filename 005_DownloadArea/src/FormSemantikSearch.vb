' Shows a search form where the user types a phrase into a syntax-highlighting editor, or builds
' one by picking words from a grid of word, count and score rows, and then runs a clever search on
' the server. BuildLst fills the grid and stores the integer ids that each later search sends. The
' start button parses the phrase and checks its operators before anything is sent. serverFunct
' packs the user id, the phrase and the ids into an XML request and logs it in the search history.
' It then runs the server process and either loads the result into the global search and history
' entry, or records and shows the error.
Imports Common.Data
Imports KeyWords
Imports SearchArea
Imports ScintillaNET
Imports SyntaxHighlighting

Public Class FormSemantikSearch
    Inherits System.Windows.Forms.Form


#Region "Variables"

    ''' <summary>
    ''' Created in the Load handler rather than at construction, so it is Nothing until the form has
    ''' loaded.
    ''' </summary>
    Private WithEvents ctrlPhrase As Scintilla

    Private edit As New SyntaxHighlighting.Editor

    ''' <summary>
    ''' Holds the ids from the most recent BuildLst call; every search sends these.
    ''' </summary>
    Private mMemIds() As Integer
#End Region

#Region "Form Functions"

    Private Sub FormSemantikSearch_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Me.ctrlPhrase = edit.GetNewEditor
        pnl.Controls.Add(Me.ctrlPhrase)

        btnHelp.Text = "?"
        btnHelp.Font = New Font(btnHelp.Font, FontStyle.Bold)
        btnHelp.ForeColor = Color.Blue

        Translate()
    End Sub

    Sub Translate()
        Me.Text = LngSelect.My.Resources.strings.cleverSearch

        lblSrchPhrase.Text = LngSelect.My.Resources.strings.searchPhrase
        ' The button caption is fixed text; only the title and label come from the language
        ' resources.
        cmdStrtSearch.Text = "Clever Search"
    End Sub
#End Region

#Region "Subs"

    ''' <summary>
    ''' Columns and rows are cleared first, so each call replaces the grid contents instead of
    ''' appending to them.
    ''' </summary>
    Sub BuildLst(wordArr As Word(), ByVal mIds() As Integer)
        mMemIds = mIds
        lstWords.Columns.Clear()
        lstWords.Rows.Clear()

        Dim column1 As New DataGridViewColumn
        column1.Width = 45
        column1.SortMode = DataGridViewColumnSortMode.Automatic
        column1.HeaderText = LngSelect.My.Resources.strings.word
        column1.Name = "clmWord"

        Dim column2 As New DataGridViewColumn
        column2.SortMode = DataGridViewColumnSortMode.Automatic
        column2.HeaderText = LngSelect.My.Resources.strings.count
        column2.Name = "clmCount"

        Dim column3 As New DataGridViewColumn
        column3.SortMode = DataGridViewColumnSortMode.Automatic
        column3.HeaderText = LngSelect.My.Resources.strings.score
        column3.Name = "clmScore"

        lstWords.Columns.Add(column1)
        lstWords.Columns.Add(column2)
        lstWords.Columns.Add(column3)

        Dim indx As Integer = 0
        For Each Wordlst As Word In wordArr
            Dim r As New Common.Controls.SipViewRow

            Dim c0 As New DataGridViewTextBoxCell()
            c0.Value = Wordlst.Word
            r.Cells.Add(c0)

            Dim c1 As New DataGridViewTextBoxCell()
            c1.Value = Wordlst.WordCount
            r.Cells.Add(c1)

            Dim c2 As New DataGridViewTextBoxCell()
            c2.Value = Wordlst.Score
            r.Cells.Add(c2)

            lstWords.Rows.Add(indx, r)
            indx = indx + 1
        Next
        ' Set after the rows exist, so the word column takes up whatever width the count and score
        ' columns leave.
        lstWords.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
    End Sub

    ''' <summary>
    ''' The request has three tables: par with one row holding the user id and phrase, memLstCnt
    ''' with the id count, and memIds with one row per id. The function returns True only when the
    ''' server process reports success.
    ''' </summary>
    Function serverFunct(ByVal memLst() As Integer, ByVal srchStr As String) As Boolean
        Dim sendStr As String = ""

        Dim result As String = ""

        '>>>>>>>>>>>>>>>create send string

        Dim sendMan As New Common.Data.XML.Manager()
        Dim isOK As Boolean = False

        sendMan.AddTable("par")
        sendMan.AddNew()
        sendMan.Value("usrid") = VelneZa.User.Login.ActiveUser.Id.ToString()
        sendMan.Value("searchStr") = srchStr
        sendMan.AddTable("memLstCnt")
        sendMan.AddNew()
        sendMan.ValNum("memCnt") = memLst.Count

        sendMan.AddTable("memIds")
        For Each memId In memLst
            sendMan.AddNew()
            sendMan.ValNum("id") = memId
        Next
        sendStr = sendMan.Source
        ' The history entry is created before sending so that both the success path and the
        ' failure path can update it.
        Dim h = SearchHistory.Instance.AddCleverSearch(sendStr)

        '>>>>>>>>send and recieve
        Dim errNo As Integer = 0
        If VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.Type.SIP_CLEVER_SEARCH, sendStr, result, errNo, False, False) Then
            Dim cleverSearchResult As SearchResult = SearchResult.Parse(result)
            MeGlob.Glob1.Search.ReadSearchResult(cleverSearchResult, True, True, True)
            h.FromSearchResult(cleverSearchResult.ResultSetId, cleverSearchResult.DocCount, cleverSearchResult.MemCount, cleverSearchResult.FamCount)
            SearchHistory.Instance.UpdateEty(h)
            isOK = True
        Else
            ' On failure, result holds the server's error text rather than search data.
            SearchHistory.Instance.SetError(h, result)

            MeGlob.Glob1.FormOverView.ShowErrorMessage(result)
            isOK = False
        End If

        Return isOK
    End Function

#End Region

#Region "Events"

    Private Sub cmdStrtSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStrtSearch.Click
        Dim queryString As String = ""
        Dim errorOffset As Integer
        Dim errorString As String = Nothing

        Dim position1 = 0
        Dim position2 = 0
        Dim operatorStr = ""
        ' A phrase of only whitespace starts no search and shows no message.
        If ctrlPhrase.Text.Trim() = "" Then
            Exit Sub
        End If

        Dim mQuery As New SipTextSearch.QueryParsing
        ' Syntax is checked first and operators second; a parse error selects the single character
        ' at errorOffset.
        If mQuery.Parse(Me.ctrlPhrase.Text, errorOffset, errorString) Then
            If Not SearchArea.FullTextOperatorChecker.CheckOperator(Me.ctrlPhrase.Text, operatorStr, position1, position2) Then
                Me.ctrlPhrase.Selection.Start = position1
                ' The selection runs from position1 up to position2, so positions 4 and 9
                ' highlight five characters around the faulty operator.
                Me.ctrlPhrase.Selection.Length = position2 - position1
                Me.ctrlPhrase.Focus()
                MsgBox(LngSelect.My.Resources.strings.missingOperator & " ("" ... " & operatorStr & " ... """ & ")")
                Exit Sub
            End If
        Else
            Me.ctrlPhrase.Selection.Start = errorOffset
            Me.ctrlPhrase.Selection.Length = 1
            MsgBox(errorString)
            Exit Sub
        End If

        queryString = Me.ctrlPhrase.Text

        Try
            ' The return value is not used because serverFunct shows server errors itself; only
            ' exceptions reach this handler.
            serverFunct(mMemIds, queryString)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub lstWords_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles lstWords.CellMouseDoubleClick
        ' A double click on the column header (row -1) adds no word.
        If e.RowIndex < 0 Then Exit Sub

        If Me.ctrlPhrase.Text.Length = 0 Then
            ' The first word is added as is; later words are joined with " or ", so picking alpha
            ' and then beta gives "alpha or beta".
            Me.ctrlPhrase.Text += lstWords.RowsOrg(e.RowIndex).Cells(0).Value.ToString
        Else
            Me.ctrlPhrase.Text += " or " + lstWords.RowsOrg(e.RowIndex).Cells(0).Value.ToString
        End If

    End Sub

    ''' <summary>
    ''' The same handler runs for the button and for the form's help request.
    ''' </summary>
    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click, Me.HelpRequested
        Try
            VelneZa.HelpLink.OpenHelp("G_Lnk_Help_SimilSearch_")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region
End Class
