''' <summary>
''' Exports search-result documents to a file the user picks. DoDownload drives the flow. With a
''' portable license it first collects the selected member ids. ShowDialog then shows
''' CSVDownloadDlg: Yes means the whole result (fetched by server table id) and No means the
''' selection (fetched by those ids). The dialog's options pick either a document-number list
''' written by SaveDocNoList or a CSV written by SaveCSV. The dialog kept in the field is disposed
''' at the end of DoDownload on every path.
''' </summary>
Public Class CSVDownloader
    Dim m_CSVDownloadDlg As CSVDownloadDlg = Nothing
    ''' <summary>
    ''' Stays empty unless a portable license fills it, in which case the dialog reports a selection
    ''' of zero.
    ''' </summary>
    Dim memIds() As Integer = {}
    ''' <summary>
    ''' Set only by ShowDialog; it chooses between fetching the whole result and the selected ids.
    ''' </summary>
    Dim dwnldAll As Boolean = False


    ''' <summary>
    ''' Returns True once the dialog was confirmed and fetching did not throw. A cancelled save
    ''' dialog, or a write error caught inside the save methods, still yields True.
    ''' </summary>
    Public Function DoDownload() As Boolean
        Dim ok As Boolean = False


        Try

            ' Always False here, so DownloadCSV receives True then False for its two field flags,
            ' and the additional-field append below does not run.
            Dim incAddFld As Boolean = False

            If VelneZa.User.Login.ActiveUser.License.IsPortable Then
                'first get num of docs
                memIds = MeGlob.Glob1.FormOverView.GetSelMemIds()
            End If

            ''''''''''''''''''''''
            'get num of docs / incl add Field 
            ''''''''''''''''''''''
            If ShowDialog() Then
                Dim asText As Boolean = m_CSVDownloadDlg.AsText
                Dim useExcelLink As Boolean = m_CSVDownloadDlg.UseExcelLink
                If m_CSVDownloadDlg.OnlyCCDocNoKdList Then
                    Dim strDownloadCSV As String = ""
                    If dwnldAll Then
                        ' serverTabId is converted to Long to address the whole result on the
                        ' server.
                        strDownloadCSV = MeGlob.Glob1.Server.DownloadDocNoLst(CLng(MeGlob.Glob1.Search.serverTabId), asText)
                    Else
                        strDownloadCSV = MeGlob.Glob1.Server.DownloadDocNoLst(memIds, asText)
                    End If

                    SaveDocNoList(strDownloadCSV)

                Else
                    Dim strDownloadCSV As String = ""
                    Dim separator As String = m_CSVDownloadDlg.Separator
                    If dwnldAll Then
                        strDownloadCSV = MeGlob.Glob1.Server.DownloadCSV(CLng(MeGlob.Glob1.Search.serverTabId), Not incAddFld, incAddFld, separator, useExcelLink, GetExcelLinkStr(), False, False)
                    Else
                        strDownloadCSV = MeGlob.Glob1.Server.DownloadCSV(memIds, Not incAddFld, incAddFld, separator, useExcelLink, GetExcelLinkStr(), False, False)
                    End If
                    If incAddFld Then
                        Dim addFld As New VelneZa.InAdditionalField
                        strDownloadCSV = addFld.AppendAddFldToCSV(strDownloadCSV, separator, CLng(VelneZa.User.Login.ActiveUser.Id))
                    End If

                    SaveCSV(strDownloadCSV, separator)
                End If


                ok = True
            End If


        Catch ex As Exception
            ' Any exception from the dialog or the server is shown to the user and leaves ok
            ' False.
            MsgBox(ex.Message)
        End Try
        ' Placed after the Try, so the dialog is disposed after both success and failure. It is
        ' still Nothing if ShowDialog found nothing to download.
        If m_CSVDownloadDlg IsNot Nothing Then
            m_CSVDownloadDlg.Dispose()
            m_CSVDownloadDlg = Nothing
        End If
        Return ok
    End Function

    Private Sub SaveDocNoList(ByVal csvStr As String)
        ' An empty server answer writes nothing and shows no save dialog.
        If csvStr.Length > 0 Then

            Dim sfd As New System.Windows.Forms.SaveFileDialog
            sfd.DefaultExt = ".txt"
            sfd.Filter = "Text (*.txt)|*.txt"
            sfd.FileName = "DocNoList_" & System.DateTime.Now.ToString("yyyyMMdd_HHmmss")

            ' XML tags are stripped first, then entities are converted, so the file holds plain
            ' text.
            csvStr = Common.Data.XML.EntityConverter.RemoveXMLTags(csvStr)
            csvStr = Common.Data.XML.EntityConverter.Convert(csvStr)
            If sfd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Try

                    ' The stored credential is read so the file can begin with a line of encrypted
                    ' user name and password.
                    Dim credStore As New INavOptions.CredentialStore

                    credStore.Open()
                    Dim credential As INavOptions.CredentialStore.Credential = Nothing

                    credStore.GetCredentials(credential)

                    credStore.Close()

                    Dim encryptedusername As String = INavOptions.PasswordEncryption.Encrypt(credential.UserName)
                    INavOptions.PasswordEncryption.Decrypt(encryptedusername)
                    Dim encryptedpassword As String = INavOptions.PasswordEncryption.Encrypt(credential.Password)
                    INavOptions.PasswordEncryption.Decrypt(encryptedpassword)

                    ' With encrypted values A and B this line reads "A";"B" including the quotes.
                    Dim legitimation As String = """" & encryptedusername & """;""" & encryptedpassword & """"

                    ' WriteAllText replaces any existing file; the list is appended after the
                    ' credential line.
                    IO.File.WriteAllText(sfd.FileName, legitimation & Environment.NewLine)
                    IO.File.AppendAllText(sfd.FileName, csvStr)
                    MsgBox("The document numbers have been exported to " & vbCrLf & sfd.FileName, MsgBoxStyle.Information)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try


            End If
        End If
    End Sub


    Private Sub SaveCSV(ByVal csvStr As String, ByVal separator As String)


        If csvStr.Length > 0 Then

            Dim sfd As New System.Windows.Forms.SaveFileDialog
            sfd.DefaultExt = ".csv"
            sfd.Filter = "Comma-Separated-Values (*.csv)|*.csv"
            sfd.FileName = "Download_" & System.DateTime.Now.ToString("yyyyMMdd_HHmmss")

            csvStr = Common.Data.XML.EntityConverter.RemoveXMLTags(csvStr)
            csvStr = Common.Data.XML.EntityConverter.Convert(csvStr)
            ' The server text may begin with an additional-field header cut off by this marker.
            ' For "X§||||§rows" the header is "X" and the body is "rows"; without the marker the
            ' header stays empty.
            Dim headlinSeparator As String = "§||||§"
            Dim idx As Integer = csvStr.IndexOf(headlinSeparator)
            Dim addFldHeader As String = ""
            If idx > -1 Then
                addFldHeader = csvStr.Substring(0, idx)
                csvStr = csvStr.Substring(idx + headlinSeparator.Length)
            End If

            If sfd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Try
                    If addFldHeader.Length > 0 Then
                        ' Adds a trailing separator so the extra header columns join cleanly
                        ' before "Link".
                        addFldHeader = addFldHeader & separator
                    End If
                    ' The headline is written first, then the data rows are appended beneath it.
                    IO.File.WriteAllText(sfd.FileName, GetHeadLine(addFldHeader, separator) & Environment.NewLine)
                    IO.File.AppendAllText(sfd.FileName, csvStr)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try


            End If
        End If
    End Sub

    Private Function GetExcelLinkStr() As String
        ' Passed to the server together with useExcelLink as the text used for link cells.
        Return "HYPERLINK"
    End Function

    Private Function GetHeadLine(ByVal addFldHeader As String, ByVal separator As String) As String
        ' With separator ";" and no extra header the result is nine quoted columns ending in
        ' ;"Link". Five names come from localized resources, and First Publication, Granted and
        ' Prio are fixed English.
        Return """" & LngSelect.My.Resources.strings.DocNo & """" & separator &
         """" & LngSelect.My.Resources.strings.title & """" & separator &
         """" & LngSelect.My.Resources.strings.filingDate & """" & separator &
         """First Publication""" & separator &
         """Granted""" & separator &
         """Prio""" & separator &
         """" & LngSelect.My.Resources.strings.applicant & """" & separator &
         """" & LngSelect.My.Resources.strings.inventor & """" & separator &
         addFldHeader & """Link"""
    End Function

    Private Function ShowDialog() As Boolean
        Dim ok As Boolean = False

        ' Both conditions are evaluated (And does not short-circuit). The user is told there is
        ' nothing to download only when there is no selection and the result count is zero.
        If memIds.Length = 0 And MeGlob.Glob1.Search.resultMaxCount = 0 Then
            MsgBox(LngSelect.My.Resources.strings.nothingToDownload, MsgBoxStyle.Information, System.Windows.Forms.Application.ProductName)
        Else
            ' The dialog receives the total result count and the selection count.
            Me.m_CSVDownloadDlg = New CSVDownloadDlg(MeGlob.Glob1.Search.resultMaxCount, memIds.Length)
            m_CSVDownloadDlg.ShowDialog()
            ' Yes means download all, No means download the selection, and any other result
            ' cancels.
            If m_CSVDownloadDlg.DialogResult = Windows.Forms.DialogResult.Yes Then
                Me.dwnldAll = True
                ok = True
            Else
                If Me.m_CSVDownloadDlg.DialogResult = Windows.Forms.DialogResult.No Then
                    Me.dwnldAll = False
                    ok = True
                Else
                    ok = False
                End If
            End If
        End If

        Return ok
    End Function

End Class
