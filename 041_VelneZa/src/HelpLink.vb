''' <summary>
''' Opens the help page for a help name. The name, suffixed with the upper-cased selected language
''' code, is sent with the client version as an info row to the server's HelpLinks process, and the
''' url from the first helplinks row of the reply is opened with Process.Start. A failed call, an
''' empty url, or one that is not an absolute http or https address throws "No help available"
''' instead.
''' </summary>
Public Class HelpLink
    Public Shared Sub OpenHelp(ByVal helpLink As String)
        Dim reply As String = GetHelpLinkXML(helpLink & LngSelect.LocalisationDb.SelectedLng.ToUpper)
        Dim retValStr As String = Nothing
        Dim retValNum As Int64 = Nothing
        Dim returnstr As String = Nothing
        If SimpleInterface.ExecuteProcess(ServerObject.Type.HelpLinks, reply, retValStr, retValNum, False, False) = True Then
            returnstr = GetHelpUrl(retValStr)
        End If
        Dim helpUri As Uri = Nothing
        If String.IsNullOrEmpty(returnstr) = True OrElse IsWebUrl(returnstr, helpUri) = False Then 'check if returnstr holds a web address
            Dim ex As New Exception("No help available")
            Throw ex
        End If
        System.Diagnostics.Process.Start(returnstr, "")
    End Sub

    Private Shared Function IsWebUrl(ByVal url As String, ByRef result As Uri) As Boolean
        If Uri.TryCreate(url, UriKind.Absolute, result) = False Then Return False
        Return result.Scheme = Uri.UriSchemeHttp OrElse result.Scheme = Uri.UriSchemeHttps
    End Function

    Private Shared Function GetHelpUrl(ByVal retXml As String) As String
        Dim man As New Common.Data.XML.Manager(retXml)
        If man.SetTable("helplinks") And man.Next Then
            Return man.get_ValStr("url")
        End If
        Return Nothing
    End Function

    Private Shared Function GetHelpLinkXML(ByVal helpLink As String) As String

        Dim man As New Common.Data.XML.Manager
        man.AddTable("info")
        man.AddNew()
        man.set_ValStr("helpname", helpLink)
        man.set_ValStr("version", ClientVersion.Version)
        Return man.Source
    End Function
End Class
