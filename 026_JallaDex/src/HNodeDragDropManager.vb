Imports ModelInterfaces

''' <summary>
''' Handling of Drag and Drop
''' </summary>
Public MustInherit Class HNodeDragDropManager


    ''' <summary>
    ''' setzt in Data DragDropEffect parameters
    ''' </summary>
    ''' <returns>erlaubte drag drop operationen</returns>
    Public MustOverride Function GetDropEffect(ByVal nde As Node, ByVal insertLevel As Integer, _
                                                ByVal insertPos As InsertPos, ByVal data As IDataObject) As DragDropEffects


    ''' <summary>
    ''' Takes the same arguments as GetDropEffect and returns the effect of the insert.
    ''' </summary>
    Public MustOverride Function InsertData(ByVal nde As Node, ByVal insertLevel As Integer, _
                                            ByVal insertPos As InsertPos, ByVal data As IDataObject) As DragDropEffects


End Class
