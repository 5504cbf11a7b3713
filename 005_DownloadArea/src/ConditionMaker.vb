' Builds XML condition strings for searches. Patent-number lists and result-set comparisons are
' written as table rows through an XML manager. Result-set and segment filters go through a Parse
' object's xmlSrch builder as a brk holding one xsIn col. GetFieldXML strips the two outer element
' levels when a caller asks for the condition without its top node.
Imports System.Xml

Public Class ConditionMaker

  Public Shared Function CreatePatNoCondition(ByVal inPatNoList As List(Of SearchArea.PatentNumberParser.TypePatNo), Optional ByVal searchOptions As Integer = 0) As String
    Dim xMan As New Global.Common.Data.XML.Manager()
    xMan.AddTable("patSearchinfo")
    xMan.AddNew()
    xMan.ValNum("searchOptions") = searchOptions
    xMan.AddTable("patlist")
    ' Adds one patlist row per parsed number with its cc, dn and kd; an empty list adds no rows.
    For Each patNo As SearchArea.PatentNumberParser.TypePatNo In inPatNoList
      xMan.AddNew()
      xMan.Value("cc") = patNo.cc
      xMan.Value("dn") = patNo.docNo
      xMan.Value("kd") = patNo.kd
    Next
    Return xMan.Source
  End Function

  Public Shared Function CreateStdResultSetCondition(ByVal idList As String, Optional ByVal noTopNode As Boolean = False) As String
    Dim parser As New DownLoadCommon.Parse()
    parser.CreateXmlEty("Cnd")
    parser.xmlSrch.AddBrk(0, "resSet")
    parser.xmlSrch.AddCol("resultset", 0, xmlSearch.compareType.xsIn)
    parser.xmlSrch.AddMoreAttribute("rstsetlst", idList.ToString())
    parser.xmlSrch.AddMoreAttribute("rstsetfamlst", "0")
    parser.xmlSrch.CloseCol()
    parser.xmlSrch.CloseBrk()
    If noTopNode Then
      Return GetFieldXML(parser.GetSource())
    Else
      Return parser.GetSource()
    End If
  End Function

  Public Shared Function CreateCompareRstCondition(ByVal rst1 As Global.IxsaLix.Types.TypeResult, ByVal rst2 As Global.IxsaLix.Types.TypeResult, ByVal op As String) As String
    Dim xMan As New Global.Common.Data.XML.Manager()
    xMan.AddTable("info")
    xMan.AddNew()
    xMan.ValNum("usrId") = VelneZa.User.Login.ActiveUser.Id
    xMan.ValNum("svrtab1") = rst1.Key
    xMan.ValNum("svrtab2") = rst2.Key
    xMan.ValNum("svrCreateUser1") = rst1.createUser
    xMan.ValNum("svrCreateUser2") = rst2.createUser
    ' The operator sits between the two fixed names, so op "-" gives "A-B".
    xMan.Value("compare") = "A" & op & "B"
    Return xMan.Source
  End Function

  Public Shared Function CreatePublicSegmentCondition(ByVal sgtId As Long, ByVal sgtName As String, Optional ByVal noTopNode As Boolean = True) As String
    Dim parser As New DownLoadCommon.Parse()
    parser.CreateXmlEty("Cnd")
    parser.xmlSrch.AddBrk(0, "sgt")
    parser.xmlSrch.AddCol("insgt", 0, xmlSearch.compareType.xsIn)
    parser.xmlSrch.AddMoreAttribute("sgtlst", sgtId.ToString())
    ' The name list is id, "#", name, "##": id 42 with name "Mine" gives "42#Mine##".
    parser.xmlSrch.AddMoreAttribute("sgtnamelist", sgtId.ToString() & "#" & sgtName & "##")
    parser.xmlSrch.CloseCol()
    If noTopNode Then
      Return GetFieldXML(parser.GetSource())
    Else
      Return parser.GetSource()
    End If
  End Function

  Private Shared Function GetFieldXML(ByVal inXML As String) As String
    Dim xDoc As New XmlDocument()
    ' With no resolver, LoadXml fetches no external DTDs or entities.
    xDoc.XmlResolver = Nothing
    xDoc.LoadXml(inXML)
    ' Returns the markup inside the first child of the document's first node, dropping both
    ' wrappers.
    Return xDoc.FirstChild.FirstChild.InnerXml
  End Function

End Class
