' Defines message objects derived from EventValue that carry payloads such as text, lists,
' document numbers, page images, progress and enable/checked states, most of them naming their
' target control through the inherited Control member. It also defines a Translation class that
' polls a server for a document translation on a background thread. Translation raises
' GotTranslation with each unfinished result, then once more with the final outcome, until the
' server reports success, returns an error, the caller cancels, or three minutes pass.
Imports Common.Controls
Imports Common.Diagnostics

''' <summary>
''' Text-change message that identifies its target control by a name string rather than a control
''' reference; Color stays black unless a color constructor is used.
''' </summary>
Public Class TextChangeValue
    Inherits EventValue

    Public Text As String = ""
    Public Color As Drawing.Color = Drawing.Color.Black
    Public Links As New LinkList
    ''' <summary>
    ''' Stays False unless one of the two constructors that take the flag is called.
    ''' </summary>
    Public _bIsToolStripControl As Boolean

    Public Sub New(inText As String, inCtrl As String)
        Text = inText
        Control = inCtrl
    End Sub

    Public Sub New(inText As String, inCtrl As String, inColor As Drawing.Color)
        Text = inText
        Control = inCtrl
        Color = inColor
    End Sub

    Public Sub New(inText As String, inCtrl As String, bIsToolStripControl As Boolean)
        Text = inText
        Control = inCtrl
        _bIsToolStripControl = bIsToolStripControl
    End Sub 'New

    ''' <summary>
    ''' Construktor
    ''' </summary>
    ''' <param name="inText">Text zur Anzeige</param>
    ''' <param name="inCtrl">Control, das angesprochen werden soll</param>
    ''' <param name="inColor">Vordergrundfarbe</param>
    Public Sub New(inText As String, inCtrl As String, inColor As Drawing.Color, bIsToolStripControl As Boolean)
        Text = inText
        Control = inCtrl
        Color = inColor
        _bIsToolStripControl = bIsToolStripControl
    End Sub

    ''' <summary>
    ''' Appends without checking for duplicates, so the same id can appear twice, unlike
    ''' ListAddValue.Add.
    ''' </summary>
    Public Sub AddLink(id As Long, txt As String)
        Links.Add(New Link(id, txt))
    End Sub 'AddLink

End Class 'TextChangeValue

''' <summary>
''' List message mapping ids to display texts; Selected stays -1 when no selection is given.
''' </summary>
Public Class ListAddValue
    Inherits EventValue

    Public List As New Dictionary(Of Long, String)
    Public Selected As Long = -1

    Public Sub New(inControl As String)
        Control = inControl
    End Sub

    Public Sub New(inControl As String, inList As Dictionary(Of Long, String))
        Control = inControl
        ' Stores the caller's dictionary itself, so later changes the caller makes to it show up
        ' in this message.
        List = inList
    End Sub

    Public Sub New(inControl As String, inList As Dictionary(Of Long, String), selItm As Long)
        Control = inControl
        List = inList
        Selected = selItm
    End Sub

    Public Sub Add(inId As Long, inVal As String)
        ' Keeps the first text for an id: Add(5, "a") followed by Add(5, "b") leaves "a".
        If Not List.ContainsKey(inId) Then List.Add(inId, inVal)
    End Sub 'Add

End Class 'ListAddValue

