' Builds an XML request for a citation search and passes it to
' VelneZa.SimpleInterface.ExecuteProcess, which fills the caller's result string. SearchCitations
' writes the "par" and "selMemId" tables. AddInfoValues then reparses that text and appends the
' user's credentials, output flags, the columns to return and a count. Both methods read Usr, so
' setUser must run first to copy Glob.user; otherwise Usr is Nothing and reading Usr.Id fails.
Imports Common.Data
Imports IxsaLix.Types
Imports IxsaLix
Imports VelneZa
Imports LngSelect


Public Class Server
    ''' <summary>
    ''' User whose Id, PW and License go into every request; only setUser assigns it.
    ''' </summary>
    Private Usr As User

    Public Sub setUser()
        Usr = Glob.user
    End Sub

    ''' <summary>
    ''' Thin pass-through. The Boolean is the call's success flag, and outResult receives the reply
    ''' text.
    ''' </summary>
    Public Function ExecuteProcess(ByVal procNo As ServerObject.Type, ByVal inXML As String, ByRef outResult As String) As Boolean
        Return VelneZa.SimpleInterface.ExecuteProcess(procNo, inXML, outResult)
    End Function

    ''' <summary>
    ''' Returns the success flag as text, "True" or "False", while resStr carries the server reply.
    ''' selMask and both order values are sent unchanged.
    ''' </summary>
    Public Function SearchCitations(ByRef resStr As String, ByVal cited As Boolean, ByVal citedBy As Boolean, ByVal onlySel As Boolean, ByVal withFam As Boolean, ByVal selMask As Long, ByVal ordrCited As Long, ByVal ordrCitedBy As Long, ByVal selMemCol() As Long) As String
        Dim res As Boolean
        Dim xman As XML.Manager
        Dim txt As String

        xman = New XML.Manager
        txt = ""
        xman.AddTable("par")
        xman.AddField("citcnt")
        xman.AddField("svrtabid")
        xman.AddField("extrst")
        xman.AddField("cition")
        xman.AddField("cited")
        xman.AddField("ordrCitation")
        xman.AddField("ordrCited")
        xman.AddField("fam")
        xman.AddField("sel")
        xman.AddField("selmask")
        xman.AddField("staticresult")
        xman.AddField("usrid")
        xman.AddField("analise")
        ' One row holds all search parameters. citcnt and svrtabid are declared but given no value
        ' here.
        xman.AddNew()
        xman.ValNum("usrid") = Usr.Id

        xman.ValBool("extrst") = True

        ' The names shift here: ordrCited is written to ordrCitation, and ordrCitedBy is written
        ' to ordrCited.
        xman.ValNum("ordrCitation") = ordrCited
        xman.ValNum("ordrCited") = ordrCitedBy
        xman.ValNum("selmask") = selMask
        xman.ValBool("staticresult") = True
        xman.ValBool("analise") = True
        xman.ValBool("cition") = True
        xman.ValBool("cited") = True

        If cited = False Then
        End If

        If citedBy = False Then
        End If

        If withFam = False Then
            xman.ValBool("fam") = False
        Else
            xman.ValBool("fam") = True
        End If

        If onlySel = False Then
            xman.ValBool("sel") = False
        Else
            xman.ValBool("sel") = True
        End If

        ' Member ids are added one row each only when onlySel is True; otherwise this table is
        ' sent empty. For example, selMemCol {5, 9} gives two rows, with m = 5 and m = 9.
        xman.AddTable("selMemId")
        xman.AddField("m")
        If onlySel Then
            For Each idx As Long In selMemCol
                xman.AddNew()
                xman.ValNum("m") = idx
            Next
        End If

        ' Everything built above becomes the input text for AddInfoValues, which appends further
        ' tables before sending.
        txt = AddInfoValues(xman.Source)
        res = ExecuteProcess(ServerObject.Type.SBORef, txt, resStr)
        Return CStr(res)

    End Function

    Private Function AddInfoValues(ByVal inStr As String, Optional ByVal isSubSearch As Boolean = False) As String

        ' If inStr parses, the tables below are appended after the caller's. If it does not, the
        ' caller's content is dropped and only these tables are sent.
        Dim xaif As New XML.Manager
        xaif.Source = inStr
        If Not xaif.IsValid Then
            'this class should be used if the source hasn't been called by patbase specific function
            xaif = New XML.Manager
        End If

        xaif.AddTable("info")
        xaif.AddField("nsts")
        xaif.AddField("usrid")
        xaif.AddField("pw")
        xaif.AddField("lic")
        xaif.AddField("content")
        xaif.AddField("extrst")
        xaif.AddField("image")
        xaif.AddField("abst")
        xaif.AddField("staticresult")
        xaif.AddField("language")
        xaif.AddField("isSubSearch")
        xaif.AddNew()
        xaif.ValNum("usrid") = Usr.Id
        xaif.ValStr("pw") = Usr.PW
        xaif.ValNum("lic") = Usr.License
        xaif.ValBool("nsts") = False
        xaif.ValBool("extrst") = True
        xaif.ValBool("content") = True
        xaif.ValBool("image") = False
        xaif.ValBool("abst") = False
        xaif.ValBool("staticresult") = True
        xaif.ValBool("issubsearch") = isSubSearch

        ' Each row names one column for the server to return, with one value per row.
        xaif.AddTable("select")
        xaif.AddField("val")
        xaif.AddNew() : xaif.Value("val") = "famid"
        xaif.AddNew() : xaif.Value("val") = "memid"
        xaif.AddNew() : xaif.Value("val") = "cc"
        xaif.AddNew() : xaif.Value("val") = "docno"
        xaif.AddNew() : xaif.Value("val") = "mufiled"
        xaif.AddNew() : xaif.Value("val") = "muvsn"
        xaif.AddNew() : xaif.Value("val") = "mutitle"
        xaif.AddNew() : xaif.Value("val") = "muass"
        xaif.AddNew() : xaif.Value("val") = "muinv"

        xaif.AddTable("par")
        xaif.AddField("cnt")
        ' The count is stored as the text "50", not as a numeric value.
        xaif.AddNew() : xaif.Value("cnt") = CStr(50)  ' citations remain in this quantity displaying

        Return xaif.Source
    End Function

End Class
