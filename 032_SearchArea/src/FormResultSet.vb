' A modal dialog lists the result sets in the global list, lets the user tick some and returns the
' keys of the ticked rows. Show stores the caller's preselected keys and opens the dialog; the
' Load handler then fills the grid and ticks the matching rows. OK collects the checked keys into
' outSelectedList and sets isOk, while Cancel only hides the form. Callers read both public fields
' after Show returns.
Imports Common.Controls.Constants
Imports LngSelect
Imports ApplicantClass2
Imports IxsaLix

Public Class FormResultSet
    Inherits Common.Forms.SipSimpleForm
  
  ''' <summary>
  ''' Set to True only by the OK button.
  ''' </summary>
  Public isOk As Boolean
  ''' <summary>
  ''' Rebuilt from the checked rows on each OK, and Nothing until OK is first pressed.
  ''' </summary>
  Public outSelectedList As ArrayList
  'Anwenderwunsch
  Private inSelectedList As ArrayList
  '## Konstruktor
  Public Sub New()
    MyBase.New()
    InitializeComponent()
    Me.Text = LocalisationDb.GetLng(1774) 'Ergebnismengen
    colName.HeaderText = LocalisationDb.GetLng(842) 'Name
    colCrTme.HeaderText = LocalisationDb.GetLng(1478) 'Erstellt
    colCnt.HeaderText = LocalisationDb.GetLng(1050) 'Ergebnisse
    colPms.HeaderText = LocalisationDb.GetLng(1051) 'Berechtigung

    DataGridViewTextBoxColumn1.HeaderText = LocalisationDb.GetLng(842) 'Name
    DataGridViewTextBoxColumn2.HeaderText = LocalisationDb.GetLng(1478) 'Erstellt
    DataGridViewTextBoxColumn3.HeaderText = LocalisationDb.GetLng(1050) 'Ergebnisse
    DataGridViewTextBoxColumn4.HeaderText = LocalisationDb.GetLng(1051) 'Berechtigung
  End Sub

  '## Öffentliche Methoden
  Public Sub Show(ByVal selectedIds As ArrayList)
    ' Stored before ShowDialog because the Load handler reads it to tick the preselected rows.
    Me.inSelectedList = selectedIds
    MyBase.ShowDialog()
  End Sub
  '## Privater Methoden

  Private Sub frmResultSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Me.Icon = System.Drawing.Icon.FromHandle(My.Resources.set_2.GetHicon())
    FillList()
    SetCheckBox(inSelectedList)
  End Sub
  Private Sub SetCheckBox(ByVal keyList As ArrayList)
    Dim row As Common.Controls.SipViewRow
    If Not Me.inSelectedList Is Nothing Then
      For Each key As Long In keyList
        ' Rows are looked up by result set key, and a lookup that gives Nothing is skipped.
        row = lstResLst.Rows(key)
        If Not row Is Nothing Then row.Cells("colChk").Value = True
      Next
    End If
  End Sub
  Private Sub FillList()
    For Each tRes As Object In MeGlob.Glob.ResultSet.List
      ' Only entries whose permission value is zero or more are listed; AddItem labels the values
      ' 0, 1 and 2.
      If tRes.pms > -1 Then
        AddItem(tRes)
      End If
    Next
    lstResLst.Sort(Me.lstResLst.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
  End Sub
  Private Sub AddItem(ByVal tRes As Object)
    Dim lDat(4) As Object
    Dim count As String
    ' Counts of two or more digits get group separators, so 12345 becomes "12,345" under an
    ' English culture; a single digit such as 7 stays "7", because "0,0" would pad it to "07".
    If tRes.count.ToString.Length > 1 Then
      count = String.Format("{0:0,0}", tRes.count)
    Else
      count = tRes.count.ToString
    End If
    lDat(1) = tRes.name
    lDat(2) = tRes.lMod.Replace(".", "-")
    lDat(3) = count
    If tRes.pms = 0 Then
      lDat(4) = LocalisationDb.GetLng(1057) 'nicht freigegeben!
    ElseIf tRes.pms = 1 Then
      ' The opening parenthesis is taken out of the localized text before the owner is added in
      ' parentheses.
      lDat(4) = Replace(LocalisationDb.GetLng(1058), "(", "") + "(" + tRes.owner + ")" 'freigegeben von
    ElseIf tRes.pms = 2 Then
      lDat(4) = (Replace(LocalisationDb.GetLng(1059), "(", "") + "(" + tRes.owner) + ")" 'freigegeben an
    End If
    lstResLst.Rows.Add(tRes.key, lDat)
  End Sub
  Private Sub Ok_Click()
    Me.isOk = True
    Me.outSelectedList = New ArrayList

    For Each tRows As Common.Controls.SipViewRow In Me.lstResLst.Rows
      If tRows.Cells("colChk").Value = True Then
        Me.outSelectedList.Add(tRows.Key)
      End If
    Next

    Me.Hide()
  End Sub
  Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
    Ok_Click()
  End Sub

  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    ' Hides the form without touching isOk or outSelectedList.
    Me.Hide()
  End Sub

  Private Sub frmResultSet_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    ' Closing by the user is cancelled and the form only hidden, so the same instance can be shown again and
    ' the caller can still read isOk and outSelectedList after the dialog returns.
    If e.CloseReason = System.Windows.Forms.CloseReason.UserClosing Then
      e.Cancel = True
      Me.Hide()
    End If
  End Sub
End Class