Public Class DocNoValue
    Inherits EventValue

    Public FullDocNo As String = ""

    Public LsText As String = ""
    Public LsColor As Drawing.Color = Drawing.Color.Black
    ''' <summary>
    ''' Ls starts as NotSet and DocId as 0, but the only constructor overwrites both.
    ''' </summary>
    Public Ls As VelneZa.LSType = VelneZa.LSType.NotSet
    Public DocId As Long = 0

    Public Sub New(inControl As String, inDocNo As String, inLsText As String, inLsColor As Drawing.Color, inLs As VelneZa.LSType, inDocId As Long)
        Control = inControl
        FullDocNo = inDocNo
        LsText = inLsText
        LsColor = inLsColor
        Ls = inLs
        DocId = inDocId
    End Sub

End Class

Public Class FullTextChangeValue
    Inherits EventValue
    Public FullText As New FullTextInfo
    Public Sub New(inFT As FullTextInfo)
        FullText = inFT
    End Sub
End Class

Public Class PagesLoadedValue
    Inherits EventValue

    ''' <summary>
    ''' Holds one byte array per entry, together with the PageStart and PageEnd range set by the
    ''' constructor.
    ''' </summary>
    Public Pages As Byte()()

    Public PageStart As Integer = 0  'Startseite
    Public PageEnd As Integer = 0 'Endseite

    Public Sub New(pgFrom As Integer, pgTo As Integer, img As Byte()())
        PageStart = pgFrom
        PageEnd = pgTo
        Pages = img
    End Sub 'New

End Class 'PagesLoadedValue

''' <summary>
''' Only one of Image or ImageObject is filled, depending on the constructor, and the other stays
''' Nothing; the page-only constructor leaves both empty and PageCount at -1.
''' </summary>
Public Class ImageChangeValue
    Inherits EventValue

    Public Image As Byte()
    Public ImageObject As System.Drawing.Image
    Public Page As Integer = -1
    Public PageCount As Integer = -1
    Public bIsPictureNotAvailable As Boolean = False

    Public Sub New(inPage As Integer)
        Page = inPage
    End Sub

    Public Sub New(inImage As Byte(), inPage As Integer, inPageCount As Integer, bImageAvailable As Boolean)
        Image = inImage
        Page = inPage
        PageCount = inPageCount
        ' Stores the inverse of the argument: passing bImageAvailable True gives
        ' bIsPictureNotAvailable False.
        bIsPictureNotAvailable = (bImageAvailable = False)
    End Sub 'New

    Public Sub New(inImage As System.Drawing.Image, inPage As Integer, inPageCount As Integer, bImageAvailable As Boolean)
        ImageObject = inImage
        Page = inPage
        PageCount = inPageCount
        bIsPictureNotAvailable = (bImageAvailable = False)
    End Sub 'New

End Class

Public Class ProgressValue
    Inherits EventValue

    Public Value As Integer = 0
    Public Max As Integer = 0
    Public IsFailedOrCancelled As Boolean = False
    Public Sub New(inVal As Integer, inMax As Integer, inIsCancelled As Boolean)
        Value = inVal
        Max = inMax
        ' The cancel argument fills IsFailedOrCancelled, so callers use it for failures as well.
        IsFailedOrCancelled = inIsCancelled
    End Sub

End Class 'ProgressValue

Public Class SetPDFValue
    Inherits EventValue

    Public Action As Integer = 0
    Public Sub New(inAct As Integer)
        Action = inAct
    End Sub

End Class 'SetPDFValue

Public Class ImageAvailableValue
    Inherits EventValue

    Public IsAvailable As Boolean = False
    Public Sub New(inIsAvailable As Boolean)
        IsAvailable = inIsAvailable
    End Sub

End Class 'ImageAvailableValue

Public Class DocNoIcoValue
    Inherits EventValue

    Public Value As Long = -1
    Public Icon As Drawing.Image = Nothing
    Public Text As String = ""

    Public Sub New(inVal As Long, inIco As Drawing.Image, inText As String)
        Value = inVal
        Icon = inIco
        Text = inText
    End Sub

End Class 'DocNoIcoValue

Public Class SetMosaicZoomEnabledValue
    Inherits EventValue

    Public Enabled As Boolean = False
    Public Sub New(isEnabled As Boolean)
        Enabled = isEnabled
    End Sub

End Class 'SetMosaicZoomEnabledValue

Public Class SetTransStatusValue
    Inherits EventValue

    Public Status As Boolean
    Public ErrMsg As String
    Public Doc As String

    Public Sub New(inStat As Boolean, inErrMsg As String, inDoc As String)
        Status = inStat
        ErrMsg = inErrMsg
        Doc = inDoc
    End Sub

End Class 'SetTransStatusValue

''' <summary>
''' Starts with an empty list that the creator fills after construction.
''' </summary>
Public Class SetDocCmtStatVal
    Inherits EventValue

    Public StatusList As New List(Of Long)

    Public Sub New()
    End Sub
