' Builds the XML request strings that Status.Model sends to delete or edit a status. Each request
' holds an info table with the action number and a DocCmtStatus table with the status fields. The
' Parser class here has no members.
Imports System.Drawing

Namespace Evaluation.Status.XML
    Public Class Creator

        Public Shared Function Delete(ByVal statId As Int64) As String
            Dim xmlManager As New Common.Data.XML.Manager
            xmlManager.AddTable("info")
            xmlManager.AddNew()
            xmlManager.ValNum("action") = 4
            xmlManager.AddTable("DocCmtStatus")
            xmlManager.AddNew()
            xmlManager.ValNum("statId") = statId
            Return xmlManager.Source
        End Function
        Public Shared Function Edit(ByVal id As Int64, ByVal name As String, ByVal value As Int64, ByVal icon As Bitmap) As String
            Dim xmlManager As New Common.Data.XML.Manager
            xmlManager.AddTable("info")
            xmlManager.AddNew()
            xmlManager.ValNum("action") = 3
            xmlManager.AddTable("DocCmtStatus")
            xmlManager.AddNew()
            xmlManager.ValNum("statId") = id
            xmlManager.ValNum("val") = value
            xmlManager.ValStr("txt") = name
            ' The ico field is written only when an icon is given. The bitmap is saved as PNG and
            ' then Base64-encoded so that it fits in a string value.
            If icon IsNot Nothing Then
                Using oMemoryStream As New System.IO.MemoryStream()
                    icon.Save(oMemoryStream, System.Drawing.Imaging.ImageFormat.Png)
                    xmlManager.ValStr("ico") = System.Convert.ToBase64String(oMemoryStream.ToArray())
                End Using
            End If
            Return xmlManager.Source
        End Function
    End Class

    Public Class Parser

    End Class
End Namespace
