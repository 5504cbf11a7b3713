' Keeps process-wide state in one GlobalDeclarations instance, reached as GlobMain.Glob. That
' state covers the current user and server options, the lazily created patent-view and big-figure
' forms, cached legal-status icons and the active ViewHandler. UpdateView replaces the ViewHandler
' with a fresh, numbered one whenever either form is visible, detaching the forms from the old
' handler first and reattaching them afterwards. Image rotation and position changes from any view
' are relayed to the other visible views.
Imports VelneZa
Imports IxsaLix.Types
Imports DocumentLinkBrowser
Imports System.Drawing

Module GlobMain

    Public Glob As GlobalDeclarations = New GlobalDeclarations

End Module

Public Class GlobalDeclarations

    ''' <summary>
    ''' A placeholder user with id -99 until a real one is assigned.
    ''' </summary>
    Public User As User = New IxsaLix.Types.User(-99, "<NotSet>")
    Public DocLinkBrowser As DocumentLinkBrowser.FormDocumentLinkBrowser = Nothing

    Private meServerOptions As ServerUserOptions = Nothing
    Private meOptions As INavOptions.ExtendedInterface = Nothing
    Private meFormView As FormPatentView = Nothing
    Private meFormBigFig As FormBigFigure = Nothing
    ''' <summary>
    ''' Cache of legal-status icons, one per LSType, guarded by mLsPicLock.
    ''' </summary>
    Private mLsImgLst As Dictionary(Of LSType, Image) = New Dictionary(Of LSType, Image)
    Private mLsPicLock As Object = New Object

    Public ViewHandlerID As Integer = 0
    Public ViewHandler As ViewHandler = Nothing

    ''' <summary>
    ''' Builds each icon once under the lock; unknown types reuse the not-specified picture. A clone
    ''' is returned, so callers can dispose their copy without touching the cached image.
    ''' </summary>
    Public Function GetLSImage( _
        ByVal ls As LSType) As Image

        SyncLock mLsPicLock
            If Not mLsImgLst.ContainsKey(ls) Then
                Select Case ls
                    Case LSType.NotSpecified
                        mLsImgLst.Add(ls, CreateBmp(My.Resources.RS_NotSpec_20))
                    Case LSType.Granted
                        mLsImgLst.Add(ls, CreateBmp(My.Resources.RS_Granted_20))
                    Case LSType.Published
                        mLsImgLst.Add(ls, CreateBmp(My.Resources.RS_Published_20))
                    Case LSType.Utility
                        mLsImgLst.Add(ls, CreateBmp(My.Resources.RS_Utility_20))
                    Case LSType.Dead
                        mLsImgLst.Add(ls, CreateBmp(My.Resources.RS_Dead_20))
                    Case Else
                        mLsImgLst.Add(ls, CreateBmp(My.Resources.RS_NotSpec_20))
                End Select
            End If

            Return CType(mLsImgLst(ls).Clone, Image)
        End SyncLock

    End Function

    ''' <summary>
    ''' Draws img onto a new bitmap of the same size cleared to white, so transparent areas come out
    ''' white.
    ''' </summary>
    Public Function CreateBmp(ByVal img As Image) As Image
        Dim ret As New Bitmap(img.Width, img.Height)
        Dim g As Graphics
        g = Graphics.FromImage(ret)
        g.Clear(Color.White)
        g.DrawImage(img, 0, 0)
        g.Dispose()
        Return ret
    End Function

    Public Property ServerOptions() As ServerUserOptions
        Get
            If meServerOptions Is Nothing Then meServerOptions = ServerUserOptions.UserOptions
            Return meServerOptions
        End Get
        Set(ByVal value As ServerUserOptions)
            meServerOptions = value
        End Set
    End Property

    ''' <summary>
    ''' Created on first access, and on every access after that it returns the same form. Its image
    ''' events are wired to the relay handlers only at creation, so they are attached once.
    ''' </summary>
    Public ReadOnly Property FormView() As FormPatentView
        Get
            If meFormView Is Nothing Then
                meFormView = New FormPatentView
                AddHandler meFormView.ImagePositionChanged, AddressOf Image_PositionChanged
                AddHandler meFormView.ImageRotationChanged, AddressOf Image_RotationChanged
            End If
            Return meFormView
        End Get
    End Property

    Public ReadOnly Property FormBigFig() As FormBigFigure
        Get
            If meFormBigFig Is Nothing Then
                meFormBigFig = New FormBigFigure
                AddHandler meFormBigFig.ImagePositionChanged, AddressOf Image_PositionChanged
                AddHandler meFormBigFig.ImageRotationChanged, AddressOf Image_RotationChanged
            End If
            Return meFormBigFig
        End Get
    End Property

    Public ReadOnly Property FormViewVisible() As Boolean
        Get
            If meFormView Is Nothing Then Return False
            Return meFormView.Visible
        End Get
    End Property

    Public ReadOnly Property FormBigFigVisible() As Boolean
        Get
            If meFormBigFig Is Nothing Then Return False
            Return meFormBigFig.Visible
        End Get
    End Property

    Public Sub ShowPatView()

        If Glob.FormView.Visible Then
            BringFormToFront()
        Else

            ' The handle must exist before Invoke, which marshals Show onto the form's own thread.
            Glob.FormView.CreateHandle()
            Glob.FormView.Invoke(New MethodInvoker(Sub() Glob.FormView.Show()))
            UpdateView()
        End If

    End Sub

    Public Sub BringFormToFront()
        Glob.FormView.Invoke(New MethodInvoker(Sub() Glob.FormView.BringToFront()))
    End Sub

    ''' <summary>
    ''' Acts only when the big figure is not yet shown. It loads images if a download is ready or
    ''' running, or starts one if the handler has finished init; otherwise it just shows the form.
    ''' </summary>
    Public Sub OpenBigFig(ByVal actPos As Integer)
        If Not (Glob.FormBigFigVisible) Then
            FormBigFig.Show()
            If Glob.ViewHandler IsNot Nothing AndAlso Glob.ViewHandler.ViewParameter IsNot Nothing Then
                If Glob.ViewHandler.ImageDownloadReady Or
                    Glob.ViewHandler.ImageDownloadInProgress Then
                    FormBigFig.LoadImages(Glob.ViewHandler.ViewParameter, actPos)
                ElseIf Glob.ViewHandler.InitDone Then
                    Glob.ViewHandler.StartDownloadImages(Glob.ViewHandler.ViewParameter)
                End If
            End If
        End If

    End Sub

    Public Sub ShowBigFig()
        FormBigFig.Show()
        UpdateView()
    End Sub

    Private Sub UpdateView()
        If Glob.ViewHandler IsNot Nothing AndAlso Glob.ViewHandler.ViewParameter IsNot Nothing Then UpdateView(Glob.ViewHandler.ViewParameter)
    End Sub

    ''' <summary>
    ''' The patent view gets the full Start, which includes text, family and clicks. When only the
    ''' big figure is visible, just the images are downloaded.
    ''' </summary>
    Public Sub UpdateView(ByVal vp As ViewParameter)
        If Glob.FormViewVisible Then Glob.FormView.UpdateView(vp)
        If Glob.DocLinkBrowser.Visible Then Glob.DocLinkBrowser.ShowLinks(vp.Patent.DocId)

        ' A new handler is made only when some view can use it.
        If Glob.FormViewVisible Or Glob.FormBigFigVisible Then CreateNewHandler()
        If Glob.FormViewVisible Then
            Glob.FormView.SetSortOrderSettings()
            Glob.ViewHandler.Start(vp, Glob.FormView.FullText, Glob.FormView.Family, Glob.FormView.ClickHandler, True)
        ElseIf Glob.FormBigFigVisible Then
            Glob.ViewHandler.StartDownloadImages(vp)
        End If
    End Sub

    ''' <summary>
    ''' The forms are unhooked from the old handler and that handler is cancelled before the
    ''' replacement exists. The id grows by one for each new handler. Accessing FormView and
    ''' FormBigFig here creates them if they don't exist yet.
    ''' </summary>
    Private Sub CreateNewHandler()
        Try
            If Glob.ViewHandler IsNot Nothing Then
                Glob.FormView.RemoveHandlers()
                Glob.FormBigFig.RemoveHandlers()
                Glob.ViewHandler.CancelAsync()
                Glob.ViewHandler = Nothing
            End If
            Glob.ViewHandlerID += 1
            Glob.ViewHandler = New ViewHandler(Glob.ViewHandlerID)
            Glob.FormView.AddHandlers()
            Glob.FormBigFig.AddHandlers()
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Default property, so Glob(id) returns the localized text for id.
    ''' </summary>
    Default Public ReadOnly Property LngText( _
        ByVal id As Int64) As String
        Get
            Return LngSelect.LocalisationDb.GetLng(id)
        End Get
    End Property

    ''' <summary>
    ''' The sender is skipped so the view that rotated is not rotated again. The other views are
    ''' updated with the notify flag False.
    ''' </summary>
    Private Sub Image_RotationChanged( _
        sender As Control, _
        imgPos As Integer, _
        rotation As RotateFlipType)
        If FormBigFigVisible AndAlso Not sender Is FormBigFig.MultipageImage Then
            FormBigFig.MultipageImage.RotateImage(imgPos, rotation, False)
        End If
        If FormViewVisible Then
            If Not sender Is FormView.MultipageImage Then FormView.MultipageImage.RotateImage(imgPos, rotation, False)
            If Not sender Is FormView.MosaicView Then FormView.MosaicView.RotateImage(imgPos, rotation)
        End If
    End Sub

    ''' <summary>
    ''' Same relay as rotation: every visible view except the sender moves to imgPos.
    ''' </summary>
    Private Sub Image_PositionChanged( _
        sender As Control, _
        imgPos As Integer)
        If FormBigFigVisible AndAlso Not sender Is FormBigFig.MultipageImage Then
            FormBigFig.MultipageImage.SetActImagePosition(imgPos, False)
        End If

        If FormViewVisible Then
            If Not sender Is FormView.MultipageImage Then FormView.MultipageImage.SetActImagePosition(imgPos, False)
            If Not sender Is FormView.MosaicView Then FormView.MosaicView.SetActImagePosition(imgPos, False)
        End If
    End Sub

End Class
