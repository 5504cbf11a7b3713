' IxsaLix.ActualVersion: the program's version as the login screen shows it and sends it to the
' server (digits and dots). No part held it; it belongs beside 039's IxsaLix classes.
Namespace Global.IxsaLix
    Public Class ActualVersion
        ''' <summary>
        ''' The version of the started program, or of this library where no program assembly is
        ''' known.
        ''' </summary>
        Public Shared ReadOnly Property VersionNumber() As String
            Get
                Dim asm As Reflection.Assembly = Reflection.Assembly.GetEntryAssembly()
                If asm Is Nothing Then asm = GetType(ActualVersion).Assembly
                Return asm.GetName().Version.ToString()
            End Get
        End Property
    End Class
End Namespace
