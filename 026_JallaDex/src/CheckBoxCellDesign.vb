' Draws a cell as a themed check box. The checked state comes either from the row's value at
' ValueIdx or, when the design is built with a CheckBoxColumn, from that column's selection. The
' visual state is then chosen from enabled, hover and checked.
Imports ModelInterfaces
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyles
Imports Common.Tools
Public Class CheckBoxCellDesign
    Inherits CellDesign
    Protected m_col As CheckBoxColumn

    Public Sub New()
        MyBase.New()
        m_col = Nothing
    End Sub

    Sub New(ByVal col As CheckBoxColumn)
        MyBase.New()
        m_col = col
    End Sub

    Public Overrides Sub DrawCellValue(ByVal g As System.Drawing.Graphics, ByVal valueObj As ModelInterfaces.IGetValue, ByVal listCol As Column, ByVal rectangle As System.Drawing.Rectangle, ByVal status As CellStatus, ByVal isenabled As Boolean)
        Dim checked As Boolean
        ' Without a column, the row value at ValueIdx is cast with CBool, so it must convert to
        ' Boolean.
        If m_col Is Nothing Then
            checked = CBool(valueObj.GetValue(m_valueIdx))
        Else
            ' Rows that the selection cannot check get no check box at all, so the cell stays
            ' blank.
            If m_col.CanCheck(valueObj) = False Then
                Exit Sub
            Else
                checked = m_col.GetIsChecked(valueObj)
            End If
        End If
        ' The disabled check comes before hover, so a disabled cell under the mouse still draws a
        ' disabled box.
        If isenabled = False Then
            If checked Then
                ' In every state the box sits 2 px in from the cell's top-left corner.
                CheckBoxRenderer.DrawCheckBox(g, New Point(rectangle.X + 2, rectangle.Y + 2), CheckBoxState.CheckedDisabled)
            Else
                CheckBoxRenderer.DrawCheckBox(g, New Point(rectangle.X + 2, rectangle.Y + 2), CheckBoxState.UncheckedDisabled)
            End If
        Else
            ' CellStatus is tested as a bit flag, so mouseover counts even when other status bits
            ' are set with it.
            If (status And CellStatus.mouseover) = CellStatus.mouseover Then
                If checked Then
                    CheckBoxRenderer.DrawCheckBox(g, New Point(rectangle.X + 2, rectangle.Y + 2), CheckBoxState.CheckedHot)
                Else
                    CheckBoxRenderer.DrawCheckBox(g, New Point(rectangle.X + 2, rectangle.Y + 2), CheckBoxState.UncheckedHot)
                End If
            Else
                If checked Then
                    CheckBoxRenderer.DrawCheckBox(g, New Point(rectangle.X + 2, rectangle.Y + 2), CheckBoxState.CheckedNormal)
                Else
                    CheckBoxRenderer.DrawCheckBox(g, New Point(rectangle.X + 2, rectangle.Y + 2), CheckBoxState.UncheckedNormal)
                End If
            End If

        End If
    End Sub
End Class
