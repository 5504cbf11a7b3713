''' <summary>
''' Stellt Daten eines Zsuatzfeldes dar.
''' </summary>
Public Class TypeAddFld

    ''' <summary>
    ''' Id des Zusatzfeldes.
    ''' </summary>
    Public Id As Long

    ''' <summary>
    ''' Wert des Zusatzfeldes.
    ''' </summary>
    Public Val As String

    ''' <summary>
    '''     In welcher Form nach dem element gesucht werden soll.
    ''' </summary>
    Public CmpType As xmlSearch.compareType

End Class
