' Declares the shared numeric codes for the download area and the WCF service contract through
' which a client asks a download service for patent data. A client first gets an id from
' CreatePatent(cc, docNo, kd). It passes that id to the image, XML, completion and PDF operations,
' and ends with ClosePatent. Many queries return a Boolean and hand back their results and a
' message through ByRef parameters, which WCF carries back in the reply. Queue operations accept
' XML lists of numbers to load, optionally with a priority, and report queue counts and
' throughput.
Imports System
Imports System.Collections.Generic
Imports System.ServiceModel
Imports System.Windows.Forms

''' <summary>
''' Values are fixed explicitly and spaced apart. Code that stores or compares these numbers depends
''' on them, so a new member should take an unused value rather than shift existing ones.
''' </summary>
Public Enum Column
  Doc = 10
  LS = 20
  Lnk = 25
  PDF = 30
  AppNo = 35
  Pub = 40
  Filed = 50
  AddField = 60
End Enum
''' <summary>
''' The numbering has gaps (no 4) and the search actions start at 100, so these codes are not a
''' contiguous range and cannot serve as array indices.
''' </summary>
Public Enum ButtonClickType
  DocComment = 1
  Forward = 2
  Back = 3
  UnRead = 5
  NotRel = 6
  Read = 7
  SgtAssign = 8
  SearchIPC = 100
  SearchAPP = 101
  SearchINV = 102
End Enum
''' <summary>
''' Values skip 13, 14 and 17. Any Select Case or lookup keyed on these numbers must use the
''' members, not a counted range.
''' </summary>
Public Enum EventType
  TextChange = 1
  RTFChange = 2
  Clear = 3
  List = 4
  DocNo = 5
  FullText = 6
  GetText = 7
  SetImage = 8
  Progress = 9
  ActImage = 10
  SetPDFEnabled = 11
  DocNoIco = 12
  SetDocCmtStat = 15
  SetHasLink = 16
  MemStat = 18
  SetTransStatus = 19
  ImageAvailable = 20
  SetControlEnabled = 21
  SetControlChecked = 22
  SetTaskItemStat = 23
  SetAllImages = 24
End Enum

''' <summary>
''' None is 0, the value an uninitialized variable of this type holds, so an unset field reads as
''' None.
''' </summary>
Public Enum FullTextType
  None = 0
  Title = 1
  Abstract = 2
  Claims = 3
  Description = 4
  Comment = 5
  Family = 6
End Enum

''' <summary>
''' Numbering starts at 1, so the default value 0 matches no member. The six members follow the same
''' order as the six per-section parameters of SetImageInfo and GetImageInfo.
''' </summary>
Public Enum PageType
  Report = 1
  Bib = 2
  Abst = 3
  Claims = 4
  Desc = 5
  Figure = 6
End Enum

<ServiceContract()> _
Public Interface IPatDownload
  <OperationContract()> _
  Function CreatePatent(ByVal cc As String, ByVal docNo As String, ByVal kd As String) As Integer
  <OperationContract()> _
  Sub ClosePatent(ByVal patId As Long)
  <OperationContract()> _
  Sub SetImageInfo(ByVal patId As Long, ByVal count As Integer, ByVal report As Integer, ByVal bib As Integer, _
                   ByVal abst As Integer, ByVal claims As Integer, ByVal desc As Integer, ByVal figure As Integer, ByVal bOverride As Boolean)
  <OperationContract()> _
  Sub SetImagePage(ByVal patId As Long, ByVal page As Integer, ByVal img As Byte(), ByVal bOverride As Boolean)
  <OperationContract()> _
  Function GetImageInfoIS(ByVal patId As Long, ByRef outCount As Integer, ByRef outReport As Integer, ByRef outBib As Integer, ByRef outAbst As Integer, _
                        ByRef outClaims As Integer, ByRef outDesc As Integer, ByRef outFigure As Integer, ByRef outMsg As String) As Boolean
  <OperationContract()> _
  Function GetImageInfoPg(ByVal patId As Long, ByRef outCount As Integer, ByRef outPages()() As Integer, ByRef outMsg As String) As Boolean
  <OperationContract()> _
  Function GetImageInfoPgIS(ByVal patId As Long, ByRef outCount As Integer, ByRef outPages()() As Integer, ByRef outMsg As String) As Boolean
  <OperationContract()> _
  Function GetImageInfo(ByVal patId As Long, ByRef outCount As Integer, ByRef outReport As Integer, ByRef outBib As Integer, ByRef outAbst As Integer, _
                        ByRef outClaims As Integer, ByRef outDesc As Integer, ByRef outFigure As Integer, ByRef outMsg As String) As Boolean
  <OperationContract()> _
  Function GetImagePage(ByVal patId As Long, ByVal page As Integer, ByRef outImg() As Byte, ByRef outMsg As String) As Boolean
  <OperationContract()> _
  Sub GetImagePages(ByVal patId As Long, ByVal pgFrom As Integer, ByVal pgTo As Integer, ByRef outImg()() As Byte)
  <OperationContract()> _
  Function GetRepImage(ByVal patId As Long, ByVal loadFirstPageIfNoRepImg As Boolean, ByRef outImg() As Byte, ByRef outMsg As String) As Boolean
  <OperationContract()> _
  Function GetDepatisBibXML(ByVal patId As Long, ByVal sParameters As String, ByVal clearXml As Boolean, ByRef outXml As String) As Boolean
  <OperationContract()> _
  Function GetOPSTitle(ByVal patId As Long, ByRef outXml As String) As Boolean
  <OperationContract()> _
  Function GetOPSAbstract(ByVal patId As Long, ByRef outXml As String) As Boolean
  <OperationContract()> _
  Function GetOPSClaims(ByVal patId As Long, ByRef outXml As String) As Boolean
  <OperationContract()> _
  Function GetOPSDescription(ByVal patId As Long, ByRef outXml As String) As Boolean
  <OperationContract()> _
  Sub SetPatNoListToLoad(ByVal xml As String)
  <OperationContract()> _
  Sub SetPatNoListToLoadPrio(ByVal xml As String, ByVal prio As Long)
  <OperationContract()> _
  Function AllPagesComplete(ByVal patId As Long) As Boolean
  <OperationContract()> _
  Function AllFiguresComplete(ByVal patId As Long) As Boolean
  <OperationContract()> _
  Sub CompleteAllPages(ByVal patId As Long)
  <OperationContract()> _
  Sub CompleteAllFigures(ByVal patId As Long)
  <OperationContract()> _
  Function GetPatentCountInQueue() As Long
  <OperationContract()> _
  Function GetPatentCountInQueuePrio(ByVal prio As Long) As Long
  <OperationContract()> _
  Function GetTotalOPSTrafficVolume() As Long
  <OperationContract()> _
  Function GetState() As Integer
  <OperationContract()> _
  Function GetPatentsPerHour() As Long
  <OperationContract()> _
  Function IsALLOPSLocked() As Boolean
  <OperationContract()> _
  Function PageExists(ByVal patId As Long, ByVal page As Long) As Boolean
  <OperationContract()> _
  Sub BlamePage(ByVal patId As Long, ByVal page As Long)
  <OperationContract()> _
  Function CreatePDF(ByVal patId As Long, ByRef outPDF() As Byte, ByRef outMsg As String) As Boolean
  <OperationContract()> _
  Function DownloadFigures(ByVal xml As String) As String
End Interface 'IPatDownload
