''' <summary>
''' Exposes a single shared object instance for the whole application.
''' </summary>
Module GlobMain
    Public IOLockObject As New Object()
End Module
