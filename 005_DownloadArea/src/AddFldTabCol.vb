' Provides a left-docked panel with a caption above a single-line autocomplete text box, tracking
' whether the user has edited the text. The host fills the suggestion list with
' AddAutoCompleteItems, then reads GetText and IsChanged after SomethingChaged fires. The nested
' text box filters its list against the typed prefix. Its nested drop-down lets the user strike
' out a suggestion, which removes it from that list and bubbles ItemDeleted up to the host
' together with this panel's numeric Name.
Imports System.Windows.Forms

Public Class AddFldTabCol
    Inherits Panel

    Public Event SomethingChaged()
    Public Event ItemDeleted(ByVal fldId As Long, ByVal txt As String)

    Private WithEvents mText As New AutoComplTextBox
    Private mHeader As New LngSelect.LocalisedControls.SipToolStripButtonControl
    Private mTextPanel As New Panel
    Private mSaveButton As New LngSelect.LocalisedControls.SipToolStripButtonControl
    Private mChanged As Boolean = False
    ''' <summary>
    ''' When True, text changes made in code are not treated as user edits, so mChanged stays unset
    ''' and SomethingChaged is not raised.
    ''' </summary>
    Private noEvent As Boolean = False
    Private _tooltip As New ToolTip

    Public Sub New(ByVal inName As String, ByVal inHeader As String, ByVal inWidth As Integer, ByVal bMakeFlat As Boolean)
        Name = inName
        Dock = DockStyle.Left

        mHeader.Text = inHeader
        mHeader.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
        _tooltip.SetToolTip(mHeader, inHeader)
        mHeader.Height = TextRenderer.MeasureText(inHeader, mHeader.Font).Height + 2 * DefaultMargin.Top
        mHeader.Dock = DockStyle.Top

        mTextPanel.Height = TextRenderer.MeasureText("TESTyß", mHeader.Font).Height + 2 * DefaultMargin.Top
        mTextPanel.Dock = DockStyle.Top

        mText.Dock = DockStyle.Fill
        mText.Multiline = False

        mSaveButton.Dock = DockStyle.Right
        mSaveButton.Width = mText.Height
        mSaveButton.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.arrowDown
        mTextPanel.Height = mText.Height

        If bMakeFlat = True Then
            mHeader.UseFixedBackColor = True
            mHeader.FixedBackColor = Drawing.Color.White
        End If
        Width = inWidth
        Height = mHeader.Height + mTextPanel.Height

        mTextPanel.Controls.Add(mText)
        ' The header is added last, so it docks to the top edge first and the text panel stacks
        ' directly beneath it.
        Controls.Add(mTextPanel)
        Controls.Add(mHeader)
    End Sub

    Public Sub AddAutoCompleteItem(ByVal itm As String)
        AddAutoCompleteItems(New String() {itm})
    End Sub

    Public Sub AddAutoCompleteItems(ByVal lst() As String)
        mText.AddItems(lst)
    End Sub

    Public Sub SetText(ByVal inText As String)
        ' The flag is set around the assignment so that a text set in code does not mark the field
        ' as changed or raise SomethingChaged.
        noEvent = True
        mText.Text = inText
        noEvent = False
    End Sub

    Public Function GetText() As String
        Return mText.Text
    End Function

    Private Sub mText_ItemDeleted(ByVal txt As String) Handles mText.ItemDeleted
        ' Name must parse as an integer or CInt throws; the value is then widened to the Long
        ' field id passed to the host.
        RaiseEvent ItemDeleted(CInt(Name), txt)
    End Sub

    Private Sub mText_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mText.TextChanged
        If Not noEvent Then
            mChanged = True
            RaiseEvent SomethingChaged()
        End If
    End Sub

    ''' <summary>
    ''' returns if text had been changed
    ''' </summary>
    Public ReadOnly Property IsChanged As Boolean
        Get
            Return mChanged
        End Get
    End Property

    Public Sub SetChanged(ByVal inChanged As Boolean)
        mChanged = inChanged
    End Sub

    Public ReadOnly Property Header As String
        Get
            Return mHeader.Text
        End Get
    End Property

    Public Sub Clear()
        noEvent = True
        mText.Text = ""
        ' Clearing also resets the change flag, so a cleared field reports IsChanged False until
        ' the user types again.
        mChanged = False
        noEvent = False
    End Sub


    Private Class AutoComplTextBox
        Inherits Common.Controls.SmartTextBox

        Public Event ItemDeleted(ByVal txt As String)

        Dim mList As New List(Of String)
        Dim mDropDownList As AutoComplDropDownList = Nothing

        Public Sub New()
            MyBase.New()
            Height = 22
        End Sub

        Protected Overrides Function CreateDropDownList() As Common.Controls.DropDownListForSmartBox
            mDropDownList = New AutoComplDropDownList
            AddHandler mDropDownList.ItemDeleted, AddressOf mDropDownList_ItemDeleted
            Return mDropDownList
        End Function

        ''' <summary>
        ''' Keeps stored items whose trimmed text starts with inText, ignoring case; for example
        ''' "BER" matches "Berlin" and "bern" but not "Bonn". It then sorts the matches by text and
        ''' returns at most the first 50.
        ''' </summary>
        Protected Overrides Function GetDropDownItems(ByVal inText As String) As Common.Controls.BaseSmartTextBox.ItemTemplate()
            Dim collection As New List(Of Common.Controls.BaseSmartTextBox.ItemTemplate)
            For Each itm As String In mList
                If itm.Trim.ToLower.StartsWith(inText.ToString.ToLower) Then
                    collection.Add(New Common.Controls.BaseSmartTextBox.ItemTemplate(itm))
                End If
            Next

            ' sort collection
            Dim col() As Common.Controls.BaseSmartTextBox.ItemTemplate = collection.ToArray
            Try
                Array.Sort(col, New ItemTemplateComparer)
            Catch ex As Exception
                ' If sorting throws, the matches are returned in the order they were added rather
                ' than dropping the suggestion list.
                col = collection.ToArray
            End Try

            ' check count
            Dim returnList As New List(Of Common.Controls.BaseSmartTextBox.ItemTemplate)
            For Each itm As Common.Controls.BaseSmartTextBox.ItemTemplate In col
                returnList.Add(itm)
                If returnList.Count >= 50 Then Exit For
            Next

            Return returnList.ToArray
        End Function

        Public Sub AddItems(ByVal itms() As String)
            For Each str As String In itms
                ' Items are trimmed before storage, and a duplicate is skipped only when it
                ' matches an existing entry exactly, including case.
                If Not mList.Contains(str.Trim) Then
                    mList.Add(str.Trim)
                End If
            Next
        End Sub

        Private Sub mDropDownList_ItemDeleted(ByVal txt As String)
            ' Removing the text here keeps a deleted suggestion out of later GetDropDownItems
            ' results.
            mList.Remove(txt)
            RaiseEvent ItemDeleted(txt)
        End Sub

        Protected Class ItemTemplateComparer
            Implements IComparer(Of Common.Controls.BaseSmartTextBox.ItemTemplate)

            Public Function Compare(ByVal x As Common.Controls.BaseSmartTextBox.ItemTemplate, ByVal y As Common.Controls.BaseSmartTextBox.ItemTemplate) As Integer Implements System.Collections.Generic.IComparer(Of Common.Controls.BaseSmartTextBox.ItemTemplate).Compare
                Return x.Text.CompareTo(y.Text)
            End Function
        End Class

    End Class

    Private Class AutoComplDropDownList
        Inherits Common.Controls.DropDownListForSmartBox

        Public Event ItemDeleted(ByVal txt As String)

        Public Sub New()
            MyBase.New()
            ShowCheckMargin = True
        End Sub

        Protected Overrides Sub DrawCheck(ByVal g As System.Drawing.Graphics, ByVal itm As System.Windows.Forms.ToolStripMenuItem)
            Dim x As Integer = 5
            ' Centres the 16-pixel close icon vertically; for an item 24 pixels high this gives 12
            ' - 8 = 4.
            Dim y As Integer = CInt(itm.Height / 2) - 8
            g.DrawImage(My.Resources.Close_16, x, y)
        End Sub

        Protected Overrides Sub Item_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim itm As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
            ' A click inside the check margin, where the close icon is drawn, counts as a delete.
            ' The item is struck out and disabled rather than removed from the open list. Any
            ' other click falls through to normal selection.
            If InCheckArea(itm, True) Then
                itm.Font = New System.Drawing.Font(itm.Font, Drawing.FontStyle.Strikeout)
                itm.Enabled = False
                RaiseEvent ItemDeleted(itm.Text)
            Else
                MyBase.Item_Click(sender, e)
            End If
        End Sub
    End Class

End Class
