' Lets string data be dropped onto one synonym group. While the drag hovers, isDrop is False and
' the handler only reports Copy. On the real drop, the text is handed to the group's
' AddSynonymsFromText. Any other format goes to the base DropHandler.
Imports BELTETO.UO
Imports System.Windows.Forms

Namespace BELTETO.TextHighlighting
Public Class SynonymDropHandler
    Inherits DropHandler

    Public Sub New(ByVal synGrp As SynonymGroup)
        m_synGrp = synGrp
    End Sub

    Protected m_synGrp As SynonymGroup

    Public Overloads Overrides Function HandleDrop(ByVal isDrop As Boolean, _
                                        ByVal data As System.Windows.Forms.IDataObject, _
                                        ByVal keystate As Integer, _
                                        ByRef effect As System.Windows.Forms.DragDropEffects) As Boolean

        Dim formats As New List(Of String)(data.GetFormats)

        ' Returning True claims the drag, so the base handler is consulted only when no string
        ' format is present.
        If formats.Contains(DataFormats.StringFormat) Then
            If isDrop Then
                Dim text As String = data.GetData(DataFormats.StringFormat)
                m_synGrp.AddSynonymsFromText(text)
            End If
            effect = DragDropEffects.Copy
            Return True
        End If

        Return MyBase.HandleDrop(isDrop, data, keystate, effect)
    End Function


End Class
End Namespace
