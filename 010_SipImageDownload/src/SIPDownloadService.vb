' Declares the WCF service contract for downloading patent images and text, and the PageType
' enumeration used for page sections. Clients create a patent entry and then, by patent id, read
' or write its image info and pages, text, PDF and print completeness. Other operations feed and
' inspect a load queue. Most lookups return a Boolean and put their results in ByRef parameters,
' which WCF sends back to the caller in the reply message.
Imports System.ServiceModel

<ServiceContract()>
Public Interface IPatDownload
    'create download base data
    <OperationContract()> Function CreatePatent(ByVal cc As String, ByVal docNo As String, ByVal kd As String) As Integer
    <OperationContract()> Sub ClosePatent(ByVal patId As Int64)

    'set SipImageServer information
    <OperationContract()> Sub SetImageInfo(ByVal patId As Int64, ByVal count As Integer, ByVal report As Integer,
    ByVal bib As Integer, ByVal abst As Integer, ByVal claims As Integer, ByVal desc As Integer, ByVal figure As Integer, ByVal bOverride As Boolean)
    <OperationContract()> Sub SetImagePage(ByVal patId As Int64, ByVal page As Integer, ByVal img() As Byte, ByVal bOverride As Boolean)

    'retrieve information from FastSearch
    <OperationContract()> Function GetImageInfoIS(ByVal patId As Int64, ByRef outCount As Integer, ByRef outReport As Integer,
                                  ByRef outBib As Integer, ByRef outAbst As Integer, ByRef outClaims As Integer, ByRef outDesc As Integer,
                                  ByRef outFigure As Integer, ByRef outMsg As String) As Boolean

    ''' <summary>
    ''' Returns page data as a jagged Integer array, with a Boolean result and outMsg like the other
    ''' info lookups.
    ''' </summary>
    <OperationContract()> Function GetImageInfoPg(ByVal patId As Int64, ByRef outCount As Integer, ByRef outPages()() As Integer, ByRef outMsg As String) As Boolean

    'retrieve infor from SipImageServer
    <OperationContract()> Function GetImageInfo(ByVal patId As Int64, ByRef outCount As Integer, ByRef outReport As Integer,
                                  ByRef outBib As Integer, ByRef outAbst As Integer, ByRef outClaims As Integer, ByRef outDesc As Integer,
                                  ByRef outFigure As Integer, ByRef outMsg As String) As Boolean

    <OperationContract()> Function GetImagePage(ByVal patId As Int64, ByVal page As Integer, ByRef outImg() As Byte, ByRef outMsg As String) As Boolean
    ''' <summary>
    ''' Unlike GetImagePage, this has no success flag or message; the caller gets only the jagged
    ''' byte array.
    ''' </summary>
    <OperationContract()> Sub GetImagePages(ByVal patId As Int64, ByVal pgFrom As Integer, ByVal pgTo As Integer, ByRef outImg()() As Byte)
    <OperationContract()> Function GetRepImage(ByVal patId As Int64, ByVal loadFirstPageIfNoRepImg As Boolean, ByRef outImg() As Byte, ByRef outMsg As String) As Boolean

    <OperationContract()> Function GetDepatisBibXML(ByVal patId As Int64, ByVal sParameters As String, ByVal clearXml As Boolean, ByRef outXml As String) As Boolean

    <OperationContract()> Function GetOPSTitle(ByVal patId As Int64, ByRef outXml As String) As Boolean
    <OperationContract()> Function GetOPSAbstract(ByVal patId As Int64, ByRef outXml As String) As Boolean
    <OperationContract()> Function GetOPSClaims(ByVal patId As Int64, ByRef outXml As String) As Boolean
    <OperationContract()> Function GetOPSDescription(ByVal patId As Int64, ByRef outXml As String) As Boolean

    <OperationContract()> Sub SetPatNoListToLoad(ByVal xml As String)
    <OperationContract()> Sub SetPatNoListToLoadPrio(ByVal xml As String, ByVal prio As Int64)

    'Print functions
    <OperationContract()> Function AllPagesComplete(ByVal patId As Int64) As Boolean
    <OperationContract()> Function AllFiguresComplete(ByVal patId As Int64) As Boolean
    <OperationContract()> Sub CompleteAllPages(ByVal patId As Int64)
    <OperationContract()> Sub CompleteAllFigures(ByVal patId As Int64)

    'info
    <OperationContract()> Function GetPatentCountInQueue() As Int64
    <OperationContract()> Function GetPatentCountInQueuePrio(ByVal prio As Int64) As Int64
    <OperationContract()> Function GetTotalOPSTrafficVolume() As Int64
    <OperationContract()> Function GetState() As Integer
    <OperationContract()> Function GetPatentsPerHour() As Int64
    <OperationContract()> Function IsALLOPSLocked() As Boolean

    'Validate call
    <OperationContract()> Function PageExists(ByVal patId As Int64, ByVal page As Int64) As Boolean
    <OperationContract()> Sub BlamePage(ByVal patId As Int64, ByVal page As Int64)

    'Create PDF
    <OperationContract()> Function CreatePDF(ByVal patId As Int64, ByRef outPDF() As Byte, ByRef outMsg As String) As Boolean

    'Figure Downloader
    <OperationContract()> Function DownloadFigures(ByVal xml As String) As String

End Interface
Public Enum PageType
    'values should match with SipGui.PatentPage.PageType
    None = 0
    Report = 1
    Bib = 2
    Abst = 3
    Claims = 4
    Desc = 5
    Figure = 6
End Enum
