' Colors assignee labels in a MindFusion diagram and builds its assignee legend. assHighlighting
' matches each name in the builder's assigneeList against the text in parentheses after "Ass" in a
' node Id, as extracted by boxIdParser. setCount refreshes each count from the current nodes, and
' createLegendNodes sorts the list and prints count and countTotal, so setCount should run first
' for the legend to be current. markAllAssignees appends a bold colored name to matching nodes.
' Common supplies the parser, color helpers and an eight-digit date parser.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices



Imports LngSelect
Imports INavOptions
Imports VelneZa

Public Class assHighlighting
    ''' <summary>
    ''' Source of assigneeList, which all three methods share and change (counts reset, list
    ''' re-sorted).
    ''' </summary>
    Dim builder As TreeBuilder
    Sub New(ByVal bd As TreeBuilder)
        builder = bd
    End Sub
    ''' <summary>
    ''' Zeroes each assignee's count, then adds one for every node whose parsed Ass value equals the
    ''' name exactly, so repeated calls don't accumulate.
    ''' </summary>
    Public Sub setCount(ByVal diag As MindFusion.Diagramming.Diagram)

        Dim toCheck As String
        Dim com As New Common
        Dim mybox As MindFusion.Diagramming.DiagramNode
    
        For Each ass As Assignees In builder.assigneeList
            ass.count = 0
            For Each mybox In diag.Nodes
                toCheck = com.boxIdParser(mybox.Id.ToString, "Ass")
                If toCheck = ass.Name Then
                    ass.count += 1
                End If
            Next
        Next

    End Sub
   
    ''' <summary>
    ''' Appends a new styled-text line to each matching node on every call, so calling it twice adds
    ''' the label twice.
    ''' </summary>
    Public Sub markAllAssignees(ByVal diag As MindFusion.Diagramming.Diagram)
        Dim toCheck As String
        Dim com As New Common
        Dim mybox As MindFusion.Diagramming.ShapeNode
        For Each ass In builder.assigneeList
            For Each mybox In diag.Nodes
                Dim newset As RectangleF
                If mybox.Id IsNot "LegendAss" And mybox.Id IsNot "Legend" And mybox.Id IsNot "Ass" Then
                    Dim bcol As String
                    toCheck = com.boxIdParser(mybox.Id.ToString, "Ass")

                    If ass.Name = toCheck Then

                        ' Names over 10 characters are cut to their first 9, e.g. a 12-character
                        ' name shows 9; a 10-character name stays whole.
                        If toCheck.Length > 10 Then
                            toCheck = toCheck.Substring(0, 9)
                        End If
                        mybox.PolygonalTextLayout = True
                        bcol = "#" & Common.ColorToHexString(ass.color)
                        mybox.Text = mybox.Text & vbCrLf & "<b><color=" & bcol & ">" & toCheck & "</color></b>"
                        ' Fits the box to the longer text, then widens the fitted bounds by 10
                        ' units.
                        mybox.ResizeToFitText(MindFusion.Diagramming.FitSize.KeepRatio)
                        mybox.ResizeToFitText(MindFusion.Diagramming.FitSize.KeepWidth)
                        newset = mybox.GetBounds
                        mybox.Resize(newset.Width + 10, newset.Height)
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Lays one row of 93×35 boxes at y=35 and x = 5 + 93×index: header at index 0, up to ten
    ''' assignees, then "No assignee available"; with ten or more assignees that last box sits at
    ''' x=1028, with none at x=98.
    ''' </summary>
    Public Sub createLegendNodes(ByVal diag As MindFusion.Diagramming.Diagram)
        Dim box As New MindFusion.Diagramming.ShapeNode
        Dim incr As Int32 = 0
        Dim name As String
        Const ypos As Single = 35
        Const width As Integer = 93
        Const height As Single = 35
        box = diag.Factory.CreateShapeNode(5 + (width * incr), ypos, width, height)
        box.Shape = MindFusion.Diagramming.Shapes.Rectangle
        box.EnableStyledText = True
        box.PolygonalTextLayout = True
        box.Id = "LegendAssTop10"
        box.Text = "Top 10 Assignees"
        box.Font = New Font("Arial", 9, GraphicsUnit.World)
        box.TextFormat = StringFormat.GenericDefault
        box.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.White, Color.White, 90)
        ' Locked and excluded from layout so the legend keeps its row when the diagram is
        ' arranged.
        box.Locked = True
        box.IgnoreLayout = True
        Dim aPane As MindFusion.Diagramming.Thickness
        aPane.Left = 2
        aPane.Top = 2
        aPane.Right = 2
        aPane.Bottom = 2
        box.TextPadding = aPane

        diag.Nodes.Add(box)
        incr += 1
        ' Sorts the builder's shared list in place, so its new order is seen by later callers too.
        builder.assigneeList.Sort(New AssigneesComparer)
        Dim counter As Int64 = 0
        For Each ass As Assignees In builder.assigneeList
            If counter = 10 Then
                Exit For
            End If
            box = diag.Factory.CreateShapeNode(5 + (width * incr), ypos, width, height)
            box.Shape = MindFusion.Diagramming.Shapes.Rectangle
            box.EnableStyledText = True
            box.PolygonalTextLayout = True
            box.Id = "LegendAss"

            ' Tooltip keeps the full name, since the shown text may be cut below.
            box.ToolTip = ass.Name

            name = ass.Name
            While name.IndexOf(vbCrLf) > -1
                name = name.Replace(vbCrLf, "")
            End While


            ' Names over 15 characters are cut to their first 14, e.g. a 20-character name shows
            ' 14.
            If name.Length > 15 Then
                name = name.Substring(0, 14)
            End If
            Dim bcol As String
            bcol = "#" & Common.ColorToHexString(ass.color)
            ' Second line shows a localized label (text id 1050) with count, then countTotal in
            ' parentheses.
            box.Text = "<b><color=" & bcol & ">" & name & "</color></b>" & vbCrLf & LngSelect.LocalisationDb.GetLng(1050) & ": " & ass.count & " Total: (" & ass.countTotal & ")"

            box.Font = New Font("Arial", 9, GraphicsUnit.World)
            box.TextFormat = StringFormat.GenericDefault
            box.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.White, Color.White, 90)
            box.Locked = True
            box.IgnoreLayout = True
            aPane.Left = 2
            aPane.Top = 2
            aPane.Right = 2
            aPane.Bottom = 2
            box.TextPadding = aPane

            diag.Nodes.Add(box)
            incr += 1
            counter += 1
        Next

        box = diag.Factory.CreateShapeNode(5 + (width * incr), ypos, width, height)
        box.Shape = MindFusion.Diagramming.Shapes.Rectangle
        box.EnableStyledText = True
        box.PolygonalTextLayout = True
        box.Id = "LegendAss"

        box.Text = "No assignee available"
        box.Font = New Font("Arial", 9, GraphicsUnit.World)
        box.TextFormat = StringFormat.GenericDefault
        box.Brush = New MindFusion.Drawing.LinearGradientBrush(Color.White, Color.White, 90)
        box.Locked = True
        box.IgnoreLayout = True
        
        aPane.Left = 2
        aPane.Top = 2
        aPane.Right = 2
        aPane.Bottom = 2
        box.TextPadding = aPane
        diag.Nodes.Add(box)

    End Sub
End Class
Public Class Common
    Private Shared hexDigits As Char() = _
        {"0"c, "1"c, "2"c, "3"c, _
         "4"c, "5"c, "6"c, "7"c, _
         "8"c, "9"c, "A"c, "B"c, _
         "C"c, "D"c, "E"c, "F"c}
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Returns a random color
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function randColor() As Color
        ' Int(254 * Rnd()) yields 0 through 253 per channel, so 254 and 255 never occur; alpha is
        ' always 255.
        Randomize()
        Dim r As Integer = Int((254 * Rnd()) + 0)
        Randomize()
        Dim g As Integer = Int((254 * Rnd()) + 0)
        Randomize()
        Dim b As Integer = Int((254 * Rnd()) + 0)
        Return Color.FromArgb(255, r, g, b)
    End Function

    ''' <summary>
    ''' This function makes sure that a color is different than black
    ''' </summary>
    ''' <param name="Color">Color to be checked</param>
    ''' <param name="assLst">These colors exist already</param>
    ''' <returns>true if color is ok</returns>
    ''' <remarks></remarks>
    Function CheckIfGoodColor(ByVal Color As Color, ByVal assLst As List(Of Assignees)) As Boolean
        ' Blackcolor is the default Color, so difference is just the candidate's R+G+B; the loop
        ' ignores each assignee, so an empty assLst returns True.
        Dim Blackcolor As Color
        For Each ass In assLst
            Dim difference As Int64 = (Math.Abs(CLng(Blackcolor.R) - CLng(Color.R)) + Math.Abs(CLng(Blackcolor.G) - CLng(Color.G)) + Math.Abs(CLng(Blackcolor.B) - CLng(Color.B)))
            ' E.g. (50, 40, 30) sums to 120 and fails; (100, 30, 20) sums to 150 and passes.
            If difference < 140 Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Serch for a custom data (ID) text in a Diagram box
    ''' </summary>
    ''' <param name="text">Serch for this text</param>
    ''' <param name="srchVal">Get Value after this value</param>
    ''' <returns>Returns the Id text</returns>
    ''' <remarks></remarks>
    Public Function boxIdParser(ByVal text As String, ByVal srchVal As String) As String
        Dim strStartPos As Int32 = 0
        Dim strEndPos As Int32 = 0
        Dim retStr As String

        ' Takes the first srchVal, the first "(" after it and the next ")", returning the text
        ' between; "x Ass(ABC) y" with "Ass" gives "ABC", and any missing piece gives "".
        strStartPos = text.IndexOf(srchVal)
        If strStartPos = -1 Then
            Return ""
        End If
        strStartPos = text.IndexOf("(", strStartPos)
        If strStartPos = -1 Then
            Return ""
        End If
        strEndPos = text.IndexOf(")", strStartPos)
        If strEndPos = -1 Then
            Return ""
        End If
        retStr = text.Substring(strStartPos + 1, strEndPos - strStartPos - 1)
        Return retStr
    End Function

    ''' <summary>
    ''' Reads characters 0–3 as year, 4–5 as month, 6–7 as day; shorter input throws from Substring,
    ''' non-digits from CInt.
    ''' </summary>
    Function Number2Date(ByVal Number As String) As Date
        Dim myMonth As Integer = CInt(Number.Substring(4, 2))
        Dim myDay As Integer = CInt(Number.Substring(6, 2))
        Dim myYear As Integer = CInt(Number.Substring(0, 4))
        Return New Date(myYear, myMonth, myDay)
    End Function

    ''' <summary>
    ''' Returns uppercase RRGGBB without "#" and ignores alpha, e.g. R=255, G=128, B=0 gives
    ''' "FF8000".
    ''' </summary>
    Public Shared Function ColorToHexString(ByVal color As Color) As String
        Dim bytes(2) As Byte
        bytes(0) = color.R
        bytes(1) = color.G
        bytes(2) = color.B

        Dim chars(bytes.Length * 2 - 1) As Char

        For i As Integer = 0 To bytes.Length - 1
            Dim hex As Integer = CInt(bytes(i))
            ' High nibble by shifting right 4, low nibble by masking with &HF; 128 gives "8" then
            ' "0".
            chars(i * 2) = hexDigits(hex >> 4)
            chars(i * 2 + 1) = hexDigits(hex And &HF)
        Next

        Return New String(chars)
    End Function

End Class
