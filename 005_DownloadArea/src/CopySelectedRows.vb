' Provides a CopyTextsForm for copying patent texts, labelled with localised text 97. It can be
' obtained as a lazily created shared instance with zero counts, or built fresh from the overview
' form's current state.
Imports Common.Data
Imports Common.Diagnostics
Imports LngSelect
Imports LngSelect.LocalisedControls
Imports VelneZa
Imports VelneZa.Tasks.TaskList
#If Not UseTitleAbsFront Then
Imports VelneZa.Tasks.PatTitleAbsFront
#End If
Imports WordExport
Public Class CopySelectedRows
    Inherits CopyTextsForm
    Private Shared mInst As CopySelectedRows

    Public Shared ReadOnly Property Instance() As CopySelectedRows
        Get
            If mInst Is Nothing Then
                mInst = New CopySelectedRows(0, 0, Getlng(97, "Lade Patenttexte"))
            End If
            Return mInst
        End Get
    End Property

    Public Sub New(Memcount As Integer, serverTabId As Long, infoText As String)
        MyBase.new(Memcount, serverTabId, infoText)
    End Sub

    ''' <summary>
    ''' MemCount and ServerTabId are read once here, so later changes in the overview form do not
    ''' reach an instance that already exists.
    ''' </summary>
    Public Sub New()
        MyBase.New(MeGlob.Glob1.FormOverView.MemCount, MeGlob.Glob1.FormOverView.ServerTabId, Getlng(97, "Lade Patenttexte"))

    End Sub
End Class
