' Shows one search result as highlighted sub text next to an optional preview image, with a small
' zoom icon in the image's lower-left corner. Extra format sections passed to SetFormattedSubText
' are stored and applied again whenever the sub text control is created or reports a change.
' SetImage records whether the row owns the current image, so that image is disposed when it is
' replaced or in KillSubText. Mouse events on the zoom icon ask the owning SipResultList to show
' or hide a preview, and a click passes the row's document id to Glob1.ShowBigFig. SubTextHLBox
' starts with highlighting off and only lets it be switched on while
' SipInavOptions.MarkSearchWords is set.
Imports Common.Controls
Imports SIP.TextHighlighting

''' <summary>
''' Represents a row in the list with search results.
''' </summary>
''' <remarks>Use SetFormattedSubText to set the text with highlighting. Can show a preview image</remarks>
Public Class SipResultListRow
    Inherits SipViewRow

    Private WithEvents meImage As New PictureBox
    Private WithEvents meZoom As New PictureBox
    Private meShowImagePreview As Boolean = True
    Private meShowImage As Boolean = False
    ''' <summary>
    ''' Kept so SetAddSect can apply the sections again after the control is created or changed. The
    ''' empty default adds no extra formats.
    ''' </summary>
    Private meAdditionalFormat() As SIP.TextFormatting.FormatSection = {}
    'New version with SIP.TextHighlighting.SearchFormattedTextWS.
    Public Sub SetFormattedSubText(subTxt As String, ff() As SIP.TextFormatting.FormatSection)
        meAdditionalFormat = ff
        SubText = subTxt
        ' Before the control exists, OnCreateSubTextControl applies the stored sections instead.
        If IsSubTextControlCreated Then
            SetAddSect(ff)
        Else
            'not created yet. will be done when created in OnCreateSubTextControl
        End If
    End Sub

    Private Sub SetAddSect(ff() As SIP.TextFormatting.FormatSection)
        ' The casts assume a SubTextHLBox whose FormattedText is a SearchFormattedTextWS. Any
        ' other control type throws InvalidCastException.
        Dim fmtTxt As SearchFormattedTextWS = CType(CType(SubTextControl, SubTextHLBox).FormattedText, SearchFormattedTextWS)
        ' Clearing first keeps repeated calls from stacking the same sections twice.
        fmtTxt.RemoveAllAdditionalFormats()
        fmtTxt.AddAdditionalSections(ff)
    End Sub

    Public Sub SetShowImagePreview(inVal As Boolean)
        If meZoom IsNot Nothing Then
            ' A call from another thread re-enters itself on the control's thread through a
            ' synchronous Invoke.
            If meZoom.InvokeRequired Then
                meZoom.Invoke(New MethodInvoker(Sub() SetShowImagePreview(inVal)))
            Else
                meShowImagePreview = inVal
                meZoom.Visible = meShowImagePreview
            End If
        End If
    End Sub
    Public Sub SetShowImage(inVal As Boolean)
        ' The flag is stored even while meImage is Nothing.
        meShowImage = inVal
        If meImage IsNot Nothing Then
            meImage.Visible = meShowImage
        End If
    End Sub

    Public Property ImageLoaded As Boolean
    Public Property ImageLoading As Boolean
    ''' <summary>
    ''' Only the two flags are reset. The shown image stays in place.
    ''' </summary>
    Public Sub ClearImage()
        ImageLoaded = False
        ImageLoading = False
    End Sub

    ''' <summary>
    ''' True when the row owns meImage.Image and must dispose it on replacement or in KillSubText.
    ''' </summary>
    Private m_disposeImageAfterUse As Boolean
    Public Sub SetImage(inImg As System.Drawing.Image, disposeafter As Boolean)
        If meImage IsNot Nothing Then
            If meImage.InvokeRequired Then
                meImage.Invoke(New MethodInvoker(Sub() SetImage(inImg, disposeafter)))
            Else
                Try
                    ' Whether the old image is disposed depends on the flag from the previous
                    ' call. The new flag is stored only afterwards, so it applies to inImg.
                    If meImage.Image IsNot Nothing AndAlso m_disposeImageAfterUse Then
                        meImage.Image.Dispose()
                    End If
                    m_disposeImageAfterUse = disposeafter
                    meImage.Image = inImg
                Catch ex As Exception
                    Common.Diagnostics.ErrorReporting.ReportError(ex)
                End Try
            End If
        End If
    End Sub
    Public Function GetImage() As System.Drawing.Image
        Return meImage.Image
    End Function
    Public Shared ReadOnly Property DefaultImageWidth As Integer
        Get
            Return 160
        End Get
    End Property

    ''' <summary>
    ''' Runs when the sub text control is built. Stored sections are applied and change handlers
    ''' attached, then the image is docked on the left with the zoom icon as its child.
    ''' </summary>
    Protected Overrides Sub OnCreateSubTextControl()
        meSubTextControl.Dock = DockStyle.Fill

        SetAddSect(meAdditionalFormat)


        CreateChangeEvent()

        If meImage Is Nothing Then
            meImage = New PictureBox
        End If
        If meZoom Is Nothing Then
            meZoom = New PictureBox
        End If
        meImage.Name = Key.ToString
        meImage.Dock = DockStyle.Left
        meImage.BackColor = Color.White
        meImage.SizeMode = PictureBoxSizeMode.Zoom
        meImage.Width = DefaultImageWidth

        ' This uses the zoom height from before the resize below. meImage_Resize moves the icon
        ' again, e.g. image height 100 and icon 20 gives y = 80.
        meZoom.Location = New Point(0, meImage.Height - meZoom.Height)
        meZoom.Size = New Size(20, 20)
        meZoom.Image = My.Resources.ZoomLoupe
        meZoom.Visible = meShowImagePreview

        meSubTextPanel.Controls.Add(meSubTextControl)
        meSubTextPanel.Controls.Add(meImage)
        meImage.Controls.Add(meZoom)
    End Sub

    ''' <summary>
    ''' An owned image is disposed, and both picture boxes are dropped. OnCreateSubTextControl
    ''' creates new ones if the control is built again.
    ''' </summary>
    Public Overrides Sub KillSubText()
        If meImage.Image IsNot Nothing AndAlso m_disposeImageAfterUse Then
            meImage.Image.Dispose()
        End If
        meImage.Image = Nothing
        meImage = Nothing
        meZoom.Image = Nothing
        meZoom = Nothing
        MyBase.KillSubText()
    End Sub

    Private Sub CreateChangeEvent()
        ' Only a SubTextHLBox gets handlers. SomethingChanged applies the formats again, and a new
        ' synonym group or synonym turns highlighting on in FormOverView while MarkSearchWords is
        ' off.
        If TypeOf SubTextControl Is SubTextHLBox Then
            AddHandler CType(SubTextControl, SubTextHLBox).SomethingChanged, AddressOf SubText_Changed
            AddHandler CType(CType(SubTextControl, SubTextHLBox).FormattedText.HlSchema, BELTETO.UO.IUserObjectList(Of BELTETO.TextHighlighting.SynonymGroup)).ItemAdded, AddressOf SubText_StyleChanged
            AddHandler CType(SubTextControl, SubTextHLBox).FormattedText.HlSchema.SynonymAdded, AddressOf SubText_StyleChanged2
        End If
    End Sub

    Private Sub SubText_StyleChanged(synGrp As BELTETO.TextHighlighting.SynonymGroup)
        If Not SipInavOptions.MarkSearchWords Then
            Glob1.FormOverView.SetHighlightingEnabled(True)
        End If
    End Sub
    Private Sub SubText_StyleChanged2(syn As SIP.TextHighlighting.Synonym)
        If Not SipInavOptions.MarkSearchWords Then
            Glob1.FormOverView.SetHighlightingEnabled(True)
        End If
    End Sub
    Private Sub SubText_Changed()
        SetAddSect(meAdditionalFormat)
    End Sub

    Public Sub SetHighlightingEnabled(isEnabled As Boolean)
        ' SubTextHLBox ignores True while MarkSearchWords is off. The reformat is requested either
        ' way.
        CType(SubTextControl, SubTextHLBox).HighlightingEnabled = isEnabled
        CType(SubTextControl, SubTextHLBox).InvokeReformatIfRequired()
    End Sub

    Private Sub meZoom_Click(sender As Object, e As EventArgs) Handles meZoom.Click
        Try
            Dim docid As Integer = Glob1.FormOverView.GetDocId(Key)
            Glob1.ShowBigFig(docid)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub meZoom_MouseLeave(sender As Object, e As EventArgs) Handles meZoom.MouseLeave
        If DataGridView IsNot Nothing Then
            ' Casting assumes the owning grid is a SipResultList.
            CType(DataGridView, SipResultList).HideImagePreview()
        End If
    End Sub

    Private Sub meZoom_MouseMove(sender As Object, e As MouseEventArgs) Handles meZoom.MouseMove
        If DataGridView IsNot Nothing And meShowImagePreview Then
            CType(DataGridView, SipResultList).ShowImagePreview(Key)
        End If
    End Sub

    Private Sub meImage_Resize(sender As Object, e As EventArgs) Handles meImage.Resize
        ' Keeps the icon flush with the image's bottom-left edge as the row height changes.
        meZoom.Location = New Point(0, meImage.Height - meZoom.Height)
    End Sub
End Class

''' <summary>
''' A highlight box with modified behaviour for use on the result list,
''' where highlighting can be globally disabled for better performance if there are many results
''' </summary>
''' <remarks></remarks>
Public Class SubTextHLBox
    Inherits ShRtfBox

    Sub New()
        MyBase.New()
        ' Highlighting stays off until it is enabled explicitly.
        Me.HighlightingEnabled = False
    End Sub

    Public Overrides Property HighlightingEnabled As Boolean
        Get
            Return MyBase.HighlightingEnabled
        End Get
        Set(value As Boolean)
            ' True takes effect only while MarkSearchWords is set. False is always passed through.
            If value Then
                If SipInavOptions.MarkSearchWords Then
                    MyBase.HighlightingEnabled = value
                Else
                    'don't enable
                End If
            Else
                'always set to false
                MyBase.HighlightingEnabled = value
            End If
        End Set
    End Property

End Class
