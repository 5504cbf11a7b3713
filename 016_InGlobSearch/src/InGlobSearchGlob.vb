''' <summary>
''' Numbers the search actions that requests carry in their action field, 1 to 9.
''' </summary>
Module InGlobSearchGlob
    Public Enum GlobSearchAction
        save = 1
        open = 2
        rename = 3
        modify = 4
        delete = 5
        setpms = 6
        getusrpms = 7
        openList = 8
        openSingle = 9
    End Enum
End Module
