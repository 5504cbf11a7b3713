''' <summary>
''' Kategorisierungs Datei Object.
''' </summary>
Public Class TypeKD
    Inherits IxsaLix.Types.KeyNameType

    ''' <summary>
    ''' Ländercode.
    ''' </summary>
    Public CC As String = ""

    ''' <summary>
    ''' Code.
    ''' </summary>
    Public Code As String = ""

    ''' <summary>
    ''' Name der Datei.
    ''' </summary>
    Public Text As String = ""
End Class
