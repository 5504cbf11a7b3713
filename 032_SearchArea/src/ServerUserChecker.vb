''' <summary>
''' Läd die Userinfos des Servers. 
''' </summary>
Public Class ServerUserChecker

    ''' <summary>
    ''' Liefert die details der angegebenen User.
    ''' </summary>
    Public Shared Function GetExistingUsers(ByVal usrNames As String()) As IxsaLix.Types.User()
        Dim i As Integer = 0
        Dim xmlRet As String = ""
        Dim xmlSrc As String = ""
        Dim result() As IxsaLix.Types.User = New IxsaLix.Types.User() {}
        Dim Count As Long = 0
        Dim myXMLMan As Common.Data.XML.Manager = New Common.Data.XML.Manager

        xmlRet = ""
        Count = 0

        ' The request table gets one row per name; an empty array sends a table without rows.
        Call myXMLMan.AddTable("rstusrnme")
        Call myXMLMan.AddField("usrnme")
        For i = 0 To usrNames.Length - 1
            Call myXMLMan.AddNew()
            myXMLMan.ValStr("usrnme") = usrNames(i)
        Next

        xmlSrc = myXMLMan.Source

        ' A failed call is not raised as an error: the reply is cleared and then parsed like any
        ' other reply.
        If VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.Type.user_GetInfosByNames, xmlSrc, xmlRet) = False Then
            xmlRet = ""
        End If

        myXMLMan = New Common.Data.XML.Manager(xmlRet)

        If Not myXMLMan Is Nothing Then
            If myXMLMan.IsValid = True Then
                If myXMLMan.SetTable("result") = True Then
                    Do Until myXMLMan.EOF = True
                        ' The array grows by one element per returned row, so its length equals
                        ' the number of rows read; names the server does not return are simply
                        ' absent, so order and count need not match usrNames.
                        Array.Resize(result, Count + 1)
                        result(Count) = New IxsaLix.Types.User
                        result(Count).Name = myXMLMan.ValStr("usrnme")
                        result(Count).Id = myXMLMan.ValNum("usrid")
                        result(Count).PreName = myXMLMan.ValStr("prenme")
                        result(Count).SurName = myXMLMan.ValStr("nme")
                        result(Count).Company = myXMLMan.ValStr("cmpnme")
                        result(Count).Email = myXMLMan.ValStr("email")
                        Count += 1

                        myXMLMan.MoveNext()
                    Loop
                End If
            End If
        End If

        Return result
    End Function


    ''' <summary>
    ''' The users of the network, from the address book that VelneZa keeps.
    ''' </summary>
    Public Shared Function GetUsersFromNetworkInfo() As List(Of VelneZa.User.Model)
        Return VelneZa.NetworkGroups.Manager.GetAllUsers()
    End Function

    ''' <summary>
    ''' The users a result list is shared with (reply table pubusr) and their rights by user id
    ''' (table assUsr, into pmsTab).
    ''' </summary>
    Public Shared Function GetResultPubUser(ByVal resId As Long, ByVal usrId As Long, ByRef pmsTab As Hashtable) As List(Of VelneZa.User.Model)
        Dim result As New List(Of VelneZa.User.Model)
        Dim xMgr As New Common.Data.XML.Manager
        Dim retStr As String = ""
        xMgr.AddTable("info")
        xMgr.AddNew()
        xMgr.ValNum("rstid") = resId
        xMgr.ValNum("usrid") = usrId
        ' When the call fails, the empty list is returned and pmsTab keeps whatever the caller
        ' passed in.
        If Not VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.Type.GetResPubUser, xMgr.Source, retStr) Then Return result
        xMgr = New Common.Data.XML.Manager(retStr)
        ' On a successful call pmsTab is always replaced by a new table, so entries the caller put
        ' in earlier are lost.
        pmsTab = New Hashtable
        If xMgr.IsValid AndAlso xMgr.SetTable("assUsr") Then
            While xMgr.Next
                pmsTab(xMgr.ValNum("usrid")) = xMgr.ValNum("pms")
            End While
        End If
        ' Both tables come from the same reply and are read independently, so a user in the list
        ' may have no entry in pmsTab, and pmsTab may hold ids that are not in the list.
        If xMgr.IsValid AndAlso xMgr.SetTable("pubusr") Then
            While xMgr.Next
                Dim usr As New VelneZa.User.Model(xMgr.ValNum("usrid"), xMgr.ValStr("usrnme"))
                usr.PreName = xMgr.ValStr("prenme")
                usr.SurName = xMgr.ValStr("nme")
                usr.Company = xMgr.ValStr("cmpnme")
                usr.Email = xMgr.ValStr("email")
                result.Add(usr)
            End While
        End If
        Return result
    End Function

    ''' <summary>
    ''' A user of GetExistingUsers as the newer windows take it.
    ''' </summary>
    Public Shared Function ToModel(ByVal u As IxsaLix.Types.User) As VelneZa.User.Model
        ' Copies exactly the fields GetExistingUsers fills: id, name, first and last name, company
        ' and email.
        Dim m As New VelneZa.User.Model(u.Id, u.Name)
        m.PreName = u.PreName
        m.SurName = u.SurName
        m.Company = u.Company
        m.Email = u.Email
        Return m
    End Function
End Class