End Class 'SetDocCmtStatVal

Public Class SetHasLinkVal
    Inherits EventValue

    Public HasLink As Boolean = False

    Public Sub New(inHasLink As Boolean)
        HasLink = inHasLink
    End Sub
End Class

''' <summary>
''' Has no constructor taking values, so both flags are set after creation and otherwise remain
''' False.
''' </summary>
Public Class MemStatValue
    Inherits EventValue

    Public IsRead As Boolean = False
    Public IsNotRel As Boolean = False
End Class 'MemStatValue

Public Class SetControlEnabledVal
    Inherits EventValue

    Public IsEnabled As Boolean = True
    Public Sub New(inCtrlName As String, inEnabled As Boolean)
        Control = inCtrlName
        IsEnabled = inEnabled
    End Sub

End Class 'SetControlEnabledVal

Public Class SetControlCheckedVal
    Inherits EventValue

    Public IsChecked As Boolean = True
    Public Sub New(inCtrlName As String, inChecked As Boolean)
        Control = inCtrlName
        IsChecked = inChecked
    End Sub

End Class 'SetControlCheckedVal

Public Class SetTaskItemStatVal
  Inherits EventValue

  Public TaskItem As VelneZa.Tasks.Items.Model
  Public Sub New(t As VelneZa.Tasks.Items.Model)
    TaskItem = t
  End Sub

End Class

Public Class SetAllImagesValue
    Inherits EventValue

    Public value As VelneZa.PatDownload.AllFiguresQueryResult

    Public Sub New(INvalue As VelneZa.PatDownload.AllFiguresQueryResult)
        value = INvalue
    End Sub

End Class

