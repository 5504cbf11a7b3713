' A panel that pairs a header button above a single-line auto-complete text box, and it tracks
' whether the user has edited the text. The owner loads values through SetText and Clear. Both set
' noEvent while writing, so only user typing sets mChanged and raises SomethingChaged. The nested
' text box filters its own stored list by prefix, sorts the matches and caps them at 50. Its
' drop-down draws a delete icon in the check margin. Clicking the icon strikes the item out,
' removes it from the list and bubbles ItemDeleted up to this panel, which reports its numeric
' Name as the field id.
Imports Common
Imports Common.Controls

Namespace AdditionalFields
Public Class AddFldTabCol
  Inherits System.Windows.Forms.Panel
  Public Event SomethingChaged()
  Public Event ItemDeleted(ByVal fldId As Long, ByVal txt As String)

  Private WithEvents mText As New AutoComplTextBox
  Private mHeader As New LngSelect.LocalisedControls.SipToolStripButtonControl
  Private mTextPanel As New Panel
  Private mSaveButton As New LngSelect.LocalisedControls.SipToolStripButtonControl
  Private mChanged As Boolean = False
  ''' <summary>
  ''' True only while the text is written programmatically, so mText_TextChanged ignores those
  ''' writes.
  ''' </summary>
  Private noEvent As Boolean = False

  Public Sub New(ByVal inName As String, ByVal inHeader As String, ByVal inWidth As Integer, ByVal bMakeFlat As Boolean)
	MyBase.new()

	Name = inName
	Dock = DockStyle.Left
	mHeader.Text = inHeader
	mHeader.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.left
	mHeader.Dock = DockStyle.Fill

	mTextPanel.Dock = DockStyle.Bottom
	mText.Dock = DockStyle.Fill
	mText.Multiline = False
	mSaveButton.Dock = DockStyle.Right
	' Square save button: its width follows the text box height, which the text box constructor
	' sets to 22.
	mSaveButton.Width = mText.Height
	mSaveButton.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.save

	' The bottom strip is exactly one text row high; the Fill-docked header takes the rest of the
	' panel height.
	mTextPanel.Height = mText.Height

	If bMakeFlat Then
	  mHeader.UseFixedBackColor = True
	  mHeader.FixedBackColor = Color.White
	End If
	Width = inWidth

	mTextPanel.Controls.Add(mText)
	Controls.Add(mHeader)
	Controls.Add(mTextPanel)

  End Sub

  Public Sub AddAutoCompleteItem(ByVal itm As String)
	AddAutoCompleteItems(New String() {itm})
  End Sub

  Public Sub AddAutoCompleteItems(ByVal lst() As String)
	mText.AddItems(lst)
  End Sub

  Public Sub SetText(ByVal inText As String)
	' Loading a value this way neither marks the control changed nor raises SomethingChaged.
	noEvent = True
	mText.Text = inText
	noEvent = False
  End Sub

  Public Function GetText() As String
	Return mText.Text
  End Function

  Private Sub mText_ItemDeleted(ByVal txt As String) Handles mText.ItemDeleted
	' Name is expected to hold the numeric field id given at construction; CInt throws if it does
	' not convert.
	RaiseEvent ItemDeleted(CInt(Name), txt)
  End Sub

  Private Sub mText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mText.TextChanged

	If Not noEvent Then
	  mChanged = True
	  RaiseEvent SomethingChaged()
	End If

  End Sub

  Public ReadOnly Property IsChanged() As Boolean
	Get
	  IsChanged = mChanged
	End Get
  End Property

  Public Sub SetChanged(ByVal inChanged As Boolean)
	mChanged = inChanged
  End Sub

  Public ReadOnly Property Header() As String
	Get
	  Return mHeader.Text
	End Get
  End Property

  ''' <summary>
  ''' Unlike SetText, also resets mChanged, so the control reads as unedited afterwards.
  ''' </summary>
  Public Sub Clear()
	noEvent = True
	mText.Text = ""
	mChanged = False
	noEvent = False
  End Sub

  Private Class AutoComplTextBox
	Inherits Common.Controls.SmartTextBox

	Public Event ItemDeleted(ByVal txt As String)

	Private mList As New List(Of String)
	Private mDropDownList As AutoComplDropDownList = Nothing

	''' <summary>
	''' Orders suggestions by text using the culture-sensitive String.CompareTo.
	''' </summary>
	Protected Class ItemTemplateComparer
	  Implements IComparer(Of BaseSmartTextBox.ItemTemplate)
	  Public Function Compare(ByVal x As BaseSmartTextBox.ItemTemplate, ByVal y As BaseSmartTextBox.ItemTemplate) As Integer Implements System.Collections.Generic.IComparer(Of BaseSmartTextBox.ItemTemplate).Compare
		Return x.Text.CompareTo(y.Text)
	  End Function
	End Class

	Public Sub New()
	  Height = 22
	End Sub

	Protected Overrides Function CreateDropDownList() As Common.Controls.DropDownListForSmartBox
	  mDropDownList = New AutoComplDropDownList
	  AddHandler mDropDownList.ItemDeleted, AddressOf Me.mDropDownList_ItemDeleted
	  Return mDropDownList
	End Function

	''' <summary>
	''' Keeps items whose trimmed, lower-cased form starts with the lower-cased typed text, so
	''' typing 'ab' matches 'Abc'. If sorting throws, the error is reported and the unsorted matches
	''' are used.
	''' </summary>
	Protected Overrides Function GetDropDownItems(ByVal inText As String) As Common.Controls.BaseSmartTextBox.ItemTemplate()
	  Dim lst As New List(Of BaseSmartTextBox.ItemTemplate)
	  For Each itm As String In mList
		If itm.Trim.ToLower.StartsWith(inText.ToString.ToLower) Then
		  lst.Add(New BaseSmartTextBox.ItemTemplate(itm))
		End If
	  Next

	  Dim sorted() As BaseSmartTextBox.ItemTemplate = lst.ToArray
	  Try
		Array.Sort(sorted, New ItemTemplateComparer)
	  Catch ex As Exception
		Common.Diagnostics.ErrorReporting.ReportError(ex)
		sorted = lst.ToArray
	  End Try

	  Dim rslt As New List(Of BaseSmartTextBox.ItemTemplate)

	  For Each i As BaseSmartTextBox.ItemTemplate In sorted
		rslt.Add(i)
		' Cap: with 120 matches, only the first 50 in sorted order reach the drop-down.
		If rslt.Count >= 50 Then Exit For
	  Next

	  Return rslt.ToArray

	End Function

	''' <summary>
	''' Values are stored trimmed and duplicates are skipped case-sensitively, so ' a' and 'a'
	''' become one entry while 'A' stays separate.
	''' </summary>
	Public Sub AddItems(ByVal itms() As String)
	  For Each itm As String In itms
		If Not mList.Contains(itm.Trim) Then
		  mList.Add(itm.Trim)
		End If
	  Next
	End Sub

	''' <summary>
	''' Removes the value from the local suggestions before notifying the outer panel.
	''' </summary>
	Private Sub mDropDownList_ItemDeleted(ByVal txt As String)
	  mList.Remove(txt)
	  RaiseEvent ItemDeleted(txt)
	End Sub

  End Class

  Private Class AutoComplDropDownList
	Inherits Common.Controls.DropDownListForSmartBox

	Public Event ItemDeleted(ByVal txt As String)

	Public Sub New()
	  ' The check margin is reused as the column for the delete icon.
	  MyBase.ShowCheckMargin = True
	End Sub

	Protected Overrides Sub DrawCheck(ByVal g As System.Drawing.Graphics, ByVal itm As System.Windows.Forms.ToolStripMenuItem)
	  ' Draw delete item
	  Dim x As Int32 = 5
	  Dim y As Int32

	  ' Centres the 16-pixel icon vertically: a 22-pixel item gives y = 3.
	  y = (itm.Height / 2) - 8

	  g.DrawImage(My.Resources.Close_16, x, y)
	End Sub

	Protected Overrides Sub Item_Click(ByVal senderObj As Object, ByVal e As System.EventArgs)

	  Dim sender As ToolStripItem = senderObj

	  ' A click in the check margin deletes the item instead of selecting it. The item stays in
	  ' view, struck out and disabled, so it cannot be picked while the list is open.
	  If InCheckArea(sender, True) Then
		Dim tsi As ToolStripMenuItem = sender
		tsi.Font = New Font(tsi.Font, FontStyle.Strikeout)
		tsi.Enabled = False
		RaiseEvent ItemDeleted(tsi.Text)
	  Else
		MyBase.Item_Click(sender, e)
	  End If

	End Sub

  End Class

End Class
End Namespace
