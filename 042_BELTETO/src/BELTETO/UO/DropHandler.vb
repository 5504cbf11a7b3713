Imports System.Windows.Forms

Namespace BELTETO.UO

    ''' <summary>
    ''' Drop target that takes nothing; subclasses handle their formats and hand the rest on here.
    ''' </summary>
    Public Class DropHandler
        Implements IUserDropTarget

        Public Overridable Function HandleDrop(ByVal isDrop As Boolean, ByVal data As IDataObject, ByVal keystate As Integer, ByRef effect As DragDropEffects) As Boolean Implements IUserDropTarget.HandleDrop
            effect = DragDropEffects.None
            Return False
        End Function

    End Class

End Namespace
