Imports System.Windows.Forms

''' <summary>
''' A search box over a tree with check boxes. Enter in the box or the Find button raises
''' SearchEvent; checking or selecting a node raises SelectionChanged.
''' </summary>
Public Class TreeListViewCtrl
    Inherits UserControl

    Public Event SelectionChanged As EventHandler
    Public Event TreeNodeDoubleClick As TreeNodeMouseClickEventHandler
    Public Event SearchEvent()

    Public WithEvents TextBox1 As New TextBox With {.Dock = DockStyle.Fill}
    Public WithEvents TreeView1 As New TreeViewExt With {.Dock = DockStyle.Fill, .CheckBoxes = True, .FullRowSelect = True}
    Private WithEvents btnFind As New Button With {.Dock = DockStyle.Right, .Text = "Find", .AutoSize = True}

    Public Sub New()
        Dim searchBar As New Panel With {.Dock = DockStyle.Top, .Height = TextBox1.Height}
        searchBar.Controls.Add(TextBox1)
        searchBar.Controls.Add(btnFind)
        Controls.Add(TreeView1)
        Controls.Add(searchBar)
    End Sub

    ''' <summary>Adds the node to parentNodes unless a sibling has its key (or, for key -1, its UniqueKey).</summary>
    Public Sub AddNode(ByVal parentNodes As TreeNodeCollection, ByVal nde As TreeNodeExt)
        TreeView1.AddNode(parentNodes, nde, False)
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            RaiseEvent SearchEvent()
        End If
    End Sub

    Private Sub btnFind_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFind.Click
        RaiseEvent SearchEvent()
    End Sub

    Private Sub TreeView1_Changed(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeView1.AfterCheck, TreeView1.AfterSelect
        RaiseEvent SelectionChanged(Me, e)
    End Sub

    Private Sub TreeView1_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseDoubleClick
        RaiseEvent TreeNodeDoubleClick(Me, e)
    End Sub
End Class
