''' <summary>
'''     Verwaltet die geladenen ZusatzFelder .
''' </summary>
''' <remarks>
'''     Wird benötigt um bei Änderung einer Infomation nicht alle Infos neu laden zu müssen
''' </remarks>
Public Class ServerAdditionalField

    ''' <summary>
    ''' Liste mit ZusatzFeldern
    ''' </summary>
    Private meFieldList As VelneZa.AdditionalFieldList = Nothing

    ''' <summary>
    ''' Flag ob die Liste geladen wurde
    ''' </summary>
    Private meListLoaded As Boolean = False

    ''' <summary>
    ''' liefert die Liste mit ZusatzeFeldern
    ''' </summary>
    ''' <value>VelneZa.AdditionalFieldList</value>
    ''' <returns>Liste</returns>
    Public ReadOnly Property FieldList() As VelneZa.AdditionalFieldList
        Get
            ' Every read goes through LoadFields, so the first access makes the server call
            ' and later reads return the cached list.
            Call LoadFields()
            Return meFieldList
        End Get
    End Property

    ''' <summary>
    ''' Lädt die Div. Infotexte vom Server.
    ''' </summary>
    Public Sub LoadFields()

        ' The flag, not the list, guards the call: whatever the first call returns is kept,
        ' even Nothing, and the server is never asked again for this instance.
        If meListLoaded = False Then
            meFieldList = VelneZa.InAdditionalField.GetFieldList()
            meListLoaded = True
        End If

    End Sub
End Class
