' Base for search blocks: a collapsible block whose content panel holds the search controls that
' subclasses create and place. InitBlock must run once after construction; it adds the content
' panel, stores the collapsed and expanded heights, builds the controls and starts expanded.
' Collapsing switches to the small height and shows a text summary built from the block's own
' field XML, and expanding restores the full height and title. Open parses condition XML and hands
' it to OpenGlobal, and MakeXML validates the block and writes it into a Parse. Drag events on the
' content panel are raised again as the block's own events.
Imports Common.Diagnostics.ErrorReporting

''' <summary>
''' Subclasses supply control creation and placement, XML reading and writing, validation and the
''' empty check.
''' </summary>
Public MustInherit Class BaseSearchBlock
  Inherits BaseBlock

  Public Event DragEnter(ByVal sender As Object, ByVal e As DragEventArgs)
  Public Event DragDrop(ByVal sender As Object, ByVal e As DragEventArgs)
  Public Event DragLeave(ByVal sender As Object, ByVal e As EventArgs)
  Public Event DragOver(ByVal sender As Object, ByVal e As DragEventArgs)


  Public lblCountSpace As Integer = 3

  ''' <summary>
  ''' Collapsed and expanded heights, stored by SetSize and applied only in OnCollapse and OnExpand.
  ''' </summary>
  Private meSmallHeight As Integer
  Private meBigHeight As Integer

  ''' <summary>
  ''' False while a height change is in progress, so OnLayoutPerformed runs once after it instead of
  ''' during the base call.
  ''' </summary>
  Protected doPerformLayOut As Boolean = True

  Protected meTitleExpand As String = ""
  Protected meTitleCollapsed As String = ""

  Protected WithEvents pnlContent As Panel


  Public Sub New(Optional ByVal simpleLayout As Boolean = False)
    MyBase.New(True, simpleLayout)
  End Sub

  Protected MustOverride Sub AddControls()

  Protected MustOverride Sub CreateControls()
  Protected MustOverride Sub OpenGlobal(ByVal xDoc As Xml.XmlDocument, ByVal isSearchTest As Boolean)
  Protected MustOverride Sub MakeGlobXML(ByVal prs As DownLoadCommon.Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
  Protected MustOverride Sub CheckIsValid()

  Public MustOverride Function CheckIsEmpty() As Boolean

  Public Overridable Sub InitBlock()

    MayBeActive = False

    Me.AutoSize = False

    ' AddContentPanel has to run before InitControls, because AddControl puts controls into
    ' pnlContent and would fail while it is Nothing.
    pnlHead.Margin = New Padding(0)

    AddContentPanel()

    ' The heights must be stored before OnExpand, which applies meBigHeight.
    SetSize(22, 130)

    InitControls()

    OnExpand()

    txtTitle.ReadOnly = True

    ' The title is read-only, and a click on it expands the block again.
    AddHandler txtTitle.Click, AddressOf txtTitle_Click

  End Sub

  Protected Overridable Sub InitControls()
    CreateControls()
    AddControls()
  End Sub

  Public Overridable Sub Open(ByVal inXmlCond As String, ByVal isSearchTest As Boolean)
    Dim xDoc As Xml.XmlDocument = Nothing

    ' Malformed XML is reported and OpenGlobal is skipped, so the block keeps its current
    ' contents.
    If TryLoadXML(inXmlCond, xDoc) Then
      OpenGlobal(xDoc, isSearchTest)
    End If
  End Sub

  Private Function TryLoadXML(ByVal inXml As String, ByRef outXMLDoc As Xml.XmlDocument) As Boolean
    Dim ok As Boolean = True

    outXMLDoc = New Xml.XmlDocument
    Try
      outXMLDoc.LoadXml(inXml)
      ok = True
    Catch ex As Exception
      ReportError(ex)
      ok = False
    End Try

    Return ok

  End Function
  Public Overridable Function MakeXML(ByVal prs As DownLoadCommon.Parse, ByVal pos As Integer, _
                          Optional ByVal noValidCheck As Boolean = False, _
                          Optional ByVal makeShort As Boolean = False, _
                          Optional ByVal ignoreEmptySB As Boolean = False) As Boolean

    Dim ok As Boolean = True

    ' Both sides of And are evaluated, so CheckIsEmpty runs even when ignoreEmptySB is False, and
    ' an empty block with the flag set writes nothing. The result is True on every path here.
    If ignoreEmptySB And CheckIsEmpty() Then
      ok = True
    Else
      If Not noValidCheck Then
        CheckIsValid()
      End If


      MakeGlobXML(prs, pos, makeShort)
    End If

    Return ok

  End Function


  ''' <summary>
  ''' Writes the block in short form into a fresh Parse with a "Cnd" root and returns the inner
  ''' part, or "" on any error.
  ''' </summary>
  Protected Overridable Function GetFieldXML() As String
    Dim fldPrs As New DownLoadCommon.Parse
    Dim res As String = ""

    Try

      fldPrs.CreateXmlEty("Cnd")
      MakeGlobXML(fldPrs, 0, True)

      res = RemoveTopTag(fldPrs.GetSource)
      If String.IsNullOrEmpty(res) Then
        res = ""
      End If


    Catch ex As Exception
      ReportError(ex)
      res = ""
    End Try

    Return res
  End Function

  Private Function RemoveTopTag(ByVal inXML As String) As String
    Dim xDoc As New Xml.XmlDocument

    xDoc.LoadXml(inXML)

    ' Expects the root element to be the document's first node; for "<Cnd><F>x</F></Cnd>" it
    ' returns the InnerXml of F, "x".
    Return xDoc.FirstChild.FirstChild.InnerXml


  End Function

  Protected Sub AddContentPanel()
    pnlContent = New Panel
    pnlContent.Dock = DockStyle.None
    pnlContent.Margin = New Padding(0)

    ' Needed so the content panel receives drag events and they can be raised again below.
    pnlContent.AllowDrop = True

    Me.Controls.Add(pnlContent)
  End Sub
  Protected Sub AddControl(ByVal inControl As Control)
    pnlContent.Controls.Add(inControl)
  End Sub

  Protected Overridable Sub SetSize(ByVal inSmallHeight As Integer, ByVal inBigHeight As Integer)

    meSmallHeight = inSmallHeight
    meBigHeight = inBigHeight


  End Sub


  Protected Overrides Sub OnCollapse()

    doPerformLayOut = False

    MyBase.OnCollapse()

    Me.Height = meSmallHeight

    doPerformLayOut = True
    OnLayoutPerformed()


    ' The summary comes from the current field XML. If that is empty, the last collapsed title
    ' stays, and the expanded title is used only when there is none yet.
    Dim fldXml As String = GetFieldXML()

    If Not String.IsNullOrEmpty(fldXml) Then
      meTitleCollapsed = SearchFieldParser.FieldToText(fldXml, True)

    ElseIf String.IsNullOrEmpty(meTitleCollapsed) Then

      meTitleCollapsed = meTitleExpand

    End If

    Title = meTitleCollapsed

  End Sub

  Protected Overrides Sub OnExpand()

    doPerformLayOut = False

    MyBase.OnExpand()

    ' Keeps the following Leave from collapsing the block, since SearchBlock_Leave collapses only
    ' while this is True.
    canMakeSmall = False


    Me.Height = meBigHeight

    doPerformLayOut = True
    OnLayoutPerformed()

    Title = meTitleExpand

  End Sub

  Protected Overrides Sub OnLayoutPerformed()
    If doPerformLayOut Then


      MyBase.OnLayoutPerformed()

      If pnlContent IsNot Nothing Then
        If pnlHead.Visible Then
          ' The content panel is always sized for the expanded area, even when collapsed. With
          ' meBigHeight 130 and a 22-pixel head it is 108 pixels tall, and the smaller block
          ' height clips it.
          pnlContent.Size = New Size(Me.ClientSize.Width, meBigHeight - pnlHead.Height)
        Else
          pnlContent.Size = New Size(Me.ClientSize.Width, meBigHeight)
        End If
      End If

      ' Passing True also repaints child controls, so the content panel's border lines are
      ' redrawn.
      Me.Invalidate(Me.ClientRectangle, True)
    End If
  End Sub


  Protected Function MakeCtrl(ByVal inCtrl As Control, _
                        ByVal ctrlName As String, _
                        ByVal ctrlSize As Size, _
                        ByVal ctrlPos As Point, _
                        ByVal ctrlText As String) As Control

    inCtrl.Name = ctrlName
    inCtrl.Size = ctrlSize
    inCtrl.Location = ctrlPos
    inCtrl.Text = ctrlText

    Return inCtrl

  End Function
  Protected Function MakeCtrl(ByVal inCtrl As Control, _
                        ByVal ctrlName As String, _
                        ByVal ctrlSize As Size, _
                        ByVal ctrlPos As Point, _
                        Optional ByVal lngid As Integer = 0) As Control

    inCtrl.Name = ctrlName
    inCtrl.Size = ctrlSize
    inCtrl.Location = ctrlPos
    ' The text is looked up in the localisation database by lngid, with 0 used when no id is
    ' given.
    inCtrl.Text = LngSelect.LocalisationDb.GetLng(lngid)

    Return inCtrl

  End Function

  Public Overrides Sub Disable()

    MyBase.Disable()

    pnlContent.Enabled = False

    btnDrag.Enabled = False
    btnClose.Enabled = False

    dropDownBracket.Enabled = False
    dropDownOperator.Enabled = False

    ' chkWholeFam and btnCitation are checked for Nothing because not every block has them, while
    ' the other controls are used directly.
    If chkWholeFam IsNot Nothing Then
      chkWholeFam.Enabled = False
    End If

    If btnCitation IsNot Nothing Then
      btnCitation.Enabled = False
    End If

  End Sub

  Public Overrides Sub Enable()

    MyBase.Enable()

    pnlContent.Enabled = True

    btnDrag.Enabled = True
    btnClose.Enabled = True

    dropDownBracket.Enabled = True
    dropDownOperator.Enabled = True

    If chkWholeFam IsNot Nothing Then
      chkWholeFam.Enabled = True
    End If
    If btnCitation IsNot Nothing Then
      btnCitation.Enabled = True
    End If

  End Sub


  Private Sub txtTitle_Click(sender As Object, e As System.EventArgs)
    OnExpand()
  End Sub

  Private Sub SearchBlock_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave

    If canMakeSmall Then
      OnCollapse()
    End If

  End Sub


  Private Sub pnlContent_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pnlContent.DragDrop

    RaiseEvent DragDrop(sender, e)


  End Sub

  Private Sub pnlContent_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pnlContent.DragEnter
    RaiseEvent DragEnter(sender, e)
  End Sub

  Private Sub pnlContent_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlContent.DragLeave
    RaiseEvent DragLeave(sender, e)
  End Sub

  Private Sub pnlContent_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pnlContent.DragOver
    RaiseEvent DragOver(sender, e)
  End Sub


  Private Sub pnlContent_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlContent.Paint

    DrawBorderLine(sender, e.Graphics)

  End Sub

  Protected Overridable Sub DrawBorderLine(ByVal sender As System.Windows.Forms.Control, ByVal g As Graphics)

    g.DrawLine(Pens.Gray, _
               4, 4, _
               4, sender.Height - 4)

    g.DrawLine(Pens.Gray, _
               4, sender.Height - 4, _
               sender.Width - 4, sender.Height - 4)

    g.DrawLine(Pens.Gray, _
               sender.Width - 4, sender.Height - 4, _
               sender.Width - 4, 4)
  End Sub


End Class
