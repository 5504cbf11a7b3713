' Provides one lazily created shared CopyTextsForm. It starts with a member count of zero and a
' server table id of zero, and is labelled with localised text 94.
Imports LngSelect
Public Class CopyAllItems
    Inherits CopyTextsForm
    Private Shared mInst As CopyAllItems

    Public Shared ReadOnly Property Instance() As CopyAllItems
        Get
            If mInst Is Nothing Then
                mInst = New CopyAllItems(0, 0, getlng(94, "Lade Patente vom Server"))
            End If
            Return mInst
        End Get
    End Property

    Private Sub New(Memcount As Integer, serverTabId As Long, infoText As String)
        MyBase.new(Memcount, serverTabId, infoText)

    End Sub

End Class
