' Builds and walks a small XML condition tree held in one XmlDocument whose top element is
' "search". Builder calls work on a cursor, actNde. AddCol, AddBrk and AddFct append a node and
' step into it, and the matching Close calls step back to the parent. AddVal, AddOp, AddComp and
' AddSelect append leaves without moving. CreateRootEntry must run before any builder call, since
' it sets the cursor. Readers load XML with SetSource and move with the Move calls or SetTable,
' using EOF to stop.
Imports System.Xml

Public Class xmlSearch

  Public xDoc As XmlDocument
  Public EOF As Boolean
  ''' <summary>
  ''' Running counter written as each new node's idx attribute. It starts at 1 and is never reset,
  ''' not even by Clear.
  ''' </summary>
  Private idx As Integer
  Private mainNde As XmlNode
  Private rootNde As XmlNode
  Public actNde As XmlNode
  ''' <summary>
  ''' Most recently created node. AddVal checks it to merge consecutive values, and every Close call
  ''' resets it to the parent.
  ''' </summary>
  Private lastNde As XmlNode

  ''' <summary>
  ''' Stored in each node's cmp attribute as its integer value, so xsIn is written as "8" and parsed
  ''' back by GetCmp.
  ''' </summary>
  Public Enum compareType As Integer
    xsDefault = 0
    xsEqual = 1
    xsLowerThan = 2
    xsGreaterThan = 3
    xsLowerEqual = 4
    xsGreaterEqual = 5
    xsBetween = 6
    xsLike = 7
    xsIn = 8
    xsMultiTab = 9
    xsNoTab = 10
    xsAsIsFtSrch = 11
    xsIs = 12
    xsInIs = 13
  End Enum

  Public Sub New()
    xDoc = New XmlDocument()
    mainNde = xDoc.CreateNode(XmlNodeType.Element, "search", "")
    xDoc.AppendChild(mainNde)
  End Sub

  Public Sub CreateRootEntry(ByVal etyName As String)
    rootNde = xDoc.CreateNode(XmlNodeType.Element, etyName, "")
    mainNde.AppendChild(rootNde)
    actNde = rootNde
    lastNde = actNde
  End Sub

  Public Sub AddCol(ByVal colName As String, ByVal pos As Long, Optional ByVal cmp As compareType = compareType.xsDefault)
    lastNde = xDoc.CreateNode(XmlNodeType.Element, "col", "")
    AddAttribute(lastNde, colName, pos, cmp)
    actNde.AppendChild(lastNde)
    actNde = lastNde
  End Sub

  ''' <summary>
  ''' Writes to the open node, i.e. the col, brk or fct opened last, not to a leaf. The name is
  ''' lower-cased, and an existing attribute with that name is replaced.
  ''' </summary>
  Public Sub AddMoreAttribute(ByVal attrName As String, ByVal attrVal As String)
    attrName = LCase(attrName)
    Dim attr As XmlAttribute = TryCast(xDoc.CreateNode(XmlNodeType.Attribute, attrName, ""), XmlAttribute)
    If attr IsNot Nothing Then
      attr.InnerText = attrVal
      actNde.Attributes.SetNamedItem(attr)
    End If
  End Sub

  Public Sub AddMoreAttribute(ByVal attrName As String, ByVal attrVal As Boolean)
    attrName = LCase(attrName)
    Dim attr As XmlAttribute = TryCast(xDoc.CreateNode(XmlNodeType.Attribute, attrName, ""), XmlAttribute)
    If attr IsNot Nothing Then
      If attrVal Then
        attr.InnerText = "1"
      Else
        attr.InnerText = "0"
      End If
      actNde.Attributes.SetNamedItem(attr)
    End If
  End Sub

  Public Function CloseCol() As XmlNode
    actNde = actNde.ParentNode
    lastNde = actNde
    Return actNde
  End Function

  Public Sub AddBrk(ByVal pos As Long, Optional ByVal val As String = "")
    lastNde = xDoc.CreateNode(XmlNodeType.Element, "brk", "")
    AddAttribute(lastNde, val, pos, compareType.xsDefault)
    actNde.AppendChild(lastNde)
    actNde = lastNde
  End Sub

  Public Function CloseBrk() As XmlNode
    actNde = actNde.ParentNode
    lastNde = actNde
    Return actNde
  End Function

  Public Function AddSelect(ByVal attName As String) As XmlNode
    lastNde = xDoc.CreateNode(XmlNodeType.Element, "col", "")
    AddAttribute(lastNde, attName, 0, compareType.xsDefault)
    actNde.AppendChild(lastNde)
    Return lastNde
  End Function

  Public Function AddOrder(ByVal attName As String) As XmlNode
    Return AddSelect(attName)
  End Function

  Public Sub AddVal(ByVal val As String, ByVal pos As Long, Optional ByVal cmp As compareType = compareType.xsDefault)
    ' Consecutive AddVal calls merge: "foo" then "bar" leave one val node with val="foo bar", and
    ' the second call's pos and cmp are ignored. After a Close call, lastNde is the parent, so the
    ' next value starts a new node.
    If IsVal(lastNde) Then
      ConcatVal(val)
      Exit Sub
    End If
    lastNde = xDoc.CreateNode(XmlNodeType.Element, "val", "")
    AddAttribute(lastNde, val, pos, cmp)
    actNde.AppendChild(lastNde)
  End Sub

  Private Sub ConcatVal(ByVal val As String)
    Dim newVal As String = lastNde.Attributes.GetNamedItem("val").InnerText & " " & val
    lastNde.Attributes.GetNamedItem("val").InnerText = newVal
  End Sub

  Public Sub AddOp(ByVal opName As String, ByVal pos As Long)
    lastNde = xDoc.CreateNode(XmlNodeType.Element, "op", "")
    AddAttribute(lastNde, opName, pos, compareType.xsDefault)
    actNde.AppendChild(lastNde)
  End Sub

  Public Sub AddComp(ByVal compName As String, ByVal pos As Long)
    lastNde = xDoc.CreateNode(XmlNodeType.Element, "comp", "")
    AddAttribute(lastNde, compName, pos, compareType.xsDefault)
    actNde.AppendChild(lastNde)
  End Sub

  Public Sub AddFct(ByVal fctName As String, ByVal pos As Long)
    lastNde = xDoc.CreateNode(XmlNodeType.Element, "fct", "")
    AddAttribute(lastNde, fctName, pos, compareType.xsDefault)
    actNde.AppendChild(lastNde)
    actNde = lastNde
  End Sub

  Public Function CloseFct() As XmlNode
    actNde = actNde.ParentNode
    lastNde = actNde
    Return actNde
  End Function

  Private Sub AddAttribute(ByVal nde As XmlNode, ByVal val As String, ByVal pos As Long, Optional ByVal cmp As compareType = compareType.xsDefault)
    idx += 1
    Dim attr As XmlAttribute = CType(xDoc.CreateNode(XmlNodeType.Attribute, "val", ""), XmlAttribute)
    attr.Value = val
    nde.Attributes.SetNamedItem(attr)
    attr = CType(xDoc.CreateNode(XmlNodeType.Attribute, "idx", ""), XmlAttribute)
    attr.Value = idx.ToString()
    nde.Attributes.SetNamedItem(attr)
    attr = CType(xDoc.CreateNode(XmlNodeType.Attribute, "pos", ""), XmlAttribute)
    attr.Value = pos.ToString()
    nde.Attributes.SetNamedItem(attr)
    attr = CType(xDoc.CreateNode(XmlNodeType.Attribute, "cmp", ""), XmlAttribute)
    attr.Value = CInt(cmp).ToString()
    nde.Attributes.SetNamedItem(attr)
  End Sub

  Public Sub MoveFirst()
    ' Starts at the first child of rootNde. After CreateRootEntry that is the entry element, but
    ' after SetSource it is the document's top element, so the two walk different levels.
    actNde = rootNde.FirstChild
    ChkEof()
  End Sub

  Public Sub MoveNext()
    ' Calling this once EOF is True throws, since actNde is Nothing. MoveChild and MoveParent do
    ' not update EOF.
    actNde = actNde.NextSibling
    ChkEof()
  End Sub

  Public Sub MoveChild()
    actNde = actNde.FirstChild
  End Sub

  Public Sub MoveParent()
    actNde = actNde.ParentNode
  End Sub

  Public Function GetTyp() As String
    Return actNde.Name
  End Function

  Public Function GetPos() As String
    Return actNde.Attributes.GetNamedItem("pos").InnerText
  End Function

  Public Function GetVal() As String
    Return actNde.Attributes.GetNamedItem("val").InnerText
  End Function

  Public Function GetCmp() As compareType
    Return CType(Integer.Parse(actNde.Attributes.GetNamedItem("cmp").InnerText), compareType)
  End Function

  ''' <summary>
  ''' id is not among the attributes AddAttribute writes, so this needs a node loaded through
  ''' SetSource that carries one; otherwise GetNamedItem returns Nothing.
  ''' </summary>
  Public Function GetId() As String
    Return actNde.Attributes.GetNamedItem("id").InnerText
  End Function

  Public Function IsVal(ByVal nde As XmlNode) As Boolean
    If nde.Name = "val" Then
      Return True
    Else
      Return False
    End If
  End Function

  Public Function IsOp() As Boolean
    ' Compares element names, so nodes from AddOp, which are named op, never match.
    If actNde.Name = "or" Or actNde.Name = "and" Or actNde.Name = "not" Or actNde.Name = "," Then
      Return True
    Else
      Return False
    End If
  End Function

  Public Function GetSource() As String
    Return xDoc.InnerXml
  End Function

  Public Function GetFirstFieldXml() As String
    ' After CreateRootEntry("Cnd"), returns the markup inside Cnd without the search and Cnd
    ' wrappers.
    Return xDoc.FirstChild.FirstChild.InnerXml
  End Function

  Public Sub SetSource(ByVal xmlSrc As String)
    xDoc.XmlResolver = Nothing
    xDoc.LoadXml(xmlSrc)
    ' rootNde becomes the loaded document's first node, and the cursor is placed on it with EOF
    ' left unchanged.
    rootNde = xDoc.FirstChild
    actNde = rootNde
  End Sub

  Public Sub SaveToFile(ByVal fName As String)
    xDoc.Save(fName)
  End Sub

  Public Sub Clear()
    ' RemoveChild needs rootNde to be a direct child of xDoc, as it is after SetSource. The
    ' replacement is an empty cnd element that becomes the new root.
    xDoc.RemoveChild(rootNde)
    rootNde = xDoc.CreateNode(XmlNodeType.Element, "cnd", "")
    xDoc.AppendChild(rootNde)
    actNde = rootNde
    lastNde = actNde
  End Sub

  Private Sub ChkEof()
    If actNde Is Nothing Then
      EOF = True
      Exit Sub
    End If
    EOF = False
  End Sub

  Public Function SetTable(ByVal tblName As String) As XmlNode
    actNde = rootNde.FirstChild
    ' Searches rootNde's children by name, ignoring case. On a match, the cursor moves to that
    ' element's first child and EOF shows whether it has one. With no match, actNde ends as
    ' Nothing, Nothing is returned, and EOF keeps its old value.
    Do While actNde IsNot Nothing
      If LCase(actNde.Name) = LCase(tblName) Then
        actNde = actNde.FirstChild
        lastNde = actNde
        ChkEof()
        Return actNde
      End If
      actNde = actNde.NextSibling
    Loop
    Return Nothing
  End Function

End Class
