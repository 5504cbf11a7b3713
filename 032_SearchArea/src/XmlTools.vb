' Reads and writes XML attributes, and falls back to a default only when an attribute is missing.
' Booleans are written as "1" or "0" by BoolToString and read back by ParseBool, which also
' accepts true/false and y/n prefixes.
Imports System.Xml

''' <summary>
''' Hilfsfunktionen für XML Attribute.
''' </summary>
Friend Class XmlTools

    Public Shared Function GetAttributeValueBool(ByVal xnode As XmlNode, ByVal attributeName As String, Optional ByVal defaultValue As Boolean = False) As Boolean
        Dim attr As XmlAttribute = xnode.Attributes(attributeName)
        If attr Is Nothing Then
            Return defaultValue
        End If
        Return ParseBool(attr.Value)
    End Function

    Public Shared Function GetAttributeValueNum(ByVal xnode As XmlNode, ByVal attributeName As String, Optional ByVal defaultValue As Integer = 0) As Integer
        Dim attr As XmlAttribute = xnode.Attributes(attributeName)
        If attr Is Nothing Then
            Return defaultValue
        End If
        ' A present but empty or non-numeric value throws from Integer.Parse; the default only
        ' covers a missing attribute.
        Return Integer.Parse(attr.Value)
    End Function

    Public Shared Sub SetAttributeValueBool(ByVal xNode As XmlNode, ByVal attributeName As String, ByVal value As Boolean)
        Dim attr As XmlAttribute = xNode.Attributes(attributeName)
        If attr Is Nothing Then
            ' A missing attribute is created through the owner document, so the node must belong
            ' to a document; an existing attribute only has its value changed.
            attr = xNode.OwnerDocument.CreateAttribute(attributeName)
            xNode.Attributes.Append(attr)
        End If
        attr.Value = BoolToString(value)
    End Sub

    Public Shared Function GetAttributeValue(ByVal xnode As XmlNode, ByVal attributeName As String, Optional ByVal defaultValue As String = "") As String
        Dim attr As XmlAttribute = xnode.Attributes(attributeName)
        If attr Is Nothing Then
            Return defaultValue
        End If
        Return attr.Value
    End Function

    Public Shared Sub SetAttributeValue(ByVal xNode As XmlNode, ByVal attributeName As String, ByVal value As String)
        Dim attr As XmlAttribute = xNode.Attributes(attributeName)
        If attr Is Nothing Then
            attr = xNode.OwnerDocument.CreateAttribute(attributeName)
            xNode.Attributes.Append(attr)
        End If
        attr.Value = value
    End Sub

    Public Shared Function ParseBool(ByVal boolstr As String) As Boolean
        ' Checked in order: "1", "true" in any case, or a lower-case "y" prefix. "yes" gives True,
        ' but "Yes" falls through both tests and throws, as does an empty string.
        If boolstr.Equals("1") OrElse boolstr.ToLower.Equals("true") OrElse boolstr.StartsWith("y") Then
            Return True
        End If
        If boolstr.Equals("0") OrElse boolstr.ToLower.Equals("false") OrElse boolstr.StartsWith("n") Then
            Return False
        End If
        Throw New FormatException("Invalid boolean format " & boolstr)
    End Function

    Public Shared Function BoolToString(ByVal bool As Boolean) As String
        If bool Then
            Return "1"
        End If
        Return "0"
    End Function
End Class
