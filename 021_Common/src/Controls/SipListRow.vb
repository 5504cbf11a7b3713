Namespace Controls

''' <summary>
''' Main panel activated from SipList
''' Row object contains any needed 
''' custom visual children.
''' SetInfo must be overriden and Init calls on the 
''' mBodyPanel and  mcellPanel Controls
''' non cells or body children panel must be added to mBodyPanel
''' they will be added to children to the FILL side of this row header...
''' </summary>
''' <remarks></remarks>
Public Class SipListRow
    Inherits Panel
#Region " public vars "
    Public Index As Long = 0
    Public IsUsed As Boolean = False
#End Region
#Region " protected vars "
    Protected mCellPanel As New Panel
    Protected mBodyPanel As New Panel
#End Region
#Region " public events "
    Public Event RowMouseDown(row As SipListRow, srcCtrl As Control, e As MouseEventArgs)
    Public Event RowKeyDown(sender As Object, srcCtrl As Control, e As KeyEventArgs)
    Public Event RowKeyUp(sender As Object, srcCtrl As Control, e As KeyEventArgs)
#End Region
#Region " public methods "
    Sub New()
        Me.Height = 70
        Me.BackColor = Color.FromArgb(255, 220, 220, 220)
        mCellPanel.Height = 22

        mCellPanel.Dock = DockStyle.Top
        mBodyPanel.Dock = DockStyle.Fill

        mCellPanel.BackColor = Me.BackColor
        mBodyPanel.BackColor = Me.BackColor


        '' add the cell panel last, these components are drawn in reverse order
        Me.Controls.Add(mBodyPanel)  '' body panel is the main one, cell panel is just one row 
        Me.Controls.Add(mCellPanel)
    End Sub
    ''' <summary>
    ''' Empty here; subclasses fill the row from the info.
    ''' </summary>
    Overridable Sub SetInfo(ifo As SipRowInfo)

    End Sub
    ''' <summary>
    ''' will create the cell controls from given column info list
    ''' ONLY use this if you have static column definitions...
    ''' </summary>
    ''' <param name="ciLst"></param>
    ''' <remarks></remarks>
    Overridable Sub InitCells(ciLst As Dictionary(Of Long, SipColumnInfo))
        For Each ci As SipColumnInfo In ciLst.Values
            mCellPanel.Controls.Add(CreateCellControl(ci))
            ' Moving each new cell to the front makes it dock after the earlier ones, so cells run
            ' left to right in dictionary order. The lookup needs the cell named by its column
            ' Index, as CreateCellControl does, and indexes that are unique.
            mCellPanel.Controls.SetChildIndex(mCellPanel.Controls.Item(ci.Index.ToString), 0)
        Next
    End Sub
    Function GetCellControl(idx As Long) As Control
        ' Returns Nothing when no cell carries that index as its name.
        Return mCellPanel.Controls.Item(idx.ToString)
    End Function
    Private Shared ReadOnly mCellFont As New Font("Verdana", 9, FontStyle.Regular)
    Protected Overridable Function CreateCellControl(ci As SipColumnInfo)
        Return New Label With {.Width = ci.Width, .Dock = DockStyle.Left, .Name = ci.Index.ToString, .TextAlign = ContentAlignment.MiddleCenter, .Font = mCellFont}
    End Function

    ''' <summary>
    ''' -1 when the row has no parent; otherwise 0 is the frontmost child.
    ''' </summary>
    Public ReadOnly Property ZPosition As Integer
        Get
            If Me.Parent Is Nothing Then Return -1
            Return Me.Parent.Controls.GetChildIndex(Me)
        End Get
    End Property
#End Region
#Region " protected methods "
    ''' <summary>
    ''' Custom children go to the body area below the cell strip.
    ''' </summary>
    Protected Sub AddControl(ctrl As Control)
        mBodyPanel.Controls.Add(ctrl)
    End Sub
#End Region
#Region " events "
    Private Sub Ctrl_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ' srcCtrl is whichever hooked control got the press, the row itself or a child.
        RaiseEvent RowMouseDown(Me, sender, e)
    End Sub
    ''' <summary>
    ''' Key input on the row itself reports the row as its source; children report through
    ''' Ctrl_KeyDown.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        RaiseEvent RowKeyDown(Me, Me, e)
    End Sub
    Private Sub Ctrl_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        RaiseEvent RowKeyUp(Me, sender, e)
    End Sub
    Private Sub Ctrl_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        RaiseEvent RowKeyDown(Me, sender, e)
    End Sub
    Private Sub Ctrl_ControlAdded(sender As Object, e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' Every control added to the row, and later to any hooked control, is wired the same way
        ' so that input anywhere inside reaches the row events. Children a control already holds
        ' when it is added are not wired.
        AddHandler e.Control.ControlAdded, AddressOf Ctrl_ControlAdded
        AddHandler e.Control.MouseDown, AddressOf Ctrl_MouseDown
        AddHandler e.Control.KeyDown, AddressOf Ctrl_KeyDown
        AddHandler e.Control.KeyUp, AddressOf Ctrl_KeyUp
    End Sub
#End Region
End Class
End Namespace
