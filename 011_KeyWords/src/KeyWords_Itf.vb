' Keeps one shared word-count dialog and the text profile it displays, building profiles from
' pasted text, supplied strings or full texts loaded by document id. Text is fed into a
' TextProfileCreator piece by piece, tagged 1 to 4 for title, abstract, claims and description, or
' 0 for a single undivided text. The setters replace the shared profile and push it into the
' dialog only once ShowDialog has created one; until then the profile just waits for ShowDialog.
' OpenPasteDialog and ShowNewTextDialog open separate dialogs that are not kept in shared state.
Imports VelneZa.DocDataDownload
Imports Common.Diagnostics


Public Class KeyWords_Itf

    ''' <summary>
    ''' The single tracked dialog; it stays Nothing until ShowDialog runs and is replaced on every
    ''' ShowDialog call.
    ''' </summary>
    Protected Shared m_dlg As WordCountDialog
    ''' <summary>
    ''' Profile most recently set by any setter; ShowDialog builds the dialog from whatever is here,
    ''' including Nothing if nothing was set yet.
    ''' </summary>
    Protected Shared m_textProfileCreator As TextProfileCreator

    Public Shared ReadOnly Property dlg() As WordCountDialog
        Get
            Return m_dlg
        End Get
    End Property

    ''' <summary>
    ''' Private constructor, so the class is used only through its shared members.
    ''' </summary>
    Private Sub New()
    End Sub

    Public Shared ReadOnly Property Visible As Boolean
        Get
            ' Reports False when no dialog has been created yet.
            If Not m_dlg Is Nothing Then Return m_dlg.Visible
            Return False
        End Get
    End Property

    Public Shared Sub OpenPasteDialog()
        Dim pasteDlg As New CustomTextPasteDialog
        If pasteDlg.ShowDialog = DialogResult.OK Then
            Dim text As New TextProfileCreator
            ' Pasted text carries no language, so an empty language and tag 0 are passed.
            text.ProcessText("", pasteDlg.PastedText, 0)
            ' This dialog is local and not stored in m_dlg, so later SetText calls do not update
            ' it.
            Dim dlg As New WordCountDialog(text)
            dlg.CreateTextProfile()
            dlg.Show()
            dlg.CreateOutPut()
        End If
    End Sub

    Public Shared Sub SetKeyWordsDocIds(ByVal docIds() As Integer, ByVal fullTextLoader As VelneZa.DocDataDownload.FullTextLoader)
        Dim textProfileCreator As New TextProfileCreator
        For Each docId As Integer In docIds
            ' Each document has its own Try, so a failing one is reported and the rest still
            ' accumulate. Sections added before the failure stay in the profile: if the claim
            ' fails, that document's title and abstract remain counted.
            Try
                fullTextLoader.LoadFulltext(docId)
                textProfileCreator.ProcessText(fullTextLoader.TitleLng, fullTextLoader.Title, 1)
                textProfileCreator.ProcessText(fullTextLoader.AbstactLng, fullTextLoader.Abstract, 2)
                textProfileCreator.ProcessText(fullTextLoader.ClaimLng, fullTextLoader.Claim, 3)
                textProfileCreator.ProcessText(fullTextLoader.DescriptionLng, fullTextLoader.Description, 4)
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
            End Try
        Next
        ' Published only after the loop, so the dialog sees the finished profile; an empty docIds
        ' gives a fresh, empty creator.
        m_textProfileCreator = textProfileCreator
        RefreshDialog()
    End Sub

    ''' <summary>
    ''' Sets the text for the keyWord dialog. 
    ''' </summary>
    Public Shared Sub SetText(ByVal titleLng As String, ByVal title As String, ByVal abstractLng As String, abstract As String, clmLng As String, clm As String, descriptionLng As String, dsc As String)
        Dim textProfileCreator As New TextProfileCreator
        textProfileCreator.ProcessText(titleLng, title, 1)
        textProfileCreator.ProcessText(abstractLng, abstract, 2)
        textProfileCreator.ProcessText(clmLng, clm, 3)
        textProfileCreator.ProcessText(descriptionLng, dsc, 4)
        m_textProfileCreator = textProfileCreator
        RefreshDialog()
    End Sub

    ''' <summary>
    ''' Overload without languages; every section is processed with an empty language.
    ''' </summary>
    Public Shared Sub SetText(ByVal title As String, ByVal abstract As String, clm As String, dsc As String)
        Dim textProfileCreator As New TextProfileCreator
        textProfileCreator.ProcessText("", title, 1)
        textProfileCreator.ProcessText("", abstract, 2)
        textProfileCreator.ProcessText("", clm, 3)
        textProfileCreator.ProcessText("", dsc, 4)
        m_textProfileCreator = textProfileCreator
        RefreshDialog()
    End Sub

    Public Shared Sub SetText(ByVal text As String, ByVal lng As String)
        Dim textProfileCreator As New TextProfileCreator()
        textProfileCreator.ProcessText(lng, text, 0)
        m_textProfileCreator = textProfileCreator
        RefreshDialog()
    End Sub

    Public Shared Function ShowNewTextDialog(ByVal text As String, ByVal lng As String) As WordCountDialog
        Dim textProfile As New TextProfileCreator
        textProfile.ProcessText(lng, text, 0)
        Dim dlg As New WordCountDialog(textProfile)
        dlg.CreateTextProfile()
        dlg.Show()
        dlg.CreateOutPut()
        Return (dlg)
    End Function

    Public Shared Sub ShowDialog()
        Try
            If Not m_dlg Is Nothing Then
                ' The old dialog is disposed before the new one is built, so at most one dialog is
                ' tracked.
                m_dlg.Dispose()
            End If

            m_dlg = New WordCountDialog(m_textProfileCreator)
            m_dlg.Show()
            m_dlg.CreateOutPut()
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            ShowError(ex)
        End Try
    End Sub

    Public Shared Sub RefreshDialog()
        If Not m_dlg Is Nothing Then
            m_dlg.SetTextProfile(m_textProfileCreator)
        End If
    End Sub

    Public Shared Sub HideDialog()
        Try
            ' If ShowDialog was never called, m_dlg is Nothing and the resulting exception goes to
            ' ErrorReporting.
            m_dlg.Hide()
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            ShowError(ex)
        End Try
    End Sub

    Protected Shared Sub ShowError(ByVal ex As Exception)

    End Sub

    Public Shared Sub SetTextProfile(ByVal textP As TextProfileCreator)
        m_textProfileCreator = textP
        ' Unlike RefreshDialog, this rebuilds the dialog through ShowDialog, disposing the one
        ' currently open.
        If Not m_dlg Is Nothing Then ShowDialog()
    End Sub

    ''' <summary>
    ''' Collects text the same way as SetKeyWordsDocIds, but returns the list without touching the
    ''' shared profile or dialog.
    ''' </summary>
    Public Shared Function GetWordLst(ByVal docIds() As Integer, ByVal fullTextLoader As FullTextLoader) As TextProfile.KeyValuePair()
        Dim textProfileCreator As New TextProfileCreator
        For Each docId As Integer In docIds
            Try
                fullTextLoader.LoadFulltext(docId)
                textProfileCreator.ProcessText(fullTextLoader.TitleLng, fullTextLoader.Title, 1)
                textProfileCreator.ProcessText(fullTextLoader.AbstactLng, fullTextLoader.Abstract, 2)
                textProfileCreator.ProcessText(fullTextLoader.ClaimLng, fullTextLoader.Claim, 3)
                textProfileCreator.ProcessText(fullTextLoader.DescriptionLng, fullTextLoader.Description, 4)
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
            End Try
        Next
        Return (textProfileCreator.GetTextprofile(True, False, False).GetTop(-1))
    End Function


End Class
