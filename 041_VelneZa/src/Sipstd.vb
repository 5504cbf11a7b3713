' Runs two migration requests against the server process of type sip_ass. Each request is built as
' XML by a private writer, and the XML reply is turned into a KeyNameType list. Migrate sends
' entry names under action 2 and reads back an "ass" table of auid/assa pairs. MigrateInstant
' sends entry ids under action 1 and returns the matching input entries with their Id replaced by
' the auid the server maps them to. An unreadable or unexpected reply raises an Exception instead
' of returning a partial list.
Imports InavBasics
Imports Common
Imports IxsaLix.Types

Public Class SipStd
    Public Function Migrate(ByVal appnameList As List(Of KeyNameType)) As List(Of KeyNameType)
        Dim outXml As String = ""
        Dim resStr As String = ""
        Dim iResult As Int64

        outXml = GetMigrateXml(appnameList)
        ' Success is judged from resStr alone: ParseAssTableToDict throws when resStr is not valid
        ' XML or lacks the ass table.
        simpleinterface.ExecuteProcess(ServerObject.Type.sip_ass, outXml, resStr, iResult)

        Return ParseAssTableToDict(resStr)
    End Function

    Public Function MigrateInstant(ByVal appnameList As List(Of KeyNameType)) As List(Of KeyNameType)
        Dim outXml As String = GetMigrateInstantXml(appnameList)
        Dim resStr As String = ""
        Dim iResult As Int64

        simpleinterface.ExecuteProcess(ServerObject.Type.sip_ass, outXml, resStr, iResult)
        ' Indexes the input by Id so that each server row can be matched; when two inputs share an
        ' Id, only the first is kept.
        Dim aList As New Dictionary(Of Int32, KeyNameType)
        For Each atEntry As KeyNameType In appnameList
            If Not aList.ContainsKey(atEntry.Id) Then
                aList.Add(atEntry.Id, atEntry)
            End If
        Next

        Dim xmlreader As New Data.XML.Manager(resStr)
        If xmlreader.IsValid Then
            If Not xmlreader.SetTable("atidToAuidList") Then Throw New Exception("Server returned invalid xml")
            Dim retList As New List(Of KeyNameType)
            Dim newAtid As Int64
            Dim newAuid As Int64
            While xmlreader.Next
                newAtid = xmlreader.ValNum("atid")
                newAuid = xmlreader.ValNum("auid")
                ' Each matched entry is removed after use, so an atid the request did not contain,
                ' or one the server repeats, throws rather than being returned twice. Input ids
                ' the server never answers are left out of retList.
                If aList.ContainsKey(newAtid) Then
                    aList(newAtid).Id = newAuid
                    retList.Add(aList(newAtid))
                    aList.Remove(newAtid)
                Else
                    Throw New Exception("Server returned invalid data")
                End If
            End While
            Return retList
        Else
            ' On invalid XML the raw server reply itself becomes the exception message.
            Throw New Exception(resStr)
        End If
    End Function

    ''' <summary>
    ''' erzeuge input xml für sip_ass
    ''' </summary>
    Private Function GetMigrateXml(ByVal assnameList As List(Of KeyNameType)) As String
        Dim xmlWriter As New Common.Data.XML.Manager
        xmlWriter.AddTable("info")
        xmlWriter.AddNew()
        ' Action 2 pairs with the assnames table below, one row per entry name; MigrateInstant
        ' uses action 1 with ids instead.
        xmlWriter.ValNum("action") = 2
        xmlWriter.AddTable("assnames")
        For Each tmpEntry As KeyNameType In assnameList
            xmlWriter.AddNew()
            xmlWriter.ValStr("assname") = tmpEntry.Name
        Next
        Return xmlWriter.Source
    End Function
    Private Function GetMigrateInstantXml(ByVal assnameList As List(Of KeyNameType)) As String
        Dim xmlWriter As New Common.Data.XML.Manager
        xmlWriter.AddTable("info")
        xmlWriter.AddNew()
        xmlWriter.ValNum("action") = 1
        xmlWriter.AddTable("atlist")
        For Each tmpEntry As KeyNameType In assnameList
            xmlWriter.AddNew()
            ' The numeric Id is written through ValStr, so it lands in the atid column in string
            ' form.
            xmlWriter.ValStr("atid") = tmpEntry.Id
        Next
        Return xmlWriter.Source
    End Function
    ''' <summary>
    ''' Parst die output xml eines sip_ass GetMigrate calls
    ''' </summary>
    Private Function ParseAssTableToDict(ByVal inXml As String) As List(Of KeyNameType)
        Dim xmlReader As New Common.Data.XML.Manager(inXml)
        If xmlReader.IsValid Then
            If Not xmlReader.SetTable("ass") Then Throw New Exception("Server returned invalid xml")
            Dim res As New List(Of KeyNameType)
            While xmlReader.Next
                Dim tmpEntry As New Types.KeyNameType
                tmpEntry.Id = xmlReader.ValNum("auid")
                tmpEntry.Name = xmlReader.ValStr("assa")
                ' Adds a fresh KeyNameType built from the temporary's values rather than the
                ' temporary itself; ParseAssTableToHashTable2 parses the same way but adds
                ' tmpEntry directly.
                res.Add(New KeyNameType(tmpEntry.Id, tmpEntry.Name))
            End While
            Return res
        Else
            Throw New Exception("Server returned invalid xml")
        End If
    End Function
    Private Function ParseAssTableToHashTable2(ByVal inXml As String) As List(Of KeyNameType)
        Dim xmlReader As New Common.Data.XML.Manager(inXml)
        If xmlReader.IsValid Then
            If Not xmlReader.SetTable("ass") Then Throw New Exception("Server returned invalid xml")
            Dim res As New List(Of KeyNameType)
            While xmlReader.Next
                Dim tmpEntry As New Types.KeyNameType
                tmpEntry.Id = xmlReader.ValNum("auid")
                tmpEntry.Name = xmlReader.ValStr("assa")
                res.Add(tmpEntry)
            End While
            Return res
        Else
            Throw New Exception("Server returned invalid xml")
        End If
    End Function


End Class
