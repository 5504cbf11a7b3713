''' <summary>
''' Contract for a selection form opened with an id, reporting the chosen result's id and name.
''' </summary>
Public Interface IDownloadAreaFormResultSet

    ReadOnly Property IsOk As Boolean
    Sub OpenForSelect(selId As Int64, enableNewButton As Boolean)
    ReadOnly Property ResultSelected As Boolean
    Property SelectedResultId As Int32
    Property SelectedResultName As String

End Interface
