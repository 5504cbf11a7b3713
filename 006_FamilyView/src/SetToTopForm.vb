' Lets the user build an ordered list of CC and type pairs from the documents of the shown
' families. The constructor counts documents per CC into m_ccKdTypeLst, adds a localized extra
' entry, sorts the list and fills lstCC. Selecting a CC lists the types still flagged as available
' on its entry. Moving a type right clears its flag and appends a "CC type" line to lstTop.
' Deleting that line parses it back and sets the flag again. The up and down buttons reorder
' lstTop, and OK or Cancel set the dialog result.
Imports LngSelect


Public Class SetToTopForm
#Region "Globals"
  ''' <summary>
  ''' One entry per distinct CC value. Its AppPublication, Grant and Utility flags mark which types
  ''' can still be moved into lstTop for that CC.
  ''' </summary>
  Private m_ccKdTypeLst As List(Of CCKDType)
#End Region

  Public Sub New(ByVal famView As FamilyViewCtrl)
    ' Dieser Aufruf ist erforderlich.
    InitializeComponent()

    m_ccKdTypeLst = New List(Of CCKDType)
    '------
    'Iterate through all families, get all members and all documents
    For Each aFam As Family In famView.Families
      For Each aMem As Member In aFam.Members
        ' Counts documents per CC by linear search. For example, documents with CC values A, B, A
        ' yield A with count 2 and B with count 1.
        For Each aDoc As Document In aMem.Documents
          Dim bDocHasKindAlready As Boolean = False
          For Each aCCKdType As CCKDType In m_ccKdTypeLst
            If aCCKdType.CC = aDoc.CC Then
              bDocHasKindAlready = True
              aCCKdType.CCCount += 1
              Exit For
            End If
          Next
          If bDocHasKindAlready = False Then
            Dim ccTmp As New CCKDType
            ccTmp.CC = aDoc.CC
            ccTmp.CCCount = 1
            m_ccKdTypeLst.Add(ccTmp)
          End If
        Next
      Next
    Next

    'other
    Dim ccType As New CCKDType
    ccType.CC = LngSelect.LocalisationDb.GetLng(2843)
    ' The extra entry has no documents, so its count is zero before sorting.
    ccType.CCCount = 0
    m_ccKdTypeLst.Add(ccType)

    'Sort Doctypelist according to occurance
    m_ccKdTypeLst.Sort(New CCKDTypeSorting())
    For Each aCCKD As CCKDType In m_ccKdTypeLst
      Me.lstCC.Items.Add(aCCKD.CC)
    Next

    'Fill CC list
    lstCC.SelectedIndex = 0

    Me.Text = LngSelect.LocalisationDb.GetLng(2845)
  End Sub


  Private Sub lstCC_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCC.SelectedIndexChanged
    ' Rebuilds lstType from the flags of the matching entry, in the fixed order publication,
    ' grant, utility.
    Me.lstType.Items.Clear()
    Dim strCC As String = CStr(lstCC.Items(lstCC.SelectedIndex))
    For Each aCCKDType As CCKDType In m_ccKdTypeLst
      If aCCKDType.CC = strCC Then
        If aCCKDType.AppPublication = True Then
          lstType.Items.Add(LngSelect.LocalisationDb.GetLng(2839))
        End If
        If aCCKDType.Grant = True Then
          lstType.Items.Add(LngSelect.LocalisationDb.GetLng(2841))
        End If
        If aCCKDType.Utility = True Then
          lstType.Items.Add(LngSelect.LocalisationDb.GetLng(2842))
        End If
      End If
    Next
    If lstType.Items.Count > 0 Then
      Me.lstType.SelectedIndex = 0
    End If

  End Sub

  Private Sub btnMoveRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveRight.Click
    ' Nothing moves unless both a CC and a type are selected.
    If lstCC.SelectedItem Is Nothing Or lstType.SelectedItem Is Nothing Then
      Return
    End If
    Dim strCC As String = CStr(lstCC.Items(lstCC.SelectedIndex))
    For Each aCCKDType As CCKDType In m_ccKdTypeLst
      If aCCKDType.CC = strCC Then
        If lstType.Items(lstType.SelectedIndex) = LngSelect.LocalisationDb.GetLng(2839) Then
          aCCKDType.AppPublication = False
        End If
        If lstType.Items(lstType.SelectedIndex) = LngSelect.LocalisationDb.GetLng(2841) Then
          aCCKDType.Grant = False
        End If
        If lstType.Items(lstType.SelectedIndex) = LngSelect.LocalisationDb.GetLng(2842) Then
          aCCKDType.Utility = False
        End If
        Exit For
      End If
    Next
    ' The line is the CC, a space, then the type text. btnDel splits at the first space, so this
    ' round trip only works when the CC text has no space.
    lstTop.Items.Add(lstCC.Items(lstCC.SelectedIndex) & " " & lstType.Items(lstType.SelectedIndex))
    ' Clearing the flag and removing the item keep the same type from being added twice for this
    ' CC until its line is deleted from lstTop.
    lstType.Items.Remove(lstType.Items(lstType.SelectedIndex))
    Me.lstType.Refresh()
  End Sub

  Private Sub btnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
    ' Index 0 has no predecessor, and -1 means nothing is selected, so both are skipped.
    If lstTop.SelectedIndex >= 1 Then
      Dim objZwi As Object = lstTop.Items.Item(lstTop.SelectedIndex - 1)
      Dim obj As Object = lstTop.Items.Item(lstTop.SelectedIndex)
      lstTop.Items.Item(lstTop.SelectedIndex - 1) = obj
      lstTop.Items.Item(lstTop.SelectedIndex) = objZwi
    End If
  End Sub

  Private Sub btnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
    ' Skips the case where nothing is selected (-1) and the case where the last item is selected,
    ' which has no successor.
    If lstTop.SelectedIndex >= 0 AndAlso lstTop.SelectedIndex <> lstTop.Items.Count - 1 Then
      Dim objZwi As Object = lstTop.Items.Item(lstTop.SelectedIndex + 1)
      Dim obj As Object = lstTop.Items.Item(lstTop.SelectedIndex)
      lstTop.Items.Item(lstTop.SelectedIndex + 1) = obj
      lstTop.Items.Item(lstTop.SelectedIndex) = objZwi
    End If
  End Sub

  Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
    If lstTop.SelectedIndex >= 0 Then
      Dim str As String = CStr(lstTop.Items(lstTop.SelectedIndex))
      ' For example, "US Grant" splits into strCC "US" and strKDType "Grant".
      Dim strCC As String = str.Substring(0, str.IndexOf(" ", 0))
      Dim strKDType As String = str.Substring(str.IndexOf(" ", 0) + 1, str.Length - (str.IndexOf(" ", 0) + 1))

      ' Setting the flag back makes the type appear again in lstType for that CC.
      For Each aCCKDType As CCKDType In m_ccKdTypeLst
        If aCCKDType.CC = strCC Then
          If strKDType = LngSelect.LocalisationDb.GetLng(2839) Then
            aCCKDType.AppPublication = True
          End If
          If strKDType = LngSelect.LocalisationDb.GetLng(2841) Then
            aCCKDType.Grant = True
          End If
          If strKDType = LngSelect.LocalisationDb.GetLng(2842) Then
            aCCKDType.Utility = True
          End If
          Exit For
        End If
      Next
      lstTop.Items.Remove(lstTop.Items(lstTop.SelectedIndex))
      Me.lstCC.SelectedIndex = 0
      Me.lstCC.SelectedItem = strCC
      ' Setting SelectedItem to an already selected CC raises no event, so the handler is called
      ' directly to refresh lstType.
      lstCC_SelectedIndexChanged(lstCC, EventArgs.Empty)
    End If
  End Sub


  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    ' Cancel returns Abort, not DialogResult.Cancel, so callers must test for Abort.
    Me.DialogResult = Windows.Forms.DialogResult.Abort
    Me.Close()
  End Sub

  Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
    Me.DialogResult = Windows.Forms.DialogResult.OK
    Me.Close()
  End Sub
End Class
