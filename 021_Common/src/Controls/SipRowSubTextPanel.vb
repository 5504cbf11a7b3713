Namespace Controls

  ''' <summary>
  ''' Holds the sub-text controls of one SipViewRow; the grid lays it over the row.
  ''' </summary>
  Public Class SipRowSubTextPanel
    Inherits System.Windows.Forms.Panel

    Private meRow As SipViewRow

    Public Sub New(row As SipViewRow)
      meRow = row
    End Sub

    Public ReadOnly Property Row As SipViewRow
      Get
        Return meRow
      End Get
    End Property

  End Class

End Namespace
