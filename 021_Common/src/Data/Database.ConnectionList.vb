' Holds the registry that Connector shares its connections through: a dictionary from each
' Connector's key to its entry, also searchable by path. Database hands out new Connectors.
Imports System.Data.Common
Imports System.IO

Namespace Data
    <System.Runtime.InteropServices.ComVisible(False)> _
    Partial Public Class Database
        Public Function GetNewConnection() As Connector
            Return New Connector
        End Function
        <System.Runtime.InteropServices.ComVisible(False)> _
        Public Class ConnectionList
            Inherits Dictionary(Of Integer, ConnectionListType)

            Public Sub New()

            End Sub
            Public Function ContainsPath(ByVal inPath As String) As Boolean
                If Me.GetByPath(inPath) Is Nothing Then Return False
                Return True
            End Function
            ''' <summary>
            ''' Linear scan comparing trimmed, lowercased paths; the first match is returned.
            ''' Connect only adds a second entry for a path by reusing the first entry's connection,
            ''' so any match carries it.
            ''' </summary>
            Public Function GetByPath(ByVal inPath As String) As ConnectionListType
                Dim cnnType As ConnectionListType

                For Each cnnType In Me.Values
                    If cnnType.Path.Trim.ToLower.Equals(inPath.Trim.ToLower) Then Return cnnType
                Next
                Return Nothing
            End Function
        End Class
    End Class
End Namespace
