' Turns text with inline link tags into RTF plus a list of the links found. GetRTF pairs each tag
' found by FindTag with the next tag as one element, such as <x index="5">Bob</x>. ParseLink reads
' that element as XML for its name, index, color, url and urlkey. Text between links becomes plain
' runs and link names become bold colored runs, all at fontSize.
#Region "Imports"

Imports System.Drawing
Imports System.Xml
Imports Common.Diagnostics

#End Region

Namespace Controls
''' <summary>
''' Parser for formated texts used in SipTextDocument-Control
''' </summary>
''' <remarks></remarks>
Public Class SipLinkParser

    Public Shared Function GetRTF(ByVal inText As String, ByVal fontSize As Integer, ByRef linkList() As Link) As String
        Dim links As New List(Of Link)


        Dim rtf As New Data.RTF.Document
        Dim parsePos As Integer = 0
        Dim rtfEnd As Integer = 0

        Dim tagStart As Integer = -1

        ' Example: for Hi <x index="5">Bob</x>!, tagStart is 3, parsePos is 15 and linkEnd is 22.
        ' So "Hi " is plain, "Bob" is a bold link with index 5, and "!" is left for the remainder.
        While FindTag(inText, parsePos, tagStart, parsePos)

            Dim linkStart As Integer = -1
            Dim linkEnd As Integer = -1


            ' A tag with no later tag ends the scan and stays in the remainder as plain text.
            If Not FindTag(inText, parsePos, linkStart, linkEnd) Then Exit While

            Dim index As Integer = -1
            Dim baseClr As Color = Color.Blue

            Dim url As String = ""
            Dim linkKey As String = ""

            Dim linkName As String = ParseLink(inText.Substring(tagStart, linkEnd + 1 - tagStart), index, baseClr, url, linkKey)
            ' A link is added even when ParseLink fails; if the XML won't load, the name is empty
            ' and the index stays -1.
            links.Add(New Link(index, linkName, url, linkKey))


            Dim txt As New Data.RTF.Text(inText.Substring(rtfEnd, tagStart - rtfEnd))
            Dim link As New Data.RTF.Text(linkName)

            link.Bold = True


            link.Color = New Data.RTF.Color(baseClr)
            link.FontSize = fontSize

            txt.FontSize = fontSize

            rtf.Elements.Add(txt)
            rtf.Elements.Add(link)


            rtfEnd = linkEnd + 1
            parsePos = rtfEnd

        End While


        If inText.Length > rtfEnd Then
            Dim rest As New Data.RTF.Text(inText.Substring(rtfEnd))
            rest.FontSize = fontSize

            rtf.Elements.Add(rest)
        End If

        linkList = links.ToArray()
        Return rtf.RTF
    End Function


    Private Shared Function FindTag(ByVal inText As String, ByVal start As Integer, ByRef p1 As Integer, ByRef p2 As Integer) As Boolean
        ' True only when a '<' occurs at or after start and a '>' occurs at or after it.
        p1 = inText.IndexOf("<", start)

        If p1 > -1 Then
            p2 = inText.IndexOf(">", p1)
        End If

        Return p1 > -1 And p2 > -1
    End Function
    Private Shared Function ParseLink(ByVal inText As String, ByRef outIndex As Integer, ByRef outClr As Color, ByRef OutUrl As String, ByRef outLinkKey As String) As String
        ' The wrapper makes the fragment a single document, so FirstChild.FirstChild is the link
        ' element.
        Dim xmlText As String = "<xml>" & inText & "</xml>"


        Dim w As String = ""

        Try


            Dim doc As New XmlDocument
            doc.LoadXml(xmlText)

            w = doc.FirstChild.FirstChild.InnerText

            'index attribute
            If doc.FirstChild.FirstChild.Attributes("index") Is Nothing Then
                outIndex = Common.Tools.UniqueKey.CreateKey
            Else
                Dim idxText As String = doc.FirstChild.FirstChild.Attributes("index").Value
                If IsNumeric(idxText) Then
                    outIndex = Convert.ToInt32(idxText)
                Else
                    outIndex = Common.Tools.UniqueKey.CreateKey
                End If
            End If

            'color attribute
            If doc.FirstChild.FirstChild.Attributes("rgb") Is Nothing Then
                outClr = Color.Blue
            Else
                Dim rgbText As String = doc.FirstChild.FirstChild.Attributes("rgb").Value
                ' The value is "r,g,b" in decimal and gives an opaque color; a malformed value
                ' throws into the Catch.
                Dim rgbIns() As String = rgbText.Split(","c)

                outClr = Color.FromArgb(255, Convert.ToInt32(rgbIns(0)), Convert.ToInt32(rgbIns(1)), Convert.ToInt32(rgbIns(2)))

            End If


            'url attribute
            If doc.FirstChild.FirstChild.Attributes("url") Is Nothing Then
                OutUrl = ""
            Else
                OutUrl = doc.FirstChild.FirstChild.Attributes("url").Value
            End If

            'urlkey attribute
            If doc.FirstChild.FirstChild.Attributes("urlkey") Is Nothing Then
                outLinkKey = ""
            Else
                outLinkKey = doc.FirstChild.FirstChild.Attributes("urlkey").Value
            End If

        Catch ex As Exception
            ' Failure yields an empty name; out values set before the failure keep their values.
            ErrorReporting.ReportError(ex)
            w = ""
        End Try

        Return w
    End Function


End Class
End Namespace
