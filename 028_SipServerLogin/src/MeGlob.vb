' Holds one shared GlobalDeclarations instance: Options always returns the ExtendedInterface
' default, and StandAloneInav is a settable download-area manager field.
Imports INavOptions

Module MeGlob
    Public Glob As New GlobalDeclarations
    Public Class GlobalDeclarations
        Public ReadOnly Property Options() As INavOptions.ExtendedInterface
            Get
                Return INavOptions.ExtendedInterface.Default
            End Get
        End Property
        Public StandAloneInav As DownloadArea.DownloadAreaMngr
    End Class
End Module
