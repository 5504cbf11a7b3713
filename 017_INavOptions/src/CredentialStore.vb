Imports System.Runtime.InteropServices
Imports Common.Data

''' <summary>
''' The user names and passwords saved at login, kept in the Login table of the options database.
''' Open before GetCredentials and Close after; SetLoginUsrNmePw needs neither.
''' </summary>
Public Class CredentialStore

    Public Class Credential
        Public UserName As String = ""
        Public Password As String = ""
    End Class

    Private meDB As Database.Connector

    Public Sub Open()
        meDB = New Database.Connector
        If Not meDB.Connect(ExtendedInterface.Default.OptionsDbPath) Then Throw New Exception("Could not connect to database")
    End Sub

    Public Sub Close()
        If meDB IsNot Nothing Then meDB.Close()
        meDB = Nothing
    End Sub

    ''' <summary>
    ''' All saved credentials; lastCredential gets the one saved last, or Nothing when there is none.
    ''' </summary>
    Public Function GetCredentials(<Out()> ByRef lastCredential As Credential) As List(Of Credential)
        Dim res As New List(Of Credential)
        Dim lastTme As Date = Date.MinValue
        lastCredential = Nothing
        Dim rs As Database.RecordSet = meDB.GetRecordSet("select usrNme, pw, tme from Login order by rowid")
        If rs IsNot Nothing Then
            While rs.LastQuerySuccessful AndAlso rs.ReadNext
                Dim c As New Credential
                c.UserName = rs.ValStr("usrNme")
                c.Password = rs.ValStr("pw")
                res.Add(c)
                Dim tme As Date
                If Not Date.TryParse(rs.ValStr("tme"), tme) Then tme = Date.MinValue
                If lastCredential Is Nothing OrElse tme >= lastTme Then
                    lastCredential = c
                    lastTme = tme
                End If
            End While
            rs.Close()
        End If
        Return res
    End Function

    ''' <summary>
    ''' Saves the user name with its password (empty to keep the name only) as the last login.
    ''' </summary>
    Public Sub SetLoginUsrNmePw(ByVal usrNme As String, ByVal pw As String)
        Dim usr As New OptionValue(usrNme, OptionType.Text)
        usr.ValText = usrNme
        Dim pwd As New OptionValue("pw", OptionType.Text)
        pwd.ValText = pw
        Call New OptionList(OptionList.DatabaseType.Login).SetOption(usr, pwd)
    End Sub

End Class
