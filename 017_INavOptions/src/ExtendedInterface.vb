Imports System.IO
Imports InavBasics

''' <summary>
''' The program's local settings: where its files lie (the options database and others under the
''' user's application data folder), the options kept in the options database, the saved
''' credentials and the constant lists of countries, kinds and legal states. Reached through the
''' shared Default instance.
''' </summary>
Public Class ExtendedInterface
    Private Const OPTIONS_DB As String = "options.db"
    Private Const CONST_XML As String = "const.xml"

    Private Shared m_instance As ExtendedInterface
    Private m_constXml As SIPConst

    Public Shared ReadOnly Property [Default]() As ExtendedInterface
        Get
            If m_instance Is Nothing Then
                m_instance = New ExtendedInterface()
            End If
            Return m_instance
        End Get
    End Property

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Whether document comments and additional fields are offered in the result list and patent
    ''' view.
    ''' </summary>
    Public Shared ReadOnly Property AllowCommentFeature As Boolean = True
    Public Shared ReadOnly Property AllowAddFieldsFeature As Boolean = True

#Region "Paths"
    ''' <summary>
    ''' The program's folder under the user's application data folder.
    ''' </summary>
    Public Shared ReadOnly Property AppDataPath() As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "InventionOffice")
        End Get
    End Property

    Public ReadOnly Property OptionsDbPath() As String
        Get
            Return Path.Combine(AppDataPath, OPTIONS_DB)
        End Get
    End Property

    ''' <summary>
    ''' The Init and SpecificPaths tables are kept in the options database too.
    ''' </summary>
    Public ReadOnly Property InitDbPath() As String
        Get
            Return OptionsDbPath
        End Get
    End Property
    Public ReadOnly Property LastInavDbPath() As String
        Get
            Return OptionsDbPath
        End Get
    End Property

    Public ReadOnly Property SearchDbPath() As String
        Get
            Return Path.Combine(AppDataPath, "search.db")
        End Get
    End Property
    Public ReadOnly Property ApplicantPath() As String
        Get
            Return Path.Combine(AppDataPath, "applicant.db")
        End Get
    End Property

    ''' <summary>
    ''' Lng.db beside the program.
    ''' </summary>
    Public ReadOnly Property LanguageDbPath() As String
        Get
            Return Path.Combine(GetApplicationRootPath(), "Lng.db")
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Creates the options database from the schema that ships in this library, when it does not
    ''' exist yet. An existing database is left as it is.
    ''' </summary>
    Public Sub InitOptionsDB()
        If File.Exists(OptionsDbPath) Then Return
        Directory.CreateDirectory(AppDataPath)

        Dim schema As String
        Using sr As New StreamReader(GetType(ExtendedInterface).Assembly.GetManifestResourceStream("INavOptions.options.sql"))
            schema = sr.ReadToEnd()
        End Using

        Dim db As New Common.Data.Database.Connector
        db.UseOpenedConnections = False
        If Not db.CreateDb(OptionsDbPath) Then Throw New Exception("Could not create " & OptionsDbPath)
        Try
            For Each sq As String In schema.Split(";"c)
                If sq.Trim.Length > 0 Then db.Execute(sq)
            Next
        Finally
            db.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Countries, kinds of documents and legal-status codes, read once from const.xml beside the
    ''' program.
    ''' </summary>
    Public ReadOnly Property ConstXml() As SIPConst
        Get
            If m_constXml Is Nothing Then
                m_constXml = New SIPConst(Path.Combine(GetApplicationRootPath(), CONST_XML))
            End If
            Return m_constXml
        End Get
    End Property

#Region "Options"
    ''' <summary>
    ''' Whether the password is saved with the user name at login.
    ''' </summary>
    Public Property SvePw() As Boolean
        Get
            Return SimpleInterface.Default.OptionBool("SvePw")
        End Get
        Set(ByVal value As Boolean)
            SimpleInterface.Default.OptionBool("SvePw") = value
        End Set
    End Property
    Public Property UserPw() As Boolean
        Get
            Return SvePw
        End Get
        Set(ByVal value As Boolean)
            SvePw = value
        End Set
    End Property

    Public Property AutoLogin() As Boolean
        Get
            Return InavUserIni.Instance.AutoLogin
        End Get
        Set(ByVal value As Boolean)
            InavUserIni.Instance.AutoLogin = value
        End Set
    End Property

    Public Property LoggingActive() As Boolean
        Get
            Return SimpleInterface.Default.OptionBool("LoggingActive")
        End Get
        Set(ByVal value As Boolean)
            SimpleInterface.Default.OptionBool("LoggingActive") = value
        End Set
    End Property

    Public Property TextHighlightingSchemaFile() As String
        Get
            Return SimpleInterface.Default.OptionText("TextHighlightingSchemaFile")
        End Get
        Set(ByVal value As String)
            SimpleInterface.Default.OptionText("TextHighlightingSchemaFile") = value
        End Set
    End Property
#End Region

#Region "Credentials"
    ''' <summary>
    ''' The saved user names with their passwords; lastUsr gets the one that logged in last.
    ''' </summary>
    Public Function GetUsrNmePw(ByRef lastUsr As String) As Hashtable
        Dim res As New Hashtable
        Dim last As CredentialStore.Credential = Nothing
        Dim cs As New CredentialStore
        cs.Open()
        For Each c As CredentialStore.Credential In cs.GetCredentials(last)
            res(c.UserName) = c.Password
        Next
        cs.Close()
        If last IsNot Nothing Then lastUsr = last.UserName
        Return res
    End Function

    Public Sub SetUsrNmePw(ByVal usrNme As String, ByVal pw As String)
        Call New CredentialStore().SetLoginUsrNmePw(usrNme, pw)
    End Sub

    ''' <summary>
    ''' The user who logged in last and his saved password.
    ''' </summary>
    Public ReadOnly Property UserName() As String
        Get
            Dim last As String = ""
            GetUsrNmePw(last)
            Return last
        End Get
    End Property
    Public ReadOnly Property UserPassword() As String
        Get
            Dim last As String = ""
            Dim lst As Hashtable = GetUsrNmePw(last)
            If lst.ContainsKey(last) Then Return CStr(lst(last))
            Return ""
        End Get
    End Property
#End Region

End Class