''' <summary>
''' Polls the server for a document translation on its own thread and reports every result through
''' GotTranslation.
''' </summary>
Public Class Translation

    ''' <summary>
    ''' Raised on the worker thread, so handlers that update UI controls must marshal back to their
    ''' own thread.
    ''' </summary>
    Public Event GotTranslation(docTrans As VelneZa.DocumentTranslation, getTitle As Boolean, getAbst As Boolean, getClm As Boolean, getDsc As Boolean)

    Private mCallInterval As Integer      'Intervall in dem getestet wird in Millisekunden
    Private mTimeLimit As Integer      'Zeitbegrenzung auf 3 Minuten, int, in Millisekunden. 180000 = 3 Minuten
    ''' <summary>
    ''' Reset when a new download starts on this instance.
    ''' </summary>
    Private mIsCancelled As Boolean  'Abbruch?

    Public Sub New()
        mCallInterval = 5000       ' Intervall von 5 s
        mTimeLimit = 180000     ' Zeitbegrenzung auf 3 Minuten 180 s
        mIsCancelled = False
    End Sub 'New

    Public Sub StartDownloadTranslation(docId As Long, targetLng As String, getTitle As Boolean, getAbst As Boolean, getClm As Boolean, getDsc As Boolean, doc As String)
        ' A new thread is started for each call. It is a background thread, so an unfinished poll
        ' does not keep the process alive when the application closes.
        mIsCancelled = False
        ' The lambda captures the arguments, so each thread polls with the values from its own
        ' call.
        Dim oThread As New System.Threading.Thread(Sub() TH_DownloadTranslation(docId, targetLng, getTitle, getAbst, getClm, getDsc, doc))
        oThread.IsBackground = True
        oThread.Name = "DownloadTranslation"
        oThread.Start()
    End Sub 'StartDownloadTranslation

    Private Sub TH_DownloadTranslation(docId As Long, targetLng As String, getTitle As Boolean, getAbst As Boolean, getClm As Boolean, getDsc As Boolean, doc As String)
        Try

            Dim oDocTrans As New VelneZa.DocumentTranslation
            Dim tNull As DateTime = DateTime.Now

            ' Passed to GetTranslation as reloadIfFailed, so only the first request of a download
            ' asks for a reload.
            Dim bFirst As Boolean = True
            'Die Übersetzung wird so lange abgefragt, bis ihr Status auf true gewechselt ist
            'Ausser es ist ein Fehler aufgetreten oder wurde abgebrochen
            'oder die Zeitbegrenzung wurde überschritten.
            While GetTranslation(docId, targetLng, oDocTrans, bFirst, getTitle, getAbst, getClm, getDsc, doc) = False

                bFirst = False

                ' An error or a cancel leaves the loop before the interim event; an error is still
                ' reported by the final event after the loop.
                If Not String.IsNullOrEmpty(oDocTrans.ErrMsg) OrElse mIsCancelled Then Exit While

                ' Interim event with a partial result whose Status is False, so handlers can show
                ' progress.
                RaiseEvent GotTranslation(oDocTrans, getTitle, getAbst, getClm, getDsc)

                ' The flag is checked both before and after the sleep, so a Cancel during the 5 s
                ' wait ends the loop without another request or event.
                If mIsCancelled Then Exit While
                System.Threading.Thread.Sleep(mCallInterval)
                If mIsCancelled Then Exit While

                ' Measures time since the first request. With a 5000 ms interval and a 180000 ms
                ' limit, the limit is exceeded after about 36 sleeps, or sooner because each
                ' request's duration adds to the elapsed time.
                Dim oDiff As TimeSpan = DateTime.Now - tNull

                'Dauer der Abfrage der Daten abbrechen, wenn eine Zeitbegrenzung ueberschritten ist
                If oDiff.TotalMilliseconds > mTimeLimit Then
                    ' A fresh object replaces the partial result, so the final event carries only
                    ' the Timeout message.
                    oDocTrans = New VelneZa.DocumentTranslation
                    oDocTrans.Status = False
                    oDocTrans.ErrMsg = "Timeout"
                    Exit While
                End If
            End While

            ' After a cancel, no final event is raised.
            If mIsCancelled Then Exit Sub 'Nicht mehr darauf reagieren

            ' Final event: Status True on success, or Status False with the server's error message
            ' or Timeout.
            RaiseEvent GotTranslation(oDocTrans, getTitle, getAbst, getClm, getDsc)

        Catch ex As Exception
            ' When a request throws, the final event carries Status False and the error message.
            ErrorReporting.ReportError(ex)
            ' A cancelled download stays silent even when its request threw.
            If mIsCancelled Then Exit Sub
            Dim oErrTrans As New VelneZa.DocumentTranslation
            oErrTrans.Status = False
            oErrTrans.ErrMsg = ex.Message
            RaiseEvent GotTranslation(oErrTrans, getTitle, getAbst, getClm, getDsc)
        End Try
    End Sub 'TH_DownloadTranslation

    Private Function GetTranslation(docId As Long, targetLng As String, ByRef outTrans As VelneZa.DocumentTranslation, reloadIfFailed As Boolean, getTitle As Boolean, getAbst As Boolean, getClm As Boolean, getDsc As Boolean, doc As String) As Boolean
        ' Creates a new server object for the active user on each poll and replaces the caller's
        ' translation through ByRef, so the loop always sees the latest response.
        outTrans = New VelneZa.ServerDocTranslation(VelneZa.User.Login.ActiveUser).GetTranslation(docId, targetLng, reloadIfFailed, getTitle, getAbst, getClm, getDsc, doc)
        Return outTrans.Status
    End Function

    ''' <summary>
    ''' Only sets the flag: a request already in progress is not interrupted, and the thread stops
    ''' at its next check.
    ''' </summary>
    Public Sub Cancel()
        mIsCancelled = True
    End Sub

End Class 'Translation
