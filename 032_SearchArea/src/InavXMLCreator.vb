' Builds the condition XML step by step: callers open a brk, add col elements to it and val
' elements to a col, join brks with op elements, and set attributes on the current col or on the
' info row. m_brk, m_col and m_val hold the element being filled, and m_idx numbers brk, col and
' val elements in creation order until the next operator resets it. Each Add method checks this
' cursor state and throws when it does not fit, so calls must run brk, then col, then attributes
' or vals, and an operator must come before the next brk.
Imports System.Xml
Partial Public Class InavXMLCreator



    Protected m_doc As XmlDocument
    Protected m_search As XmlNode
    Protected m_cnd As XmlNode
    Protected m_brk As XmlNode
    Protected m_col As XmlNode
    Protected m_val As XmlNode
    Protected m_info As XmlNode
    Protected m_inforow As XmlNode
    Protected m_par As XmlNode
    Protected m_parrow As XmlNode
    ''' <summary>
    ''' Running index. At 0 a brk may open; AddBrk sets it to 1, and each AddCol or AddVal raises it
    ''' by one. For example, AddBrk, AddCol, AddVal, AddCol give idx 1, 2, 3, 4, and AddOperator
    ''' writes idx 0 and resets the count.
    ''' </summary>
    Protected m_idx As Integer

    Public Sub New()
        Init(Nothing)
    End Sub

    Public Sub New(ByVal citoptions As String)
        Init(citoptions)
    End Sub


    ''' <summary>
    ''' The getter matches info-row attribute names ignoring case and throws if none matches. The
    ''' setter creates an attribute under the exact name given and appends it to the info row, as
    ''' AddInfo does.
    ''' </summary>
    Default Property Info(ByVal valName As String) As String
        Get
            For tmpCount As Integer = 0 To m_inforow.Attributes.Count - 1
                Dim tmpAttr As XmlAttribute = CType(m_inforow.Attributes(tmpCount), XmlAttribute)
                If tmpAttr.Name.ToLower = valName.ToLower Then
                    Return tmpAttr.Value
                End If
            Next

            Throw New Exception("info value " & valName & " not found")
        End Get
        Set(ByVal Value As String)
            Dim tmpNewAttr As XmlAttribute = m_doc.CreateAttribute(valName)
            tmpNewAttr.Value = Value
            m_inforow.Attributes.Append(tmpNewAttr)
        End Set
    End Property

    ''' <summary>
    ''' Kept as the staticresult attribute on the info row, with False passed as the default when
    ''' reading.
    ''' </summary>
    Public Property SaveasStaticResult() As Boolean
        Get
            Return XmlTools.GetAttributeValueBool(m_inforow, "staticresult", False)
        End Get
        Set(ByVal value As Boolean)
            XmlTools.SetAttributeValueBool(m_inforow, "staticresult", value)
        End Set
    End Property

    Sub AddBrk(ByVal val As String)
        ' Allowed only when m_idx is 0, that is at the start or right after AddOperator; a second
        ' brk with no operator in between throws.
        If m_idx > 0 Then Throw New Exception("Brk can only be inserted after operator")
        m_idx += 1
        m_brk = m_doc.CreateNode(XmlNodeType.Element, "brk", Nothing)
        m_cnd.AppendChild(m_brk)

        Dim tmpNewValAttr As XmlAttribute = m_doc.CreateAttribute("val")
        Dim tmpNewIdxAttr As XmlAttribute
        tmpNewValAttr.Value = val
        m_brk.Attributes.Append(tmpNewValAttr)
        tmpNewIdxAttr = m_doc.CreateAttribute("idx")
        tmpNewIdxAttr.Value = m_idx
        m_brk.Attributes.Append(tmpNewIdxAttr)
        ' Clearing col and val forces a new AddCol before any attribute or val goes into this brk.
        m_col = Nothing
        m_val = Nothing
    End Sub

    Sub AddOperator(ByVal val As String)
        ' Needs an open brk, meaning m_idx is not 0. The op element is kept in m_brk, but the
        ' reset of m_idx makes AddCol refuse it, so the next call must be AddBrk.
        If m_idx = 0 Then Throw New Exception("Operator can only be inserted after brk")
        m_brk = m_doc.CreateNode(XmlNodeType.Element, "op", Nothing)
        m_cnd.AppendChild(m_brk)

        Dim tmpNewValAttr As XmlAttribute = m_doc.CreateAttribute("val")
        Dim tmpNewIdxAttr As XmlAttribute
        tmpNewValAttr.Value = val
        m_brk.Attributes.Append(tmpNewValAttr)
        tmpNewIdxAttr = m_doc.CreateAttribute("idx")
        tmpNewIdxAttr.Value = "0"
        m_brk.Attributes.Append(tmpNewIdxAttr)

        m_idx = 0
        m_col = Nothing
        m_val = Nothing
    End Sub

    Sub AddCol(ByVal val As String)
        ' Needs a brk opened since the last operator. The col takes the next running index, and
        ' m_val is cleared so that later vals go under this col.
        If m_idx < 1 Or m_brk Is Nothing Then Throw New Exception("Col can only be inserted in brk")
        m_idx += 1
        m_col = m_doc.CreateNode(XmlNodeType.Element, "col", Nothing)
        m_brk.AppendChild(m_col)

        Dim tmpNewValAttr As XmlAttribute = m_doc.CreateAttribute("val")
        Dim tmpNewIdxAttr As XmlAttribute
        tmpNewValAttr.Value = val
        m_col.Attributes.Append(tmpNewValAttr)
        tmpNewIdxAttr = m_doc.CreateAttribute("idx")
        tmpNewIdxAttr.Value = m_idx
        m_col.Attributes.Append(tmpNewIdxAttr)

        m_val = Nothing
    End Sub

    ''' <summary>
    ''' Same as the short AddCol, plus pos and cmp attributes written as given.
    ''' </summary>
    Sub AddCol(ByVal val As String, ByVal pos As Integer, ByVal cmp As Integer)
        If m_idx < 1 Or m_brk Is Nothing Then Throw New Exception("Col can only be inserted in brk")
        m_idx += 1
        m_col = m_doc.CreateNode(XmlNodeType.Element, "col", Nothing)
        m_brk.AppendChild(m_col)

        Dim tmpNewValAttr As XmlAttribute = m_doc.CreateAttribute("val")
        Dim tmpNewIdxAttr As XmlAttribute
        Dim tmpNewPosAttr As XmlAttribute
        Dim tmpNewCmpAttr As XmlAttribute

        tmpNewValAttr.Value = val
        m_col.Attributes.Append(tmpNewValAttr)
        tmpNewIdxAttr = m_doc.CreateAttribute("idx")
        tmpNewIdxAttr.Value = m_idx
        m_col.Attributes.Append(tmpNewIdxAttr)

        tmpNewPosAttr = m_doc.CreateAttribute("pos")
        tmpNewPosAttr.Value = pos.ToString
        m_col.Attributes.Append(tmpNewPosAttr)
        tmpNewCmpAttr = m_doc.CreateAttribute("cmp")
        tmpNewCmpAttr.Value = cmp.ToString
        m_col.Attributes.Append(tmpNewCmpAttr)

        m_val = Nothing
    End Sub

    Sub AddColAttribute(ByVal name As String, ByVal value As String)
        ' Attributes always go to the most recent col; if no col was added since the last brk or
        ' operator, this throws.
        If m_col Is Nothing Then Throw New Exception("Add a column first")

        Dim tmpNewValAttr As XmlAttribute = m_doc.CreateAttribute(name)
        tmpNewValAttr.Value = value
        m_col.Attributes.Append(tmpNewValAttr)
    End Sub

    ''' <summary>
    ''' Joins the list with commas and no spaces, so 3, 5, 8 becomes "3,5,8" and an empty list
    ''' writes an empty value. The string overload then does the col check.
    ''' </summary>
    Sub AddColAttribute(ByVal name As String, ByVal value As List(Of Integer))
        Dim tmpbuilder As New System.Text.StringBuilder
        Dim tmpEnum As List(Of Integer).Enumerator = value.GetEnumerator
        If tmpEnum.MoveNext Then
            tmpbuilder.Append(tmpEnum.Current.ToString)
            While tmpEnum.MoveNext
                tmpbuilder.Append(",")
                tmpbuilder.Append(tmpEnum.Current)
            End While
        End If

        AddColAttribute(name, tmpbuilder.ToString)
    End Sub
    Sub AddColAttribute(ByVal name As String, ByVal value As Boolean)
        If m_col Is Nothing Then Throw New Exception("Add a column first")

        Dim tmpNewValAttr As XmlAttribute = m_doc.CreateAttribute(name)
        ' Written in lower case, as "true" or "false".
        tmpNewValAttr.Value = BooleanToString(value)
        m_col.Attributes.Append(tmpNewValAttr)
    End Sub

    Sub AddColAttribute(ByVal name As String, ByVal value As Integer)
        If m_col Is Nothing Then Throw New Exception("Add a column first")

        Dim tmpNewValAttr As XmlAttribute = m_doc.CreateAttribute(name)
        tmpNewValAttr.Value = value.ToString
        m_col.Attributes.Append(tmpNewValAttr)
    End Sub


    Sub AddVal(ByVal value As String)
        ' A val hangs under the current col and takes the next running index, so vals and later
        ' cols share one sequence.
        If m_col Is Nothing Then Throw New Exception("val can be only added to col")

        m_idx += 1

        Dim tmpNewValAttr As XmlAttribute
        Dim tmpNewIdxAttr As XmlAttribute

        m_val = m_doc.CreateNode(XmlNodeType.Element, "val", Nothing)
        m_col.AppendChild(m_val)

        tmpNewValAttr = m_doc.CreateAttribute("val")
        tmpNewValAttr.Value = value
        m_val.Attributes.Append(tmpNewValAttr)
        tmpNewIdxAttr = m_doc.CreateAttribute("idx")
        tmpNewIdxAttr.Value = m_idx
        m_val.Attributes.Append(tmpNewIdxAttr)
    End Sub


    ''' <summary>
    ''' As AddVal, with pos and cmp attributes added to the val.
    ''' </summary>
    Sub AddVal(ByVal value As String, ByVal pos As Integer, ByVal cmp As Integer)
        If m_col Is Nothing Then Throw New Exception("val can be only added to col")

        m_idx += 1

        Dim tmpNewValAttr As XmlAttribute
        Dim tmpNewIdxAttr As XmlAttribute
        Dim tmpNewPosAttr As XmlAttribute
        Dim tmpNewCmpAttr As XmlAttribute

        m_val = m_doc.CreateNode(XmlNodeType.Element, "val", Nothing)
        m_col.AppendChild(m_val)

        tmpNewValAttr = m_doc.CreateAttribute("val")
        tmpNewValAttr.Value = value
        m_val.Attributes.Append(tmpNewValAttr)
        tmpNewIdxAttr = m_doc.CreateAttribute("idx")
        tmpNewIdxAttr.Value = m_idx
        m_val.Attributes.Append(tmpNewIdxAttr)

        tmpNewPosAttr = m_doc.CreateAttribute("pos")
        tmpNewPosAttr.Value = pos.ToString
        m_val.Attributes.Append(tmpNewPosAttr)
        tmpNewCmpAttr = m_doc.CreateAttribute("cmp")
        tmpNewCmpAttr.Value = cmp.ToString
        m_val.Attributes.Append(tmpNewCmpAttr)
    End Sub

    Sub AddInfo(ByVal name As String, ByVal value As String)

        Dim tmpNewInfoAttr As XmlAttribute = m_doc.CreateAttribute(name)
        tmpNewInfoAttr.Value = value
        m_inforow.Attributes.Append(tmpNewInfoAttr)
    End Sub



    Private Function BooleanToString(ByVal val As Boolean)
        If val Then
            Return "true"
        Else
            Return "false"
        End If
    End Function

    Public Overrides Function ToString() As String
        ' Before a document exists, the class name is returned instead of XML.
        If m_doc Is Nothing Then Return "InavXMLCreator"
        Return m_doc.OuterXml
    End Function

    ''' <summary>
    ''' Returns only the children of the condition node, the brk and op elements, without the node
    ''' itself.
    ''' </summary>
    Public Function GetInternServerCond() As String
        Return m_cnd.InnerXml
    End Function
End Class
