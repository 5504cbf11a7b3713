''' <summary>
''' The library's one GlobalDeclarations: the owner window of the chart forms and the folders of the
''' last simple folder chart, which a click on one of its columns or slices looks up.
''' </summary>
Public Module GlobModule
    Public Glob As New GlobalDeclarations
End Module
