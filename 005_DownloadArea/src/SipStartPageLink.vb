' Builds clickable link rows and section headers for a start page. Each SipStartPageLink panel
' docks to the top at 22 pixels and holds a bold label filling the row. Unless disabled, it also
' holds a 22-pixel "?" button on the right. Clicks on either are re-raised as LinkClicked or
' HelpClicked with the panel itself as sender, so a handler reads LinkKey to tell which link was
' chosen.
Imports System.Drawing
Imports System.Windows.Forms
Imports Common.Controls
Imports Common.Controls.Constants.Colors
Imports System.Runtime.CompilerServices

Public Class SipStartPageLink
  Inherits System.Windows.Forms.Panel
  Public Event HelpClicked(ByVal sender As SipStartPageLink)
  Public Event LinkClicked(ByVal sender As SipStartPageLink)

  Private WithEvents btnContent As New Label
  Private WithEvents btnHelp As New SipSimpleButton
  Private meLinkKey As String = ""

  ''' <summary>
  ''' The shorter constructors chain down with showHelp True and textSize 10.
  ''' </summary>
  Public Sub New(ByVal inText As String, ByVal inLinkKey As String)
    Me.New(inText, inLinkKey, True)
  End Sub
  Public Sub New(ByVal inText As String, ByVal inLinkKey As String, ByVal showHelp As Boolean)
    Me.New(inText, inLinkKey, showHelp, 10)
  End Sub
  Public Sub New(ByVal inText As String, ByVal inLinkKey As String, ByVal showHelp As Boolean, ByVal textSize As Integer)
    MyBase.new()

    meLinkKey = inLinkKey

    btnContent.TextAlign = ContentAlignment.BottomLeft
    ' The label is one point larger than the help button: with textSize 10 the text is 11 pt and
    ' the "?" is 10 pt.
    btnContent.Font = New Font("Verdana", textSize + 1, FontStyle.Bold)
    btnContent.ForeColor = Color.FromArgb(255, 57, 170, 90)
    btnContent.Dock = DockStyle.Fill
    btnContent.Cursor = Cursors.Hand
    btnContent.Text = inText
    btnContent.Width = 290

    btnHelp.Font = New Font("Verdana", textSize, FontStyle.Bold)
    btnHelp.ForeColor = Color.FromArgb(255, 57, 170, 90)
    btnHelp.Dock = DockStyle.Right
    btnHelp.Text = "?"
    btnHelp.Width = 22
    btnHelp.ColorStyle = ColorStyle.green

    Me.Dock = DockStyle.Top
    Me.Height = 22

    Me.Controls.Add(btnContent)
    ' When the button is not added, HelpClicked can never be raised for this panel.
    If showHelp Then
      Me.Controls.Add(btnHelp)
    End If
  End Sub

  Public ReadOnly Property LinkKey() As String
    Get
      Return meLinkKey
    End Get
  End Property

  Private Sub lblHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHelp.Click
    RaiseEvent HelpClicked(Me)
  End Sub

  Private Sub lblContent_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnContent.Click
    RaiseEvent LinkClicked(Me)
  End Sub
End Class

Public Class SipStartPageHeader
  Inherits Label
  Public Sub New(ByVal inText As String)
    Me.Text = inText
    ' AutoSize is off so that the fixed 35-pixel height holds instead of the label sizing itself
    ' to its text.
    Me.AutoSize = False
    Me.Dock = DockStyle.Top
    Me.Height = 35
    Me.Font = New Font("Verdana", 10, FontStyle.Bold)
  End Sub
End Class
