Imports System.IO
Imports IxsaLix

''' <summary>
''' The program's folder and the keys of its ini files (config.ini beside the program, the user's
''' ini file), read and written through IxsaLix.IniFile. Each call reads the file anew; a missing
''' file or key gives the default.
''' </summary>
Public Module ModHelpFunctions

    ''' <summary>
    ''' The folder the program runs from, without a trailing separator.
    ''' </summary>
    Public Function GetApplicationRootPath() As String
        Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
    End Function

    ''' <summary>
    ''' True when the program runs from a build output folder (bin\Debug or bin\Release).
    ''' </summary>
    Public Function IsDevEnv(ByVal installPath As String) As Boolean
        Dim p As String = installPath.Replace("/"c, "\"c).TrimEnd("\"c).ToLower()
        Return p.EndsWith("\bin\debug") OrElse p.EndsWith("\bin\release")
    End Function

    ''' <summary>
    ''' The value of key in section, or defaultValue when the file or the key is missing.
    ''' </summary>
    Public Function GetProfileString(ByVal section As String, ByVal key As String, ByVal defaultValue As String, ByVal iniPath As String, ByVal trimValue As Boolean) As String
        Dim ini As New IniFile(iniPath)
        ini.TryLoad()
        Dim value As String = ini.GetValue(section, key, defaultValue)
        If trimValue Then value = value.Trim()
        Return value
    End Function

    ''' <summary>
    ''' As above, with at most size - 1 characters returned.
    ''' </summary>
    Public Function GetProfileString(ByVal section As String, ByVal key As String, ByVal defaultValue As String, ByVal size As Integer, ByVal iniPath As String, ByVal trimValue As Boolean) As String
        Dim value As String = GetProfileString(section, key, defaultValue, iniPath, trimValue)
        If value.Length >= size Then value = value.Substring(0, Math.Max(size - 1, 0))
        Return value
    End Function

    ''' <summary>
    ''' The whole-number value of key in section, or defaultValue when it is missing or no number.
    ''' </summary>
    Public Function GetProfileInt(ByVal section As String, ByVal key As String, ByVal defaultValue As Integer, ByVal iniPath As String) As Integer
        Dim value As Integer
        If Integer.TryParse(GetProfileString(section, key, "", iniPath, True), value) Then Return value
        Return defaultValue
    End Function

    ''' <summary>
    ''' Writes key in section, creating the file, the section and the key as needed.
    ''' </summary>
    Public Function SetProfileString(ByVal section As String, ByVal key As String, ByVal value As String, ByVal iniPath As String) As Boolean
        Dim ini As New IniFile(iniPath)
        ini.TryLoad()
        ini.CreateValue(section, key, value)
        ini.ValStr(section, key) = value
        Return ini.Save()
    End Function

    Public Function SetProfileInt(ByVal section As String, ByVal key As String, ByVal value As Integer, ByVal iniPath As String) As Boolean
        Return SetProfileString(section, key, CStr(value), iniPath)
    End Function

End Module
