Namespace Controls

  ''' <summary>
  ''' Row of a SipExtendedView. It carries a Key, by which SipRowCollection finds it, and an
  ''' optional sub-text: a read-only RichTextBox in a SipRowSubTextPanel that the grid lays over
  ''' the row. Panel and text control are built on first use and freed again by KillSubText.
  ''' </summary>
  Public Class SipViewRow
    Inherits System.Windows.Forms.DataGridViewRow

    Protected meSubTextPanel As SipRowSubTextPanel = Nothing
    Protected meSubTextControl As System.Windows.Forms.RichTextBox = Nothing

    Private meKey As Long = 0
    Private meSubText As String = ""
    Private meBackColor As Color = Color.Empty
    Private meBounds As Rectangle = Rectangle.Empty
    Friend meCollection As SipRowCollection = Nothing

    ''' <summary>
    ''' Changing the key of a row that is in a SipRowCollection moves its entry there as well.
    ''' </summary>
    Public Property Key As Long
      Get
        Return meKey
      End Get
      Set(value As Long)
        Dim oldKey As Long = meKey
        meKey = value
        If meCollection IsNot Nothing Then meCollection.ChangeKey(Me, oldKey)
      End Set
    End Property

    ''' <summary>
    ''' An alpha of 0 (the default Color.Empty) means the row has no colour of its own.
    ''' </summary>
    Public Property BackColor As Color
      Get
        Return meBackColor
      End Get
      Set(value As Color)
        meBackColor = value
      End Set
    End Property

    ''' <summary>
    ''' The bounds the grid last painted this row in, in grid coordinates.
    ''' </summary>
    Public Property Bounds As Rectangle
      Get
        Return meBounds
      End Get
      Set(value As Rectangle)
        meBounds = value
      End Set
    End Property

    ''' <summary>
    ''' Nothing is stored as an empty string. A text control already built shows the new text.
    ''' </summary>
    Public Property SubText As String
      Get
        Return meSubText
      End Get
      Set(value As String)
        meSubText = If(value, "")
        If meSubTextControl IsNot Nothing Then meSubTextControl.Text = meSubText
      End Set
    End Property

    Public ReadOnly Property SubTextPanelCreated As Boolean
      Get
        Return meSubTextPanel IsNot Nothing
      End Get
    End Property

    Public ReadOnly Property IsSubTextControlCreated As Boolean
      Get
        Return meSubTextControl IsNot Nothing
      End Get
    End Property

    Public ReadOnly Property SubTextPanel As SipRowSubTextPanel
      Get
        CreateSubText()
        Return meSubTextPanel
      End Get
    End Property

    Public ReadOnly Property SubTextControl As System.Windows.Forms.RichTextBox
      Get
        CreateSubText()
        Return meSubTextControl
      End Get
    End Property

    ''' <summary>
    ''' Builds panel and text control once. The control type and Multiline come from the
    ''' collection the row is in (a plain RichTextBox otherwise). The control starts disabled
    ''' until EnableSubText, so rows never shown take no focus.
    ''' </summary>
    Private Sub CreateSubText()
      If meSubTextPanel IsNot Nothing Then Return

      Dim ctrlType As Type = GetType(System.Windows.Forms.RichTextBox)
      Dim multiline As Boolean = False
      If meCollection IsNot Nothing Then
        ctrlType = meCollection.SubTextControlType
        multiline = meCollection.SubTextMultiline
      End If

      meSubTextPanel = New SipRowSubTextPanel(Me)
      meSubTextControl = CType(Activator.CreateInstance(ctrlType), System.Windows.Forms.RichTextBox)
      meSubTextControl.ReadOnly = True
      meSubTextControl.BorderStyle = System.Windows.Forms.BorderStyle.None
      meSubTextControl.Multiline = multiline
      meSubTextControl.Text = meSubText
      meSubTextControl.Enabled = False

      OnCreateSubTextControl()
    End Sub

    ''' <summary>
    ''' Places the freshly built text control in the panel. Overrides that add more controls
    ''' must add meSubTextControl themselves.
    ''' </summary>
    Protected Overridable Sub OnCreateSubTextControl()
      meSubTextControl.Dock = System.Windows.Forms.DockStyle.Fill
      meSubTextPanel.Controls.Add(meSubTextControl)
    End Sub

    ''' <summary>
    ''' Called by the grid once the panel is placed on a painted row.
    ''' </summary>
    Public Sub EnableSubText()
      If meSubTextControl IsNot Nothing Then meSubTextControl.Enabled = True
    End Sub

    Public Sub HideSubText()
      If meSubTextPanel IsNot Nothing Then meSubTextPanel.Visible = False
    End Sub

    ''' <summary>
    ''' Frees panel and text control. The text is kept, so they can be built again.
    ''' </summary>
    Public Overridable Sub KillSubText()
      If meSubTextControl IsNot Nothing Then
        meSubTextControl.Dispose()
        meSubTextControl = Nothing
      End If
      If meSubTextPanel IsNot Nothing Then
        meSubTextPanel.Dispose()
        meSubTextPanel = Nothing
      End If
    End Sub

    ''' <summary>
    ''' True when the text is what is selected in this row's sub-text, i.e. a drag that started
    ''' there.
    ''' </summary>
    Public Function SubTextSelectionEquals(inText As String) As Boolean
      Return meSubTextControl IsNot Nothing AndAlso meSubTextControl.SelectedText = inText
    End Function

    ''' <summary>
    ''' Uses the bounds stored at the last paint. outCell receives the index of the visible
    ''' column whose cell holds the point.
    ''' </summary>
    Public Function ContainsPoint(x As Integer, y As Integer, ByRef outCell As Integer) As Boolean
      If Not meBounds.Contains(x, y) Then Return False

      For Each col As System.Windows.Forms.DataGridViewColumn In DataGridView.Columns
        If col.Visible AndAlso DataGridView.GetCellDisplayRectangle(col.Index, Index, False).Contains(x, y) Then
          outCell = col.Index
          Return True
        End If
      Next

      Return False
    End Function

  End Class

End Namespace
