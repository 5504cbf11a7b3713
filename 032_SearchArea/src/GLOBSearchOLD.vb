''' <summary>
''' Deletes a search through InGlobSearch.DeleteSearch, initialising the component the same way
''' GLOBSearchNEW does. The id is negated before the call. On failure, the raw response string is
''' shown in an OK dialog.
''' </summary>
Public Class GLOBSearchOLD
  Private Shared Function InitGlobSearchObject(ByRef outGlobSearchObject As InGlobSearch.Itf) As Boolean
    Dim success As Boolean = False
    Try
      outGlobSearchObject = New InGlobSearch.Itf
      If outGlobSearchObject Is Nothing Then Return False
      Dim _searchDB As String = MeGlob.Glob.SearchDbPath
      outGlobSearchObject.Init(_searchDB, MeGlob.Glob.User.Id)
      success = True
    Catch ex As Exception
      Common.Diagnostics.ErrorReporting.ReportError(ex)
      success = False
    End Try

    Return success
  End Function

  Public Shared Function RemoveSearch(ByVal inSearchId As Long) As Boolean
    Dim searchObj As InGlobSearch.Itf = Nothing
    Dim xmlString As String = ""
    Dim hasBeenRemoved As Boolean = False

    If InitGlobSearchObject(searchObj) Then
      ' Passing id 5 sends -5. A failed initialisation returns False without showing a dialog.
      hasBeenRemoved = searchObj.DeleteSearch(-inSearchId, xmlString)

      If Not hasBeenRemoved Then
        Dim db As New Common.Forms.DialogBox
        db.ShowOk(xmlString)
      End If
    End If

    Return hasBeenRemoved
  End Function
End Class
