Imports Common
Imports System.Windows.Forms

''' <summary>
''' Single shared wrapper around a status strip. Init must run before SetProgressValue, which uses
''' statBar without a Nothing check.
''' </summary>
Public Class StatusViewer
  Private Shared _instance As StatusViewer
  ''' <summary>
  ''' Each value other than JUSTSET is used directly as an index into statBar.Items, so the enum
  ''' order must match the item order of the strip.
  ''' </summary>
  Public Enum typeStat
    JUSTSET = -1
    status = 0
    targetdb = 1
    SrchResult = 2
    Loaded = 3
    Displayed = 4
    selected = 5
  End Enum

  Private statBar As System.Windows.Forms.StatusStrip = Nothing

  ''' <summary>
  ''' Construtor, just as default
  ''' </summary>
  Private Sub New()
  End Sub

  ''' <summary>
  ''' Returns the single instance of this class
  ''' </summary>
  Public Shared ReadOnly Property Instance() As StatusViewer
    Get
      If _instance Is Nothing Then
        _instance = New StatusViewer()
      End If
      Return _instance
    End Get
  End Property
  ''' <summary>
  ''' Initiates local variables
  ''' </summary>
  ''' <param name="iStatBar"></param>
  ''' <remarks></remarks>
  Public Sub Init(ByVal iStatBar As StatusStrip)
    statBar = iStatBar
    ' Items 0 and 1 are hidden while the process service is active.
    If VelneZa.User.Login.ActiveUser.IsProcessServiceActive Then
      statBar.Items(0).Visible = False
    End If
    If VelneZa.User.Login.ActiveUser.IsProcessServiceActive Then
      statBar.Items(1).Visible = False
    End If
  End Sub

  Public Sub SetProgressValue(ByVal cnt As Integer, ByVal s As VelneZa.SipPatentMember.ReadStatus)
    ' Invoke is synchronous, so a worker thread waits until the UI thread has updated the bar.
    If statBar.InvokeRequired Then
      statBar.Invoke(New MethodInvoker(Sub() INVOKE_SetProgressValue(cnt, s)))
    Else
      Me.INVOKE_SetProgressValue(cnt, s)
    End If
  End Sub

  ''' <summary>
  ''' Updates the status toolbar with loading progress 
  ''' </summary>
  ''' <param name="cnt">the loading progress 0-100 </param>
  ''' <remarks></remarks>
  Public Sub INVOKE_SetProgressValue(ByVal cnt As Integer, ByVal s As VelneZa.SipPatentMember.ReadStatus)
    ' Other ReadStatus values leave the bar unchanged. Items(0) must be a SipToolStripProgressBar,
    ' or the cast throws.
    If s = VelneZa.SipPatentMember.ReadStatus.read Then
      DirectCast(statBar.Items(0), Common.Controls.SipToolStripProgressBar).GreenPercent = cnt
    ElseIf s = VelneZa.SipPatentMember.ReadStatus.notrelevant Then
      DirectCast(statBar.Items(0), Common.Controls.SipToolStripProgressBar).RedPercent = cnt
    End If
  End Sub

  Public Sub SetResultCount(ByVal docCnt As Long, ByVal memCnt As Long, ByVal famCnt As Long)
    Dim txt As String = LngSelect.My.Resources.strings.result & ": "

    ' The breakdown needs both docCnt and famCnt above zero. For example, 120, 300, 80 shows all
    ' three counts, while docCnt 0 shows only memCnt, 300.
    If docCnt > 0 And famCnt > 0 Then
      txt &= common.Tools.Text.FormatNum(docCnt) & " " & LngSelect.My.Resources.strings.documents & "; "
      txt &= common.Tools.Text.FormatNum(memCnt) & " " & LngSelect.My.Resources.strings.sippatents & "; "
      txt &= common.Tools.Text.FormatNum(famCnt) & " " & LngSelect.My.Resources.strings.families
    Else
      txt &= common.Tools.Text.FormatNum(memCnt)
    End If
    SetStatText(typeStat.SrchResult, txt)
  End Sub
  ''' <summary>
  ''' Sets status text
  ''' </summary>
  ''' <param name="statText">Status text</param>
  ''' <param name="txtType">One of typeStat enumerated values. The status toolbar item that should be affected</param>
  ''' <remarks>This function should be used because of synchronization of status toolbar</remarks>
  Public Sub SetText(ByVal statText As String, ByVal mouseWait As Boolean, Optional ByVal txtType As typeStat = typeStat.JUSTSET, Optional ByVal prgVal As Long = 0)
    ' With no status strip nothing happens, not even the cursor change.
    If statBar Is Nothing = False Then
      ' Any error below, the Throw for SrchResult included, jumps to errhandler and skips
      ' SetStatText. The caller sees no exception and the text stays as it was.
      On Error GoTo errhandler
      If mouseWait Then
        Cursor.Current = Cursors.WaitCursor
      Else
        Cursor.Current = Cursors.Arrow
      End If
      Select Case txtType
        Case typeStat.JUSTSET
          ' -1 is no item index, so JUSTSET writes to the status item.
          txtType = typeStat.status
        Case typeStat.SrchResult
          ' Real result counts go through SetResultCount. Here only Nothing or "0" passes.
          If String.IsNullOrEmpty(statText) = False AndAlso statText <> "0" Then
            Throw New InvalidOperationException("This call is not allowed (typeStat.SrchResult)")
          End If
          ' Convert.ToInt64 turns Nothing into 0 but throws on an empty string, which ends at
          ' errhandler.
          statText = LngSelect.My.Resources.strings.result & ": " & common.Tools.Text.FormatNum(Convert.ToInt64(statText))
        Case typeStat.Loaded
          ' IsNumeric also accepts text such as "2.5", which Convert.ToInt64 rejects, so such text
          ' sets nothing.
          If IsNumeric(statText) Then
            statText = LngSelect.My.Resources.strings.loaded & ": " & common.Tools.Text.FormatNum(Convert.ToInt64(statText))
          End If
        Case typeStat.Displayed
          If IsNumeric(statText) Then
            statText = LngSelect.My.Resources.strings.displayed & ": " & common.Tools.Text.FormatNum(Convert.ToInt64(statText))
          End If

        Case typeStat.selected
          If IsNumeric(statText) Then
            statText = LngSelect.My.Resources.strings.selected & ": " & common.Tools.Text.FormatNum(Convert.ToInt64(statText))
          End If
      End Select
      SetStatText(txtType, statText)
errhandler:
    End If
  End Sub
  ''' <summary>
  ''' Used to set empty string, 
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub ClearText()
    Cursor.Current = Cursors.Arrow
    SetStatText(typeStat.status, "")
  End Sub

  ''' <summary>
  ''' Synchronizes setting of the status text
  ''' </summary>
  ''' <param name="idx">Selects which status toolbar item that should be affected</param>
  ''' <param name="inText">Text to set</param>
  ''' <remarks></remarks>
  Private Sub SetStatText(ByVal idx As Integer, ByVal inText As String)
    ' Errors, such as an index outside statBar.Items, are reported and not rethrown.
    Try
      If statBar Is Nothing = False Then
        If statBar.InvokeRequired Then
          statBar.Invoke(New MethodInvoker(Sub() SetItemText(idx, inText)))
        Else
          Me.SetItemText(idx, inText)
        End If
      End If
    Catch ex As Exception
      Common.Diagnostics.ErrorReporting.ReportError(ex)
    End Try
  End Sub

  Private Sub SetItemText(ByVal idx As Integer, ByVal inText As String)
    statBar.Items(idx).Text = inText
  End Sub

End Class
