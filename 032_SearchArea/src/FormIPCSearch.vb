''' <summary>
''' The find window of the classification tree (FormSelectIPC): lists the catalogue classes whose
''' text holds the search term; a double click hands the class to the tree. The search runs on a
''' worker thread and ends with SearchFinished.
''' </summary>
Public Class FormIPCSearch
    Inherits Form

    Public Event SearchFinished()
    Public Event ItemSelected(ByVal itm As IPCSelect.IPCItem)

    Private WithEvents lstFound As New ListBox
    Private m_searchThread As Threading.Thread

    Public Sub New()
        Text = "Find class"
        Size = New Size(520, 360)
        StartPosition = FormStartPosition.CenterParent
        ShowInTaskbar = False
        lstFound.Dock = DockStyle.Fill
        lstFound.HorizontalScrollbar = True
        Controls.Add(lstFound)
    End Sub

    ''' <summary>Creates the window handle, so results can be shown from the search thread.</summary>
    Public Shadows Sub CreateHandle()
        MyBase.CreateHandle()
    End Sub

    Public Sub StartSearch(ByVal term As String)
        lstFound.Items.Clear()
        m_searchThread = New Threading.Thread(Sub() RunSearch(term))
        m_searchThread.IsBackground = True
        m_searchThread.Start()
    End Sub

    Private Sub RunSearch(ByVal term As String)
        Try
            Dim found() As IPCSelect.IPCItem = IPCSelect.IPCList.GetItemsByTerm(term, 500)
            Invoke(New MethodInvoker(Sub() ShowItems(found)))
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        Finally
            RaiseEvent SearchFinished()
        End Try
    End Sub

    Private Sub ShowItems(ByVal found() As IPCSelect.IPCItem)
        lstFound.BeginUpdate()
        For Each itm As IPCSelect.IPCItem In found
            lstFound.Items.Add(New FoundItem(itm))
        Next
        lstFound.EndUpdate()
    End Sub

    Private Sub lstFound_DoubleClick(sender As Object, e As EventArgs) Handles lstFound.DoubleClick
        Dim sel As FoundItem = TryCast(lstFound.SelectedItem, FoundItem)
        If sel IsNot Nothing Then RaiseEvent ItemSelected(sel.Item)
    End Sub

    ''' <summary>Closing only hides the window, so the tree can show it again.</summary>
    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Hide()
        End If
        MyBase.OnFormClosing(e)
    End Sub

    Private Class FoundItem
        Public ReadOnly Item As IPCSelect.IPCItem
        Public Sub New(ByVal itm As IPCSelect.IPCItem)
            Item = itm
        End Sub
        Public Overrides Function ToString() As String
            Return Item.Text
        End Function
    End Class
End Class
