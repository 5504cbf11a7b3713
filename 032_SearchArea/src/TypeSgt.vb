''' <summary>
''' Datencontainer für Super group tree
''' </summary>
Public Class TypeSgt

    ''' <summary>
    ''' Id des EltetrnObjektes
    ''' </summary>
    Public ParId As Long

    ''' <summary>
    ''' Id des knoten
    ''' </summary>
    Public Id As Long

    ''' <summary>
    ''' Anzahl der verknüpften Dokumente.
    ''' </summary>
    Public FamCount As Long

    ''' <summary>
    ''' Name des Eltern items
    ''' </summary>
    Public Text As String

    ''' <summary>
    ''' stichwort description
    ''' </summary>
    Public Dsc As String

End Class
