' Builds the request strings that DocCmtOld sends to the InDocComment server object. Each request
' is one row in an info table: an action number, then that request's parameters as numeric or
' string fields.
Imports System.Drawing

Namespace Evaluation.XMLOld
    Public Class Creator
        Public Shared Function CreateGetStatusListXML() As String
            Dim xmlMan As New Common.Data.XML.Manager
            xmlMan.AddTable("info")
            xmlMan.AddNew()
            xmlMan.ValNum("action") = 5
            Return xmlMan.Source
        End Function
        Public Shared Function CreateGetCommentsXML(ByVal memId As Int64) As String
            Dim xmlMan As New Common.Data.XML.Manager
            xmlMan.AddTable("info")
            xmlMan.AddNew()
            xmlMan.ValNum("action") = 9
            ' Field names differ in case between requests, such as memid here and memId in
            ' CreateAddCommentXML, so they must be kept exactly as written.
            xmlMan.ValNum("memid") = memId
            Return xmlMan.Source
        End Function
        Public Shared Function CreateAddCommentXML(ByVal docId As Int64, ByVal memId As Int64, ByVal statId As Int64, ByVal cmt As String) As String
            Dim xmlMan As New Common.Data.XML.Manager
            xmlMan.AddTable("info")
            xmlMan.AddNew()
            xmlMan.ValNum("action") = 6
            xmlMan.ValNum("docId") = docId
            xmlMan.ValNum("memId") = memId
            xmlMan.ValNum("statid") = statId
            xmlMan.ValStr("cmttext") = cmt
            Return xmlMan.Source
        End Function
        Public Shared Function CreateAddStatusXML(ByVal name As String, ByVal value As Int64, ByVal icon As Bitmap) As String
            Dim xmlMan As New Common.Data.XML.Manager
            xmlMan.AddTable("info")
            xmlMan.AddNew()
            xmlMan.ValNum("action") = 2
            xmlMan.ValStr("stattxt") = name
            xmlMan.ValNum("statval") = value
            ' With no icon the staticon field is left out entirely. With an icon, the image is
            ' saved as PNG and sent Base64-encoded.
            If icon IsNot Nothing Then
                Using oMemoryStream As New System.IO.MemoryStream()
                    icon.Save(oMemoryStream, System.Drawing.Imaging.ImageFormat.Png)
                    Dim imgString As String = System.Convert.ToBase64String(oMemoryStream.ToArray())
                    xmlMan.ValStr("staticon") = imgString
                End Using
            End If
            Return xmlMan.Source
        End Function
    End Class
End Namespace
