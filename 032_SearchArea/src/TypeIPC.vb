''' <summary>
''' Daten Container für Suchbereich IPC.
''' </summary>
Public Class TypeIPC

    ''' <summary>
    ''' MeGlob.Glob.IPCDef. Points to
    ''' </summary>
    Public id As Long

    ''' <summary>
    ''' Eltern coponent. (nur gefüllt wenn suchsyntax bekannt is ).
    ''' </summary>
    Public parId As Long

    ''' <summary>
    ''' Suchtext.
    ''' </summary>
    Public txt As String

    ''' <summary>
    ''' Sicherheits lvl
    ''' </summary>
    Public CLSLVL As String

    ''' <summary>
    ''' Returns txt, so wherever the object is shown as text, for example in list controls, the
    ''' search text appears.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return txt
    End Function
End Class
