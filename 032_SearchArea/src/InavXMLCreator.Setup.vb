Imports System.Xml
''' <summary>
''' The request document of a search (process session_ExecuteInav): root Search with the info row
''' (staticresult, fetch, citoptions) and the condition cnd that AddBrk, AddOperator, AddCol and
''' AddVal fill, e.g. &lt;Search&gt;&lt;info&gt;&lt;V staticresult="true" fetch="100"/&gt;&lt;/info&gt;&lt;cnd&gt;...&lt;/cnd&gt;&lt;/Search&gt;.
''' </summary>
Partial Public Class InavXMLCreator

    ''' <summary>
    ''' Starts an empty request. Citation options (ContFinal's "1:..." form) are sent without their
    ''' "0:"/"1:" switch, as the search server reads them.
    ''' </summary>
    Protected Sub Init(ByVal citoptions As String)
        m_doc = New XmlDocument
        m_search = m_doc.AppendChild(m_doc.CreateElement("Search"))
        m_info = m_search.AppendChild(m_doc.CreateElement("info"))
        m_inforow = m_info.AppendChild(m_doc.CreateElement("V"))
        m_cnd = m_search.AppendChild(m_doc.CreateElement("cnd"))
        m_idx = 0
        If Not String.IsNullOrEmpty(citoptions) Then
            If citoptions.StartsWith("0:") Or citoptions.StartsWith("1:") Then citoptions = citoptions.Substring(2)
            AddInfo("citoptions", citoptions)
        End If
    End Sub

    ''' <summary>
    ''' How many result rows the server returns with the reply; 0 only creates the result table.
    ''' </summary>
    Public Sub SetFetchSize(ByVal size As Integer)
        AddInfo("fetch", size.ToString)
    End Sub
End Class
