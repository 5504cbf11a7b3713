Imports Common.Controls
Imports LngSelect
Imports VelneZa
Imports VelneZa.User.Login
Imports VelneZa.Tasks.TaskList
Imports System.Drawing

Public Class SipResultListContextMenu
    Inherits SipContextMenu
    ''' <summary>
    ''' Images keyed by read status value. Show reads keys 0, 8 and 24 outside its Try, so these
    ''' must be added before the menu is shown, or the dictionary throws KeyNotFoundException.
    ''' </summary>
    Private readStatImageList As New Dictionary(Of Integer, Image)
    ''' <summary>
    ''' Klasse zur Überschreibung von Eigenschaften (generisches Problem)
    ''' </summary>
    ''' <remarks></remarks>
    Private Class DocStatMenuItem
        Inherits LngSelect.LocalisedControls.ToolStripMenuItem
        Public Property DocStat() As SipPatentMember.ReadStatus
        Public Sub New(lng As Long, img As Image, stat As SipPatentMember.ReadStatus)
            lngId = lng
            Image = img
            DocStat = stat
        End Sub
    End Class

    ''' <summary>
    ''' Both copy items are DocStatMenuItem with status wichtig, so ItemClicked has to exclude them
    ''' by caption.
    ''' </summary>
    Private WithEvents _copyAllItems As DocStatMenuItem

    Private WithEvents _copySelectedRows As DocStatMenuItem

    ''' <summary>
    ''' Konfiguriert das Kontextmenü (sowie Eigenschaften, die Sichtbarkeit vom Lesestatus abhängig macht)
    ''' Anschließend wird das Kontextmenü angzeigt
    ''' </summary>
    ''' 
    Public Shadows Sub Show(control As Control, position As Point, inTask As Tasks.Task)
        ' The menu is built and shown only in Regular start mode; in any other mode nothing appears.
        If StartMode = VelneZa.User.InavStartType.Regular Then
            ' The items are rebuilt on every show. Reassigning the WithEvents fields moves the
            ' Click handlers to the new copy items.
            Items.Clear()

            Items.Add(New DocStatMenuItem(2014, readStatImageList(0), SipPatentMember.ReadStatus.unread))
            Items.Add(New DocStatMenuItem(2013, readStatImageList(8), SipPatentMember.ReadStatus.read))
            Items.Add(New DocStatMenuItem(2400, readStatImageList(24), SipPatentMember.ReadStatus.notrelevant))
            Items.Add(New ToolStripSeparator())

            Try
                _copySelectedRows = New DocStatMenuItem(705, My.Resources.copy, SipPatentMember.ReadStatus.notrelevant)
                _copyAllItems = New DocStatMenuItem(7180, My.Resources.copy, SipPatentMember.ReadStatus.notrelevant)
                Items.Add(_copySelectedRows)
                Items.Add(_copyAllItems)

                MyBase.Show(control, position)
            Catch ex As Exception
            End Try
            
        End If
    End Sub

    Private Sub _copyAllItems_Click(sender As Object, e As EventArgs) Handles _copyAllItems.Click
        ' The menu is closed before copying, so it does not stay open while the rows load.
        Close()
        Try
            CopyAllItems.Instance.GetRowsToCopy()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub _copySelectedRows_Click(sender As Object, e As EventArgs) Handles _copySelectedRows.Click
        Close()
        Try
            MeGlob.Glob1.FormOverView.ctrlDwnldLst.CopySelectedRows()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' wird immer aufgerufen, wenn ein Item aus dem Kontextmenü geklickt wurde
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SipResultListContextMenu_ItemClicked(ByVal sender As Object, ByVal srcCtrl As Control, ByVal e As ToolStripItemClickedEventArgs) Handles MyBase.ItemClicked
        ' The captions are compared with localised texts 7180 and 705. Without this, clicking a
        ' copy item would also set the selected members to not relevant.
        If TypeOf e.ClickedItem Is DocStatMenuItem AndAlso Not e.ClickedItem.Text = LngSelect.LocalisationDb.GetLng(7180) AndAlso Not e.ClickedItem.Text = LngSelect.LocalisationDb.GetLng(705) Then
            SetMemStat(TryCast(e.ClickedItem, DocStatMenuItem))
        End If
    End Sub

    ''' <summary>
    ''' Setzt den Status der familienmitglieder, welche im Kontextmenü ausgewählt wurden
    ''' Anschliessend wird der Status in der Downloadlist und in den Reitern aktualisiert
    ''' </summary>
    ''' <param name="itm"></param>
    ''' <remarks></remarks>
    Private Sub SetMemStat(itm As DocStatMenuItem)
        ' Applies to all currently selected member ids, then refreshes the list and tabs.
        MeGlob.Glob1.SetMemStat(MeGlob.Glob1.FormOverView.GetSelMemIds(), itm.DocStat)
        MeGlob.Glob1.FormOverView.RefreshStatus()
    End Sub

    ''' <summary>
    ''' Lesestatusicon dem Kontextmenu hinzufügen, wenn es noch nicht existiert
    ''' </summary>
    ''' <param name="key"></param>
    ''' <param name="inImage"></param>
    ''' <remarks></remarks>

    Public Sub AddReadStatImage(key As Integer, inImage As Image)
        ' The first image for a key wins, and later ones are ignored.
        If Not readStatImageList.ContainsKey(key) Then
            readStatImageList.Add(key, inImage)
        End If
    End Sub
End Class
