Imports System.Windows.Forms

Namespace BELTETO.UO

    ''' <summary>
    ''' An object that writes its settings as named attributes.
    ''' </summary>
    Public Interface IASObject
        ReadOnly Property Name() As String
        Sub GetAttributes(ByVal store As IAttributeStore)
    End Interface

    ''' <summary>
    ''' Receives the attributes of an IASObject.
    ''' </summary>
    Public Interface IAttributeStore
        Sub SetAttribute(ByVal name As String, ByVal value As Object)
    End Interface

    ''' <summary>
    ''' An object the user sees by name and edits in its own dialog.
    ''' </summary>
    Public Interface IUserObject
        ReadOnly Property Name() As String
        Function GetDisplayName() As String
        ReadOnly Property IsFromSearch() As Boolean
        Function ShowDialog(ByVal showModal As Boolean) As DialogResult
        Event PropertyChanged()
    End Interface

    ''' <summary>
    ''' A list of user objects that reports what is added and removed.
    ''' </summary>
    Public Interface IUserObjectList(Of T)
        Default Property Item(ByVal index As Integer) As T
        ReadOnly Property Count() As Integer
        Sub AddItem(ByVal item As T)
        Sub RemoveItem(ByVal item As T)
        Sub ClearItems()
        Function GetAllItems() As T()
        Function CreateNewItem() As T
        Event ItemAdded(ByVal item As T)
        Event ItemRemoved(ByVal item As T)
    End Interface

    ''' <summary>
    ''' Takes data dropped on it. With isDrop False only the effect is reported (drag over).
    ''' </summary>
    Public Interface IUserDropTarget
        Function HandleDrop(ByVal isDrop As Boolean, ByVal data As IDataObject, ByVal keystate As Integer, ByRef effect As DragDropEffects) As Boolean
    End Interface

End Namespace
