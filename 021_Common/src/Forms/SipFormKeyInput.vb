Namespace Forms
''' <summary>
''' Watches the key strokes of a form or control. A registered key combination raises
''' KeyCombinationPressed and is taken from the control; any other key raises KeyPressed.
''' </summary>
Public Class SipFormKeyInput
    Public Event KeyCombinationPressed(ByVal k As Keys)
    Public Event KeyPressed(ByVal e As KeyEventArgs)

    Private ReadOnly meCombinations As New List(Of Keys)

    Public Sub New(ByVal inCtrl As Control)
        AddForm(inCtrl)
    End Sub

    ''' <summary>
    ''' Also listens to this form or control; a form sees its children's keys first.
    ''' </summary>
    Public Sub AddForm(ByVal inCtrl As Control)
        If TypeOf inCtrl Is Form Then DirectCast(inCtrl, Form).KeyPreview = True
        RemoveHandler inCtrl.KeyDown, AddressOf Ctrl_KeyDown
        AddHandler inCtrl.KeyDown, AddressOf Ctrl_KeyDown
    End Sub

    Public Sub AddKeyCombination(ByVal k As Keys)
        If Not meCombinations.Contains(k) Then meCombinations.Add(k)
    End Sub

    Public Sub Clear()
        meCombinations.Clear()
    End Sub

    Private Sub Ctrl_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If meCombinations.Contains(e.KeyData) Then
            e.Handled = True
            e.SuppressKeyPress = True
            RaiseEvent KeyCombinationPressed(e.KeyData)
        Else
            RaiseEvent KeyPressed(e)
        End If
    End Sub
End Class
End Namespace
