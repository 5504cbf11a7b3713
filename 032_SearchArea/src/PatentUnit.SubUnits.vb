Partial Public Class PatentUnit
    Partial Public Class Unit
        ''' <summary>
        ''' A power of ten of the base unit, e.g. kilometer = 10^3 meter.
        ''' </summary>
        Public Sub AddSubUnit(ByVal displayName As String, ByVal f10 As Integer)
            AddSubUnit(displayName, 1D, f10)
        End Sub

        ''' <summary>
        ''' The base unit itself (siName, factor 1) first, then the sub-units in the order added.
        ''' </summary>
        Public Function GetSubUnits() As SubUnit()
            Dim baseUnit As New SubUnit()
            baseUnit.DisplayName = siName
            baseUnit.f = 1D
            baseUnit.f10 = 0
            Dim lst As New List(Of SubUnit)
            lst.Add(baseUnit)
            lst.AddRange(m_subUnits)
            Return lst.ToArray
        End Function
    End Class
End Class
