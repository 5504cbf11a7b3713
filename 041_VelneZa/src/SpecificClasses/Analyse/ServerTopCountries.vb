Imports VelneZa.Analyse
Imports Common.Data.XML

Namespace SpecificClasses.Analyse
''' <summary>
''' Asks the server for the top countries of a stored result table.
''' </summary>
Public Class ServerTopCountries

    ''' <summary>
    ''' Gets the top countrys from the countrys tables.
    ''' </summary>
    ''' <param name="ctrLst"></param>
    ''' <param name="svrTabId">The key to the table on the iNavServer.</param>
    ''' <param name="anlType">select on what table the countries will be found</param>
    ''' <param name="isMemberbased">True if the result is member based.</param>
    ''' <returns>True when successful, else false.</returns>
    Public Function GetCountries(ByRef ctrLst As List(Of AnalyseEntry), ByVal svrTabId As Long, ByVal anlType As CountryAnalise, ByVal isMemberbased As Boolean, Optional ByVal memLst As Integer() = Nothing) As Boolean

        ' gets the top countrys from the countrys tables
        ' creates an xml string from the parameters
        Dim xml As String = CreateCountriesXml(svrTabId, anlType, isMemberbased, memLst)

        ' execute the process on the iNavServer
        Dim res As String = ""
        ' On failure, ctrLst is left as the caller passed it.
        If (
            SimpleInterface.ExecuteProcess((ServerObject.Type.GETTOPCOUNTRYS), xml, res, 0, False, False) = False) Then

            ' return false, process was not successful
            Return False
        End If

        ' parse the xml string and split it into a list of analyse entries
        ctrLst = CreateCountryLst(res)

        Return True
    End Function

    ''' <summary>
    ''' Me is a procedure create the input xml for the process to get the countries
    ''' </summary>
    ''' <param name="svrTabId">id to the table on the iNavServer</param>
    ''' <param name="anlType">select on what table the countries will be found</param>
    ''' <param name="isMemberbased">true for create the xml for membernbased calls</param>
    ''' <param name="memLst">list of members</param>
    Private Function CreateCountriesXml(svrTabId As Long, anlType As CountryAnalise, isMemberbased As Boolean, Optional memLst As Integer() = Nothing) As String
        Dim xmlMng As Manager = New Manager()

        xmlMng.AddTable("par")
        xmlMng.AddNew()
        xmlMng.Value("svrtabid") = svrTabId


        ' For any other analysis type, no actionId is written.
        If anlType = CountryAnalise.Countrys Then
            xmlMng.Value("actionId") = 3
        ElseIf anlType = CountryAnalise.PrioCountrys Then
            xmlMng.Value("actionId") = 4
        ElseIf anlType = CountryAnalise.NamedCountrys Then
            xmlMng.Value("actionId") = 5
        End If

        ' memCnt always equals the number of selMem rows. An empty array sends useSelMem True with
        ' memCnt 0.
        If (Not memLst Is Nothing) Then
            xmlMng.ValBool("useSelMem") = True
            xmlMng.ValNum("memCnt") = memLst.Count()
        Else
            xmlMng.ValBool("useSelMem") = False
            xmlMng.ValNum("memCnt") = 0
        End If
        ' This is written before AddTable("selMem"), while the "par" row is still the one being
        ' filled.
        xmlMng.ValBool("memBased") = isMemberbased
        If (Not memLst Is Nothing) Then
            xmlMng.AddTable("selMem")
            For i = 0 To (memLst.Count() - 1)
                xmlMng.AddNew()
                xmlMng.ValNum("memId") = memLst(i)
            Next
        End If

        Return xmlMng.Source
    End Function

    ''' <summary>
    ''' Creates a list of Countryentries out of the given xmlstring
    ''' </summary>
    ''' <param name="resStr">Contains the top ten countries</param>
    ''' <returns>List of top ten countries</returns>
    Private Function CreateCountryLst(resStr As String) As List(Of AnalyseEntry)
        Dim rList As List(Of AnalyseEntry) = New List(Of AnalyseEntry)

        Dim mng As Manager = New Manager(resStr)

        ' Invalid XML or a missing "topCc" table gives an empty list. Every row is taken, and Id
        ' holds the numeric "cc" value.
        If (mng.IsValid() = True) Then
            If (mng.SetTable("topCc")) Then
                While (mng.[Next]())
                    Dim nCou As AnalyseEntry = New AnalyseEntry()
                    nCou.Id = mng.ValNum("cc")
                    nCou.Count = mng.ValNum("cnt")
                    rList.Add(nCou)
                End While
            End If
        End If
        Return rList
    End Function
End Class
End Namespace
