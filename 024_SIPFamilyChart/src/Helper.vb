' Builds and tracks the nodes and links drawn on the famDiag diagram of a FormFamilyChart.
' BuildBox creates or reuses a node for a caller id, styles it and adds it to the diagram.
' BuildConnection draws an arrowed polyline between two nodes and tags it with a link type.
' HideConnections and ShowConnections switch links of one type off or on, and they record hidden
' types so that links built later for those types start hidden. Diagram objects are created inside
' Invoke so the work runs on the form's UI thread.
Imports MindFusion.Diagramming
Imports MindFusion.Common
Imports IxsaLix.DBCommon
Imports VelneZa
Imports LngSelect

Public Class FlowChartManager
    ''' <summary>
    ''' Maps each caller id to the node built for it. Entries are never removed, so a later BuildBox
    ''' call with the same id restyles the existing node.
    ''' </summary>
    Dim _boxes As New Dictionary(Of String, lstitmBox)
    ''' <summary>
    ''' Only the keys are used; they are the link types currently hidden.
    ''' </summary>
    Dim _hideConnectionTypes As New Dictionary(Of Long, Color)
    Dim _formFamilyChart As FormFamilyChart
    Dim m_rootbox As ShapeNode

    Public Sub New(ByVal inFormFamilyChart As FormFamilyChart)
        _formFamilyChart = inFormFamilyChart
    End Sub

    Public Function GetBox(ByVal id As String) As ShapeNode
        If _boxes.ContainsKey(id) Then
            Return _boxes(id).bx
        Else
            Return Nothing
        End If
    End Function

    Public Sub HideConnections(ByVal typ As Long)
        If _hideConnectionTypes.ContainsKey(typ) Then
            Exit Sub
        End If
        _hideConnectionTypes.Add(typ, New Color)
        ' FindLink returns a link whose Tag matches. Each found link is retagged -2 so the next
        ' search moves on to another link; without this, the loop would find the same link
        ' forever.
        Dim tlink As DiagramLink = _formFamilyChart.famDiag.FindLink(typ)
        While Not tlink Is Nothing
            tlink.Tag = -2

            tlink.Visible = False
            tlink = _formFamilyChart.famDiag.FindLink(typ)
        End While

        ' Second pass gives every -2 link its type back, so later Hide or Show calls can find it
        ' again.
        tlink = _formFamilyChart.famDiag.FindLink(-2)
        While Not tlink Is Nothing
            tlink.Tag = typ
            tlink = _formFamilyChart.famDiag.FindLink(-2)
        End While
    End Sub

    Public Function BuildConnection(ByVal src As ShapeNode, ByVal dest As ShapeNode, Optional ByVal txt As String = "", Optional ByVal c As Color = Nothing, Optional ByVal typ As Int64 = 0) As DiagramLink
        Dim famidLink As DiagramLink = Nothing
        ' Returns Nothing when either endpoint is missing, for example when GetBox found no node
        ' for an id.
        If src Is Nothing Or dest Is Nothing Then Return Nothing

        ' The lambda assigns famidLink from the UI thread; Invoke waits, so the link exists before
        ' it is styled below.
        _formFamilyChart.Invoke(New MethodInvoker(Sub() famidLink = _formFamilyChart.famDiag.Factory.CreateDiagramLink(src, dest)))

        famidLink.Shape = LinkShape.Polyline
        famidLink.Text = txt

        ' Any non-empty c turns on custom styling: the line gets a colour from randColor, and the
        ' fill and text turn black.
        If Not c.IsEmpty Then
            famidLink.Pen = New MindFusion.Drawing.Pen(New MindFusion.Drawing.SolidBrush(randColor), 0.9)
            famidLink.Brush = New MindFusion.Drawing.SolidBrush(System.Drawing.Color.Black)
            famidLink.TextBrush = New MindFusion.Drawing.SolidBrush(System.Drawing.Color.Black)
        End If

        famidLink.HeadPen = New MindFusion.Drawing.Pen(New MindFusion.Drawing.SolidBrush(System.Drawing.Color.Black), 1)
        famidLink.HeadShapeSize = 8
        famidLink.HeadShape = ArrowHeads.Triangle
        famidLink.ShadowOffsetX = 0
        famidLink.ShadowOffsetY = 0
        ' The type in Tag is what Hide and ShowConnections search for; a link whose type is
        ' already hidden is created invisible.
        famidLink.Tag = typ
        If _hideConnectionTypes.ContainsKey(typ) Then
            famidLink.Visible = False
        End If

        Return famidLink
    End Function

    Public Function BuildBox(ByVal id As String, ByVal text As String, ByVal align As StringFormat, _
                             Optional ByVal nodeBrush As MindFusion.Drawing.LinearGradientBrush = Nothing, _
                             Optional ByVal nodePen As MindFusion.Drawing.Pen = Nothing, _
                             Optional ByVal bdcolor As MindFusion.Drawing.Pen = Nothing, _
                             Optional ByVal fcolor As Color = Nothing, _
                             Optional ByVal width As Int64 = 0, _
                             Optional ByVal sAnchorPattern As String = "", _
                             Optional ByVal docid As String = "") As ShapeNode
        Dim titlebox As ShapeNode
        titlebox = GetBox(id)
        ' Width, text, alignment and docid take effect only when the node is first created. A node
        ' that is reused only gets its brush, pen and text colour applied again.
        If titlebox Is Nothing Then
            ' Width 0 becomes 50; the height always starts at 25.
            If width = 0 Then width = 50
            _formFamilyChart.Invoke(New MethodInvoker(Sub() titlebox = _formFamilyChart.famDiag.Factory.CreateShapeNode(0, 0, width, 25)))
            titlebox.Shape = Shapes.Rectangle
            titlebox.EnableStyledText = True 'prop
            titlebox.PolygonalTextLayout = True 'prop
            ' The node's Id gets docid, not the dictionary key id.
            titlebox.Id = docid
            titlebox.Text = text
            titlebox.Font = New Font("Arial", 9, GraphicsUnit.World)
            Dim thick As New Thickness
            titlebox.TextFormat = align
            titlebox.EnabledHandles = AdjustmentHandles.Move
            thick.Left = 4
            thick.Top = 4
            thick.Right = 4
            thick.Bottom = 4
            titlebox.TextPadding = thick

            ' When there is text, the node widens to fit it and keeps its height of 25; with empty
            ' text it stays at the starting width.
            If text.Length > 0 Then
                _formFamilyChart.Invoke(New MethodInvoker(Sub() titlebox.ResizeToFitText(FitSize.KeepHeight)))
            End If

            Dim lstBox As New lstitmBox
            lstBox.bx = titlebox
            lstBox.id = id
            _boxes.Add(id, lstBox)
        End If
        If Not nodeBrush Is Nothing Then
            titlebox.Brush = nodeBrush
        Else
            titlebox.Brush = New MindFusion.Drawing.LinearGradientBrush(System.Drawing.Color.Gray, System.Drawing.Color.White, 90)
        End If
        If Not fcolor.IsEmpty Then
            titlebox.TextBrush = New MindFusion.Drawing.SolidBrush(fcolor)
        End If
        If Not bdcolor Is Nothing Then
            titlebox.Pen = bdcolor
        Else
            titlebox.Pen = New MindFusion.Drawing.Pen(New MindFusion.Drawing.SolidBrush(System.Drawing.Color.Gray), 0.3)
        End If

        ' The Contains check stops a reused node from being added to the diagram twice.
        _formFamilyChart.Invoke(New MethodInvoker(Sub() If Not _formFamilyChart.famDiag.Nodes.Contains(titlebox) Then _formFamilyChart.famDiag.Nodes.Add(titlebox)))

        Return titlebox
    End Function

    ''' <summary>
    ''' Uses the same retag-and-restore search as HideConnections, and also takes the type out of
    ''' the hidden set so new links of that type are visible.
    ''' </summary>
    Public Sub ShowConnections(ByVal typ As Long)
        If _hideConnectionTypes.ContainsKey(typ) Then
            _hideConnectionTypes.Remove(typ)
        End If
        Dim tlink As DiagramLink = _formFamilyChart.famDiag.FindLink(typ)
        While Not tlink Is Nothing
            tlink.Tag = -2

            tlink.Visible = True
            tlink = _formFamilyChart.famDiag.FindLink(typ)
        End While

        tlink = _formFamilyChart.famDiag.FindLink(-2)
        While Not tlink Is Nothing
            tlink.Tag = typ
            tlink = _formFamilyChart.famDiag.FindLink(-2)
        End While
    End Sub

    Private Function randColor() As System.Drawing.Color
        Dim g, b As Integer
        Dim c As System.Drawing.Color
        Dim i As Integer
        Randomize()
        ' Rnd lies in [0,1), so each channel is 0 to 253, for example Rnd 0.5 gives 127; alpha is
        ' always 255.
        i = Int(254 * Rnd() + 0)
        Randomize()
        g = Int(254 * Rnd() + 0)
        Randomize()
        b = Int(254 * Rnd() + 0)
        c = System.Drawing.Color.FromArgb(255, i, g, b)
        Return c
    End Function

End Class

''' <summary>
''' The RS_ values are distinct powers of two, so they can be ORed into one mask; RS_ALL, which is
''' -1, has every bit set.
''' </summary>
Public Class Constants
    Public Const RS_ALL As Long = -1
    Public Enum E_flags
        F_NORS = 1
        F_ONLYBASELINKS = 2
    End Enum

    Public Const RS_NOTSPECIFIED As Int32 = 0
    Public Const RS_PUBLISHED As Long = 2
    Public Const RS_GRANTED As Long = 4
    Public Const RS_DEAD As Long = 8
    Public Const RS_UTILITY As Long = 16

    Public Const LEGENDID As String = "LEGEND"
    Public Const LINKS_BASE As Long = 1
    Public Const LINKS_ADDITIONAL As Long = 2

End Class
