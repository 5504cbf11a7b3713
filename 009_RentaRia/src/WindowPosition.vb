''' <summary>
''' Stored size and position of windows that are no SipSimpleForm (the WPF login and other WPF
''' windows), kept in the same store as the forms: SipSimpleForm.PositionSaver. While no store is
''' set, nothing is loaded or saved.
''' </summary>
Public Class WindowPosition
    Public Shared ReadOnly Property Instance As New WindowPosition

    ''' <summary>Fills rect and isMax from the stored entry of the window; leaves both as they are when there is none.</summary>
    Public Sub LoadStartRect(ByVal name As String, ByRef rect As Rectangle, ByRef isMax As Boolean)
        Dim saver = Common.Forms.SipSimpleForm.PositionSaver
        Dim width, height, x, y As Integer
        If saver IsNot Nothing AndAlso saver.Load(name, width, height, x, y, isMax) Then
            rect = New Rectangle(x, y, width, height)
        End If
    End Sub

    Public Sub Save(ByVal name As String, ByVal rect As Rectangle, ByVal isMax As Boolean)
        Dim saver = Common.Forms.SipSimpleForm.PositionSaver
        If saver IsNot Nothing Then
            saver.Save(name, rect.Width, rect.Height, rect.X, rect.Y, isMax)
        End If
    End Sub

    ''' <summary>Save for a WPF window, whose bounds are device-independent Doubles.</summary>
    Public Sub SaveWPF(ByVal name As String, ByVal width As Double, ByVal height As Double, ByVal left As Double, ByVal top As Double, ByVal isMax As Boolean)
        Save(name, New Rectangle(CInt(left), CInt(top), CInt(width), CInt(height)), isMax)
    End Sub
End Class
