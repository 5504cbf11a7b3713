' Turns text with inline link elements into RTF plus a list of link descriptors. Tags are taken in
' pairs, an opening "<...>" and the next "<...>", and the span between them is parsed as XML for
' the link text and attributes. Plain runs and bold coloured link runs are appended in order to an
' RTF Document, and the descriptors come back through linkList in the same order.
Imports IxsaLix.Data.RTF
Imports IxsaLix.Diagnostics
Imports IxsaLix.Tools
Imports System.Xml


Namespace Controls
Public Class SipLinkParser

    ''' <summary>
    ''' Example: for "Hi &lt;a index="3"&gt;Bob&lt;/a&gt;!", the tags sit at 3..15 and 19..22. That
    ''' yields plain "Hi ", bold blue "Bob" with Link(3, "Bob", "", "") and plain "!". The element
    ''' name is never checked. An opening tag without a following one stops the loop, and the rest
    ''' stays plain text, tag included.
    ''' </summary>
    Public Shared Function GetRTF(ByVal inText As String, ByVal fontSize As Integer, ByRef linkList() As SipFlatTextBox.Link) As String
        Dim tagPos1a, tagPos1b, tagPos2a, tagPos2b, tagPosLast As Integer
        Dim linkEl As String

        Dim tempList As New List(Of SipFlatTextBox.Link)
        Dim doc As New Document
        tagPosLast = 0

        tagPos1a = -1
        tagPos1b = 0
        While (FindTag(inText, tagPos1b, tagPos1a, tagPos1b))
            tagPos2a = -1
            tagPos2b = -1
            If Not FindTag(inText, tagPos1b, tagPos2a, tagPos2b) Then
                Exit While
            End If
            Dim linkIndex As Integer = -1
            Dim rgb As System.Drawing.Color = System.Drawing.Color.Blue
            Dim linkUrl As String = ""
            Dim linkKey As String = ""
            ' The span runs from the first '<' to the second '>'. If parsing fails, ParseLink
            ' returns "", so an empty link run is added.
            linkEl = ParseLink(inText.Substring(tagPos1a, tagPos2b + 1 - tagPos1a), linkIndex, rgb, linkUrl, linkKey)
            tempList.Add(New SipFlatTextBox.Link(linkIndex, linkEl, linkUrl, linkKey))


            ' Plain text between the previous link and this one; it may be empty.
            Dim t As New IxsaLix.Data.RTF.Text(inText.Substring(tagPosLast, tagPos1a - tagPosLast))
            Dim l As New IxsaLix.Data.RTF.Text(linkEl)
            l.Bold = True
            l.Color = New IxsaLix.Data.RTF.Color(rgb)
            l.FontSize = fontSize
            t.FontSize = fontSize
            doc.Elements.Add(t)
            doc.Elements.Add(l)

            tagPosLast = tagPos2b + 1

            tagPos1b = tagPosLast
        End While

        ' Text after the last complete link, if any.
        If inText.Length > tagPosLast Then
            Dim endT As New IxsaLix.Data.RTF.Text(inText.Substring(tagPosLast))
            endT.FontSize = fontSize
            doc.Elements.Add(endT)
        End If


        linkList = tempList.ToArray

        Return doc.RTF

    End Function

    ''' <summary>
    ''' Finds the next '&lt;' from start and the first '&gt;' after it. When no '&lt;' exists, p2 is
    ''' left as the caller set it and False is returned.
    ''' </summary>
    Private Shared Function FindTag(ByVal inText As String, ByVal start As Integer, ByRef p1 As Integer, ByRef p2 As Integer) As Boolean
        p1 = inText.IndexOf("<", start)
        If p1 > -1 Then
            p2 = inText.IndexOf(">", p1)
        End If
        Return p1 > -1 And p2 > -1

    End Function
    ''' <summary>
    ''' Wraps the span in an &lt;xml&gt; root and reads its first child element, whose InnerText
    ''' becomes the link text. A numeric index attribute is used, otherwise UniqueKey.CreateKey
    ''' supplies one. rgb is "r,g,b" in decimal and made opaque, e.g. "255,0,0" is red, and it
    ''' defaults to blue. url and urlkey default to "". With XmlResolver set to Nothing, no external
    ''' resources are resolved.
    ''' </summary>
    Private Shared Function ParseLink(ByVal inText As String, ByRef outIndex As Integer, ByRef outClr As System.Drawing.Color, ByRef outUrl As String, ByRef outLinkKey As String) As String
        Dim xml As String = "<xml>" + inText + "</xml>"
        Dim returnText As String = ""
        Try
            Dim xmlDoc As New XmlDocument
            xmlDoc.XmlResolver = Nothing
            xmlDoc.LoadXml(xml)
            returnText = xmlDoc.FirstChild.FirstChild.InnerText
            If xmlDoc.FirstChild.FirstChild.Attributes("index") Is Nothing Then
                outIndex = UniqueKey.CreateKey
            Else
                Dim idx As String = xmlDoc.FirstChild.FirstChild.Attributes("index").Value
                If IsNumeric(idx) Then
                    outIndex = Convert.ToInt32(idx)
                Else
                    outIndex = UniqueKey.CreateKey
                End If
            End If
            If xmlDoc.FirstChild.FirstChild.Attributes("rgb") Is Nothing Then
                outClr = System.Drawing.Color.Blue
            Else
                Dim rgbEl As String = xmlDoc.FirstChild.FirstChild.Attributes("rgb").Value
                Dim s() As String = rgbEl.Split(","c)
                outClr = System.Drawing.Color.FromArgb(255, Convert.ToInt32(s(0)), Convert.ToInt32(s(1)), Convert.ToInt32(s(2)))
            End If
            If xmlDoc.FirstChild.FirstChild.Attributes("url") Is Nothing Then
                outUrl = ""
            Else
                outUrl = xmlDoc.FirstChild.FirstChild.Attributes("url").Value
            End If
            If xmlDoc.FirstChild.FirstChild.Attributes("urlkey") Is Nothing Then
                outLinkKey = ""
            Else
                outLinkKey = xmlDoc.FirstChild.FirstChild.Attributes("urlkey").Value
            End If

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            returnText = ""
        End Try
        Return returnText

    End Function

End Class
End Namespace
