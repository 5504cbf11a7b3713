' Wraps the open/save search form and the standard file dialogs behind one class, choosing between
' them by the storage location fixed in the constructor. For file locations it uses SaveFileDialog
' or OpenFileDialog filtered to .isf files; for other locations it drives one shared
' FormOpenSaveSearch instance. Saving is modal and reports its result through ByRef arguments and
' the return value. Opening is asynchronous and reports the chosen search only through the
' SearchSelected event, which is raised directly for files and relayed from the form otherwise.
Imports System.IO
Imports System.Threading
Imports IxsaLix
Imports IxsaLix.Tools
Imports IxsaLix.Types

Public Class SaveSearchDialog
    ''' <summary>
    ''' One form instance is reused across calls; WithEvents lets its SearchSelected event reach the
    ''' relay handler below.
    ''' </summary>
    Private WithEvents mFormSearch As New FormOpenSaveSearch

    Public Event SearchSelected(ByVal sObj As IxsaLix.Types.Search.Object, ByVal t As FormOpenSaveSearch.SearchSelectType)
    Private mLocation As Types.Search.Location = IxsaLix.Types.Search.Location.NONE

    Public Sub New(ByVal location As Types.Search.Location)
        mLocation = location
    End Sub

    Public Property ShowLocation As Boolean
        Get
            Return mFormSearch.ShowLocation
        End Get
        Set(value As Boolean)
            mFormSearch.ShowLocation = value
        End Set
    End Property

    ''' <summary>
    ''' ByRef outputs are written only on success: filePath for file locations, newName and possibly
    ''' idToReplace otherwise. idToReplace keeps its old value unless the user chose to replace an
    ''' existing search.
    ''' </summary>
    Public Function ShowSave(ByRef newName As String, ByRef doReplace As Boolean, ByRef idToReplace As Integer, Optional ByRef filePath As String = "", Optional ByVal defaultSelSearchNme As String = "")
        Dim bIsOk As Boolean = False

        If mLocation = Types.Search.Location.LOC_FILE Then
            Dim saveFD As New SaveFileDialog
            Dim dRes As DialogResult = Windows.Forms.DialogResult.Cancel
            saveFD.DefaultExt = ".isf"
            saveFD.Filter = "Invention Navigator Search File | *.isf"
            dRes = saveFD.ShowDialog()
            If (dRes = Windows.Forms.DialogResult.OK) Then
                filePath = saveFD.FileName
                bIsOk = True
            End If

        Else

            ' Calling ShowDialog on a form that is already visible throws
            ' InvalidOperationException, so an open instance is hidden first.
            If mFormSearch.Visible Then
                mFormSearch.Hide()
            End If
            mFormSearch.Init(FormOpenSaveSearch.ShowType.save, mLocation)
            ' Forces the location selector on for saving, overriding whatever ShowLocation was set
            ' to.
            mFormSearch.ShowLocation = True
            mFormSearch.defaultSelSearchName = defaultSelSearchNme
            mFormSearch.ShowDialog(SearchAreaDialog.Default)
            If (mFormSearch.isOK) Then
                If Me.mFormSearch.replaceSelection Then
                    idToReplace = mFormSearch.SelectedSearch.id
                End If
                newName = Me.mFormSearch.SelectedSearch.name
                bIsOk = True
            End If

        End If
        Return bIsOk
    End Function

    Public Sub ShowOpen()
        If (mLocation = IxsaLix.Types.Search.Location.LOC_FILE) Then
            ' The file dialog needs a single-threaded apartment, so it runs on a new STA thread
            ' and ShowOpen returns at once without waiting for the choice.
            Dim t As New Thread(AddressOf TH_OpenFile)
            t.SetApartmentState(ApartmentState.STA)
            t.Start()
        Else
            If mFormSearch.Visible Then
                mFormSearch.Hide()
            End If
            mFormSearch.Init(FormOpenSaveSearch.ShowType.open, mLocation)
            ' Modeless: the choice arrives later through the form's SearchSelected event.
            mFormSearch.Show(SearchAreaDialog.Default)
        End If
    End Sub


    <STAThread()>
    Private Sub TH_OpenFile()
        Try
            Dim filedlg As New OpenFileDialog()
            filedlg.CheckFileExists = True
            filedlg.Multiselect = False
            filedlg.DefaultExt = ".isf"
            filedlg.Filter = "Invention Navigator Search File | *.isf"

            Dim dres As DialogResult = filedlg.ShowDialog()
            If (dres = Windows.Forms.DialogResult.OK) Then
                ' Raised on the worker thread, so handlers that touch controls must marshal back
                ' to the UI thread.
                RaiseEvent SearchSelected(SearchIO.SearchObjectFromFile(filedlg.FileName), FormOpenSaveSearch.SearchSelectType.Open)
            End If
        Catch ex As Exception
            ' Any failure, including reading the chosen file, is reported and shown here, so no
            ' exception escapes the worker thread.
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub


    Private Sub FormSearch_SearchSelected(ByVal sObj As Types.Search.Object, ByVal t As FormOpenSaveSearch.SearchSelectType) Handles mFormSearch.SearchSelected
        RaiseEvent SearchSelected(sObj, t)
    End Sub

End Class
