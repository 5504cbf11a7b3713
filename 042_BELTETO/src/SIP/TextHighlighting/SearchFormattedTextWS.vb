Namespace SIP.TextHighlighting

    ''' <summary>
    ''' A SearchFormattedText with sections of its own (for example the bold title of a result
    ''' list row) under the highlighting; they show also while highlighting is off.
    ''' </summary>
    Public Class SearchFormattedTextWS
        Inherits SearchFormattedText

        Protected m_additional As New List(Of FormatSection)

        Public Sub AddAdditionalSections(ByVal sections() As FormatSection)
            If sections IsNot Nothing Then m_additional.AddRange(sections)
            m_needReformat = True
        End Sub

        Public Sub RemoveAllAdditionalFormats()
            m_additional.Clear()
            m_needReformat = True
        End Sub

        Protected Overrides Function GetAdditionalSections() As List(Of FormatSection)
            Return New List(Of FormatSection)(m_additional)
        End Function
    End Class

End Namespace
