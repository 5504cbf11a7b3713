' Holds one column's settings (index, header text, width, minimum width and the two resize flags)
' as public fields. Each longer constructor overload sets one more field, and the rest keep their
' declared defaults.
Namespace Controls

Public Class SipColumnInfo
    ''' <summary>
    ''' Declared Long, but every constructor takes an Integer index, which is widened here.
    ''' </summary>
    Public Index As Long = 0
    Public Text As String = ""
    Public DynamicResize As Boolean = False
    Public Resizable As Boolean = True
    Public Width As Integer = 50
    Public MinWidth As Integer = 0

    ''' <summary>
    ''' With this overload, Width stays 50, DynamicResize False, MinWidth 0 and Resizable True.
    ''' </summary>
    Public Sub New(inIndex As Integer, inText As String)
        Index = inIndex
        Text = inText
    End Sub

    Public Sub New(inIndex As Integer, inText As String, inWidth As Integer)
        Index = inIndex
        Text = inText
        Width = inWidth
    End Sub

    Public Sub New(inIndex As Integer, inText As String, inWidth As Integer, inDynamicResize As Boolean)
        Index = inIndex
        Text = inText
        Width = inWidth
        DynamicResize = inDynamicResize
    End Sub

    Public Sub New(inIndex As Integer, inText As String, inWidth As Integer, inDynamicResize As Boolean, inMinWidth As Integer)
        Index = inIndex
        Text = inText
        Width = inWidth
        DynamicResize = inDynamicResize
        MinWidth = inMinWidth
    End Sub

    ''' <summary>
    ''' Only this overload sets Resizable; the others leave it True.
    ''' </summary>
    Public Sub New(inIndex As Integer, inText As String, inWidth As Integer, inDynamicResize As Boolean, inMinWidth As Integer, inResizable As Boolean)
        Index = inIndex
        Text = inText
        Width = inWidth
        DynamicResize = inDynamicResize
        MinWidth = inMinWidth
        Resizable = inResizable
    End Sub

End Class
End Namespace
