Imports System.IO
Imports InavBasics

''' <summary>
''' The user's own settings in user.ini (section Settings) in the program's application data
''' folder. Each property reads or writes the file at once; a missing file or key gives the
''' default. Reached through the shared Instance.
''' </summary>
Public Class InavUserIni
    Private Const SECTION As String = "Settings"

    Private Shared m_instance As InavUserIni
    Private ReadOnly m_iniPath As String

    Public Shared ReadOnly Property Instance() As InavUserIni
        Get
            If m_instance Is Nothing Then
                m_instance = New InavUserIni(Path.Combine(ExtendedInterface.AppDataPath, "user.ini"))
            End If
            Return m_instance
        End Get
    End Property

    Private Sub New(ByVal iniPath As String)
        m_iniPath = iniPath
    End Sub

    Private Function GetBool(ByVal key As String, ByVal defaultValue As Boolean) As Boolean
        Return GetProfileInt(SECTION, key, If(defaultValue, 1, 0), m_iniPath) <> 0
    End Function
    Private Sub SetBool(ByVal key As String, ByVal value As Boolean)
        SetString(key, If(value, "1", "0"))
    End Sub
    Private Sub SetString(ByVal key As String, ByVal value As String)
        Directory.CreateDirectory(Path.GetDirectoryName(m_iniPath))
        SetProfileString(SECTION, key, value, m_iniPath)
    End Sub

    ''' <summary>
    ''' "DE" or "EN"; without a setting, German when Windows runs in German.
    ''' </summary>
    Public Property Language() As String
        Get
            Dim osLng As String = If(Globalization.CultureInfo.CurrentUICulture.TwoLetterISOLanguageName = "de", "DE", "EN")
            Return GetProfileString(SECTION, "Language", osLng, m_iniPath, True).ToUpper()
        End Get
        Set(ByVal value As String)
            SetString("Language", value)
        End Set
    End Property

    Public Function IsGerman() As Boolean
        Return Language = "DE"
    End Function

    ''' <summary>
    ''' Time-out of server calls in minutes.
    ''' </summary>
    Public Property TimeOut() As Integer
        Get
            Return GetProfileInt(SECTION, "TimeOut", 5, m_iniPath)
        End Get
        Set(ByVal value As Integer)
            SetString("TimeOut", CStr(value))
        End Set
    End Property

    Public Property AutoLogin() As Boolean
        Get
            Return GetBool("AutoLogin", False)
        End Get
        Set(ByVal value As Boolean)
            SetBool("AutoLogin", value)
        End Set
    End Property

    ''' <summary>
    ''' Log in automatically at the next start only.
    ''' </summary>
    Public Property OneTimeAutoLogin() As Boolean
        Get
            Return GetBool("OneTimeAutoLogin", False)
        End Get
        Set(ByVal value As Boolean)
            SetBool("OneTimeAutoLogin", value)
        End Set
    End Property

    Public ReadOnly Property AutoUpdate() As Boolean
        Get
            Return GetBool("AutoUpdate", False)
        End Get
    End Property

    Public ReadOnly Property SpecialUpdateTemplate() As String
        Get
            Return GetProfileString(SECTION, "SpecialUpdateTemplate", "", m_iniPath, True)
        End Get
    End Property

    Public Property ShowStartPage() As Boolean
        Get
            Return GetBool("ShowStartPage", True)
        End Get
        Set(ByVal value As Boolean)
            SetBool("ShowStartPage", value)
        End Set
    End Property

    Public ReadOnly Property EnablePatentView() As Boolean
        Get
            Return GetBool("EnablePatentView", True)
        End Get
    End Property

    ''' <summary>
    ''' The most documents one Excel export takes.
    ''' </summary>
    Public ReadOnly Property ExcelExportLimit() As Integer
        Get
            Return GetProfileInt(SECTION, "ExcelExportLimit", 5000, m_iniPath)
        End Get
    End Property

    ''' <summary>
    ''' The folder PDF files are exported to; empty until chosen.
    ''' </summary>
    Public Property PDFExportPath() As String
        Get
            Return GetProfileString(SECTION, "PDFExportPath", "", m_iniPath, True)
        End Get
        Set(ByVal value As String)
            SetString("PDFExportPath", value)
        End Set
    End Property

End Class
