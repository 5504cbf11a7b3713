''' <summary>
''' A column of the ResultListData table, found by its integer key (GetColIdx) rather than by its
''' position. Its name is the header text the export matches.
''' </summary>
Public Class ResultListDataColumn
    Inherits DataColumn

    Private mKey As Integer

    Public Sub New(key As Integer, name As String)
        MyBase.New(name, GetType(String))
        mKey = key
    End Sub

    Public ReadOnly Property Key() As Integer
        Get
            Return mKey
        End Get
    End Property
End Class

''' <summary>
''' Orders folder paths for the folder column: case-insensitive, a parent before its subfolders.
''' </summary>
Public Class SgtComparer
    Implements IComparer(Of String)

    Public Function Compare(x As String, y As String) As Integer Implements IComparer(Of String).Compare
        Return String.Compare(x, y, StringComparison.CurrentCultureIgnoreCase)
    End Function
End Class
