Imports System
Imports System.Windows.Forms

Public Class DataGridviewRowExtCollection
    Inherits DataGridViewRowCollection

    Public Sub New(view As DataGridViewExt)
        MyBase.New(view)

    End Sub

    ''' <summary>
    ''' Any failure of the base Add is shown in a message box instead of being thrown. The method
    ''' then returns -1 in place of a row index, so callers must check for it.
    ''' </summary>
    Public Overloads Overrides Function Add(ByVal newRow As DataGridViewRow) As Integer
        Dim nRow As Integer
        Try
            nRow = MyBase.Add(newRow)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            nRow = -1
        End Try


        Return nRow
    End Function
End Class
