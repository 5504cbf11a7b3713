Namespace SIP.TextFormatting

    ''' <summary>
    ''' Light random colours for new synonym groups, so each group stands apart.
    ''' </summary>
    Public Class FormatColorRandomizer
        Private Shared ReadOnly s_random As New Random()

        Public Shared Function FromRandom() As FormatColor
            SyncLock s_random
                Return New FormatColor(Color.FromArgb(s_random.Next(128, 256), s_random.Next(128, 256), s_random.Next(128, 256)))
            End SyncLock
        End Function
    End Class

End Namespace
