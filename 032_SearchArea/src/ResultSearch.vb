''' <summary>
''' Refers to a stored result by name and server table id, and writes both into a resultcomp brk.
''' The parser builds one of these from each token and marks RESULT(...) tokens as public. ToString
''' gives the bare name, which SearchOperator.ToString uses when it prints a tree.
''' </summary>
Public Class ResultSearch
    Inherits SearchBase

    Private m_resultName As String
    Private m_svrtabid As Integer
    Private m_isPublicResult As Boolean
    Public Sub New(resultName As String, Optional isPublicResult as Boolean = false)
        m_resultName = resultName
        m_isPublicResult = isPublicResult
    End Sub
    ''' <summary>
    ''' Leaves the name as Nothing, the id as 0 and the public flag as False until the properties
    ''' are set.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Property IsPublicResult() As Boolean
        Get
            Return m_isPublicResult
        End Get
        Set(value As Boolean)
            m_isPublicResult = value
        End Set
    End Property
    Public Property ResultName() As String
        Get
            Return m_resultName
        End Get
        Set(ByVal value As String)
            m_resultName = value
        End Set
    End Property
    Public Property ServerTabId() As Integer
        Get
            Return m_svrtabid
        End Get
        Set(ByVal value As Integer)
            m_svrtabid = value
        End Set
    End Property
    Public Overrides Function ToString() As String
        Return m_resultName
    End Function
    Public Overrides Sub GetInavXML(xmlCreator As InavXMLCreator)
        xmlCreator.AddBrk("resultcomp")
        xmlCreator.AddCol("resultcomp", 0, 6)
        xmlCreator.AddColAttribute("rstset", m_svrtabid)
        ' The name is sent upper-cased, so "abc" and "ABC" give the same rstnme; a missing name is
        ' written as an empty string.
        If m_resultName Is Nothing Then
            xmlCreator.AddColAttribute("rstnme", "")
        Else
            xmlCreator.AddColAttribute("rstnme", m_resultName.ToUpper())
        End If
        xmlCreator.AddColAttribute("wholefam", FullFamily)
    End Sub
    Public Overrides ReadOnly Property SearchName As String
        Get
            Return "ResultSearch"
        End Get
    End Property
End Class
