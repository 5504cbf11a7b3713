' Opens a result-set-based search from a menu action. StartRstSetSearchDialog takes the base form
' from GetBaseForm and reuses it when it is one of the three Dri search dialogs. Otherwise it
' creates a new SearchDialogDa tied to a result base built from that form. The window-layout menu
' item is held in a WithEvents field that SetWindowsLayoutToToolStripMenuItem assigns.
Imports document
Imports DownloadArea.Common
Imports DownloadArea.DownloadDocument
Imports InavOptions
Imports InAVBasics
Imports Common.Types.TypeResult
Imports VelneZa.Transaction

Imports DownloadArea.XusltoTree2007
Imports VelneZa.User

Imports DownloadArea.IpcClassLib

Imports RentaRia

Imports document.OLEService

Imports Common.Types
Imports DownloadArea.DownLoadCommon
Imports Common.Notification
Imports Common.Types.DownLoad
Imports Common.Strings
Imports BELTETO.TXT
Imports SearchArea
Imports InavOptions.Win32

Partial Public Class DAMenuHandler
  Private WithEvents TsmiWinodwLayout As ToolStripMenuItem
#Region "#region Search"

#Region "#region Search In RstSet"
  Public Sub StartRstSetSearchDialog(ByVal vInt As ULong)

    Dim actRstBunch As DockContent
    Dim sDA As SearchDialogDA
    Dim SDriBase As SearchDialogDriBase
    Dim BaseForm As Form
    Dim wType As InfoWindowType
    Dim winSetup As DAwinSetup
    Dim DARstBunch As RstBunch

    Dim isNewSearch As Boolean = True
    ' Only values 1 and 2 are handled; any other value falls through, and the method does nothing.
    Select Case vInt
    Case 1, 2
      If vInt = 1 Then
        'if search window is already open (from initial search but not from main menu)
        'no new search window should be opend 
        ' but a new search should be started
        '+ create new branch
        'IN deffinedBaseForm there the current searchWindows is returned
        BaseForm = GetBaseForm(True)
      Else
        wType = InfoWindowType.StdSearchWin
        BaseForm = GetBaseForm(True)
      End If

      Select Case True
        Case TypeOf BaseForm Is SearchDriFamilyDialog, TypeOf BaseForm Is SearchDriFullTextDialog, TypeOf BaseForm Is SearchDriAdvancedDialog

          SDriBase = DirectCast(BaseForm, SearchDialogDriBase)
          'when coming from selected result bunch in search
          If vInt = 1 Then
            actRstBunch = SDriBase.SearchObject.resbase
            ' Leaves without opening anything unless the dialog holds a result base flagged
            ' isBase.
            If actRstBunch Is Nothing OrElse Not CType(actRstBunch, ResultBaseClass).isBase Then
              Exit Sub
            End If
            fillSDriwithRstSetVals(SDriBase, actRstBunch)

          End If

          ' An existing Dri dialog is reused in place, so this path creates no new window.
          SDriBase.ActivateInCurSearchWin()
          SDriBase.SearchObject.displayInternetSearch()
          SDriBase.SearchObject.SearchWindowStatusRstBased()
          Exit Sub
      End Select


      sDA = New SearchDialogDa
      BaseForm = GetBaseForm(True)
      SDriBase = sDA
      'when coming from selected result bunch in search
      If vInt = 1 Then
        ' DirectCast needs BaseForm to be a SearchDialogDa here and an InsightScopePatFamDialog in
        ' the other branch; any other form throws InvalidCastException.
        actRstBunch = DirectCast(BaseForm, SearchDialogDa).SearchObject.resbase
        If actRstBunch Is Nothing OrElse Not CType(actRstBunch, ResultBaseClass).isBase Then
          Exit Sub
        End If
      Else
        DARstBunch = DirectCast(BaseForm, InsightScopePatFamDialog).InsightScope1.SelectedResultBunch
        ' Exactly one non-null id is required, so an empty selection or a multi-selection starts
        ' nothing.
        If DARstBunch Is Nothing OrElse DARstBunch.id Is Nothing OrElse DARstBunch.id.Count <> 1 OrElse DARstBunch.id(0) Is Nothing Then
          Exit Sub
        End If
        actRstBunch = New ResultBaseClass(DARstBunch, CType(BaseForm, InsightScopePatFamDialog).InsightScope1)
        CType(actRstBunch, ResultBaseClass).DARefOffspring = DARstBunch
      End If
      ' Links the result base and the new dialog's search object to each other before DAwinSetup
      ' receives them. TryCast passes Nothing as the last argument when the base form is not an
      ' InsightScopePatFamDialog.
      CType(actRstBunch, ResultBaseClass).Search = SDriBase.SearchObject
      sDA.SearchObject.resbase = actRstBunch
      winSetup = New DAwinSetup(sDA, DirectCast(InfoWinOwnSearch, InfoWindowType), actRstBunch, TryCast(BaseForm, InsightScopePatFamDialog))
      Exit Sub
  End Select


End Sub


#End Region
#End Region


  ''' <summary>
  ''' Replaces any earlier item held in the WithEvents field.
  ''' </summary>
  Public Sub SetWindowsLayoutToToolStripMenuItem(ByVal iTsmi As ToolStripMenuItem)
    TsmiWinodwLayout = iTsmi
  End Sub

  Private Sub TsmiWinodwLayoutClick(ByVal sender As Object, ByVal e As System.EventArgs)

  End Sub

  Public Sub ChangeDropDownItemsWindowsLayout()

      Dim tsMi As New ToolStripMenuItem()

  End Sub


End Class
