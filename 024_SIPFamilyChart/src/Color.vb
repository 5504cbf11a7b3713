Namespace Global.IxsaLix

    ''' <summary>
    ''' A colour as three channels that the chart builder sets one by one, e.g. when it picks link
    ''' colours. Converts to System.Drawing.Color where a drawing colour is expected.
    ''' </summary>
    Friend Class Color
        Public Red As Byte
        Public Green As Byte
        Public Blue As Byte

        Public Sub SetValue(ByVal inRed As Byte, ByVal inGreen As Byte, ByVal inBlue As Byte)
            Red = inRed
            Green = inGreen
            Blue = inBlue
        End Sub

        ''' <summary>
        ''' Perceived brightness from 0 (black) to 255 (white).
        ''' </summary>
        Public ReadOnly Property Brigthness As Integer
            Get
                Return (299 * CInt(Red) + 587 * CInt(Green) + 114 * CInt(Blue)) \ 1000
            End Get
        End Property

        Public Shared Widening Operator CType(ByVal c As Color) As System.Drawing.Color
            If c Is Nothing Then Return System.Drawing.Color.Empty
            Return System.Drawing.Color.FromArgb(255, c.Red, c.Green, c.Blue)
        End Operator
    End Class

End Namespace
