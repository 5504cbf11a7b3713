Imports System.Windows.Forms
Imports System.Drawing

''' <summary>
''' Each list entry holds a numeric key, the shown text and an optional image. toString returns the
''' text, which is what the combo box lists.
''' </summary>
Public Class ComboBoxItem
    Public m_Key As Long
    Public m_Text As String
    Public m_Image As Image

    Public Sub Preset(text As String, Key As Long, Img As Image)
        m_Key = Key
        m_Text = text
        m_Image = Img
    End Sub

    Public Sub New(text As String, Key As Long)
        Preset(text, Key, Nothing)
    End Sub

    Public Sub New(text As String, Key As Long, Img As Image)
        Preset(text, Key, Img)
    End Sub

    Public Overrides Function toString() As String
        Return m_Text
    End Function
End Class

Public Class ComboBoxExt
    Inherits ComboBox

    Public Sub New()
        MyBase.New()

    End Sub

    Public Property SelectedKey As Long
        Get
            ' A result of -1 means nothing is selected. Every entry in Items must be a
            ' ComboBoxItem, because the cast here and the typed loops below rely on it.
            Dim nKey As Long = -1
            Dim combo1Item As ComboBoxItem = CType(SelectedItem, ComboBoxItem)
            If Not combo1Item Is Nothing Then
                nKey = combo1Item.m_Key
            End If
            Return nKey
        End Get

        Set(ByVal value As Long)
            ' The loop does not stop at a match, so if keys repeat, the last matching item is
            ' selected. An unknown key leaves the selection as it was.
            For Each comboItem As ComboBoxItem In Me.Items
                If comboItem.m_Key = value Then
                    SelectedItem = comboItem
                End If
            Next
        End Set
    End Property

    Public Function HasKey(inKey As Long) As Boolean
        Dim fFound As Boolean = False
        ' This is a linear scan that stops at the first matching key.
        For Each comboItem As ComboBoxItem In Me.Items
            If (comboItem.m_Key = inKey) Then
                fFound = True
                Exit For
            End If
        Next
        Return fFound
    End Function

    Public Sub AdaptWidthToText()
        Dim maxWidth As Integer
        Using gr As Graphics = Me.CreateGraphics()
            For Each comboItem As ComboBoxItem In Me.Items
                Dim width As Integer = TextRenderer.MeasureText(comboItem.m_Text, Me.Font).Width
                If (width > maxWidth) Then
                    maxWidth = width
                End If
            Next
        End Using
        ' The drop-down is only ever widened. A widest item of 150 px against a DropDownWidth of
        ' 121 gives 150, while an empty list measures 0 and changes nothing.
        If (maxWidth > Me.DropDownWidth) Then
            Me.DropDownWidth = maxWidth
        End If
    End Sub

End Class

Public Class ImageComboBoxExt
    Inherits ComboBoxExt

    Public Sub New()
        MyBase.New()
        ' Owner drawing is what makes the DrawItem handler below run for each entry.
        DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        DrawMode = Windows.Forms.DrawMode.OwnerDrawVariable
    End Sub

    Private Sub ComboBoxDrawItemEvent(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles Me.DrawItem
        e.DrawBackground()
        ' Index -1 means there is no item to draw, so only the background and the focus rectangle
        ' are painted.
        If e.Index <> -1 Then
            Dim Combo1Item As ComboBoxItem = CType(Me.Items.Item(e.Index), ComboBoxItem)
            If Combo1Item.m_Image IsNot Nothing Then
                ' The image is drawn as an ItemHeight-sized square at the left, and the text
                ' starts ItemHeight pixels further right.
                e.Graphics.DrawImage(Combo1Item.m_Image, e.Bounds.X, e.Bounds.Y, ItemHeight, ItemHeight)
                e.Graphics.DrawString(Combo1Item.m_Text, Me.Font, Brushes.Black, New RectangleF(e.Bounds.X + ItemHeight, e.Bounds.Y, DropDownWidth, ItemHeight))
            Else
                e.Graphics.DrawString(Combo1Item.m_Text, Me.Font, Brushes.Black, New RectangleF(e.Bounds.X, e.Bounds.Y, DropDownWidth, ItemHeight))
            End If
        End If
        e.DrawFocusRectangle()

    End Sub
End Class
