''' <summary>
''' Turns a search reply into members keyed by member id. Rows of the Result table become
''' SipPatentMember objects whose Rank is their 1-based row position, and the first row for a member
''' id wins. Rows of the occurence table then attach a plain-text clipping to members already found.
''' Invalid XML gives an empty dictionary.
''' </summary>
Public Class ServerResultParser

    Public Shared Function Parse(ByVal inXML As String) As Dictionary(Of Long, SipPatentMember)
        Dim s As New Dictionary(Of Long, SipPatentMember)
        Dim x As New Common.Data.XML.Manager(inXML)

        If x.IsValid Then
            Dim mem As SipPatentMember
            Dim r As Long = 0
            Dim clip As String = ""

            If x.SetTable("Result") Then
                While x.Next
                    ' r counts before the duplicate check, so a skipped duplicate still uses up a
                    ' rank: rows for ids 7, 7, 9 give ranks 1 and 3.
                    r += 1
                    mem = New SipPatentMember
                    mem.FamId = CInt(x.ValNum("famId"))
                    mem.MemId = CInt(x.ValNum("memId"))
                    mem.CC = x.Value("CC")
                    mem.DocNo = x.Value("DocNo")
                    mem.KD = x.Value("KD")
                    mem.Title = Common.Data.XML.EntityConverter.Convert(x.Value("muTitle"), True)
                    mem.StrFiled = x.Value("muFiled")
                    mem.Applicant = x.Value("muAss")
                    mem.Inventor = x.Value("muInv")
                    mem.StrServerVersion = x.Value("muVSN")
                    mem.Rank = r

                    If Not s.ContainsKey(mem.MemId) Then
                        s.Add(mem.MemId, mem)
                    End If
                End While
            End If
            If x.SetTable("occurence") Then
                Dim memId As Long
                While x.Next
                    memId = x.ValNum("memid")
                    If s.ContainsKey(memId) Then
                        clip = Common.Data.XML.EntityConverter.Convert(x.Value("txt"), True)
                        clip = Common.Data.XML.EntityConverter.RemoveXMLTags(clip)
                        s(memId).Clipping = clip
                    End If
                End While
            End If
        End If

        Return s
    End Function


End Class
