''' <summary>
''' Stellt Daten für einen Metadaten wert dar,
''' </summary>
Public Class TypeEval

    ''' <summary>
    ''' Id des Wertes
    ''' </summary>
    Public Id As Long

    ''' <summary>
    ''' Name des Wertes
    ''' </summary>
    Public Val As String

    ''' <summary>
    ''' Kommentar des Wertes
    ''' </summary>
    Public Cmt As String
End Class
