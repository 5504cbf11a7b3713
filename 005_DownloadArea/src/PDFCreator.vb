Imports System.IO
Imports DownloadArea.DownLoadCommon
Imports PatDownload
Imports VelneZa
Imports System.ServiceModel
Imports System.ServiceModel.Channels


''' <summary>
''' Builds a PDF for one document by writing its page images to temporary TIFF files, passing them
''' to the converter with per-page section types, and deleting the files afterwards.
''' </summary>
Public Class PDFCreator

    ''' <summary>
    ''' Supplies the converter with bookmark text taken from the document's page sections.
    ''' </summary>
    Private Class TiffToPdf
        Inherits Tiff2Pdf

        Sub New(inDoc As Document)
            MyBase.New()
            mDoc = inDoc
            ' The section list is fetched once here and reused by every later GetBookmarkText
            ' call.
            mPgSectList = mDoc.ImageInfo.Sections.GetSections(CType(0, PageType))
        End Sub

        ''' <summary>
        ''' init of mDoc and mPgSectList must have been done
        ''' (mDoc = doc, mPgSectList = mDoc.ImageInfo.Sections.GetSections(CType(0, PageType)))
        ''' before first call of GetBookmarkText(pos) 
        ''' </summary>
        Public Overrides Function GetBookmarkText(pos As Integer) As String
            Dim ret As String = ""

            ' Every section that starts on the page adds its label, so the labels join in list
            ' order; for example, a Claims and a Description section both starting at page 5 give
            ' "Claims/Description/" before trimming.
            For Each PageSect As PageSection In mPgSectList
                If PageSect.Start = pos Then
                    If PageSect.Type = PageType.Bib Then
                        ret += "Bibliographic Data/"
                    End If
                    If PageSect.Type = PageType.Report Then
                        ret += "Search Report/"
                    End If
                    If PageSect.Type = PageType.Abst Then
                        ret += "Abstract/"
                    End If
                    If PageSect.Type = PageType.Claims Then
                        ret += "Claims/"
                    End If
                    If PageSect.Type = PageType.Desc Then
                        ret += "Description/"
                    End If
                    If PageSect.Type = PageType.Figure Then
                        ret += "Figures/"
                    End If
                End If
            Next
            ' The trim drops the trailing separator; a page where no section starts yields an
            ' empty string.
            Return ret.Trim("/"c)
        End Function

        Private mDoc As Document = Nothing
        Private mPgSectList() As PageSection = {}

    End Class


    Shared Sub CreatePdf(docId As Integer, doc As Document, ByVal filePath As String)

        ' Stays Nothing when the section lookup fails or returns no result, and the PDF is still
        ' created, because that exception is swallowed.
        Dim pageTypeCounts() As Integer = Nothing
        Try
            GetFileInfo(docId, doc.CC, doc.DocNo, doc.KD, pageTypeCounts)
        Catch ex As Exception
        End Try
        Dim tiff2pdf As New TiffToPdf(doc)
        Dim tiffFiles As New List(Of String)

        ' CreateTiffs adds each path to tiffFiles as soon as the file is written, so the Finally
        ' block also removes files from a partly finished run.
        Try
            CreateTiffs(docId, doc, tiffFiles)
            tiff2pdf.G4TifToPdf(filePath, tiffFiles.ToArray, pageTypeCounts)
        Catch ex As Exception
            ' The failure still reaches the caller, after the Finally block has deleted the
            ' temporary files.
            Throw ex

        Finally
            DeleteTiffs(tiffFiles)

        End Try
    End Sub

    ''' <summary>
    ''' Fills SectionsArr with one entry per page, holding the PageType of any section that starts
    ''' on that page and 0 otherwise; it returns False, leaving the array unchanged, only when the
    ''' server returns no result.
    ''' </summary>
    Shared Function GetFileInfo(docId As Integer, cc As String, docNo As String, kd As String, _
                                ByRef SectionsArr() As Integer) As Boolean

        Dim sectionsResult As VelneZa.PatDownload.BookMarkInfoResult = _
            SimpleInterface.GetImageServer().GetBookMarkInfo(cc, docNo, kd)

        Dim cnt As Integer
        Dim rep As Integer
        Dim bib As Integer
        Dim abst As Integer
        Dim clm As Integer
        Dim dsc As Integer
        Dim fig As Integer

        If Not sectionsResult Is Nothing Then

            Dim bmi = sectionsResult.BookMarkInfo

            ' The counts and start pages come from the result's extension data, read by
            ' reflection, not from typed properties; any value not found stays 0.
            GetExtensionDataMemberValue(sectionsResult, cnt, rep, bib, abst, clm, dsc, fig)
            ' With a count of 0, ReDim to -1 gives an empty array and the loop does nothing.
            ReDim SectionsArr(cnt - 1)
            For i As Integer = 0 To cnt - 1
                ' Page numbers are 1-based and array indices 0-based. Example: count 5, bib 1,
                ' claims 3, desc 4 gives {Bib, 0, Claims, Desc, 0}. A start of 0 never matches,
                ' and when two sections share a start page only the first matching Case is used.
                Select Case i + 1
                    Case bib
                        SectionsArr(i) = PageType.Bib
                    Case abst
                        SectionsArr(i) = PageType.Abst
                    Case clm
                        SectionsArr(i) = PageType.Claims
                    Case dsc
                        SectionsArr(i) = PageType.Desc
                    Case fig
                        SectionsArr(i) = PageType.Figure
                    Case rep
                        SectionsArr(i) = PageType.Report
                End Select
            Next i
        End If

        Return Not sectionsResult Is Nothing
    End Function

    ''' <summary>
    ''' Pulls the Out* integers from data the service sent but the proxy type does not declare,
    ''' which WCF keeps in the object's ExtensionData.
    ''' </summary>
    Private Shared Sub GetExtensionDataMemberValue(extensibleObject As System.Runtime.Serialization.IExtensibleDataObject, ByRef cnt As Integer, _
                                                   ByRef rep As Integer, ByRef bib As Integer, ByRef abst As Integer, ByRef clm As Integer, ByRef dsc As Integer, ByRef fig As Integer)
        ' The member list is a non-public property of ExtensionDataObject, so it can only be read
        ' by reflection.
        Dim members As IList = DirectCast(GetType(System.Runtime.Serialization.ExtensionDataObject).GetProperty("Members", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).GetValue(extensibleObject.ExtensionData, Nothing), IList)
        For Each member As Object In members
            Dim memberNameProperty As System.Reflection.PropertyInfo = member.GetType.GetProperty("Name")
            Dim memberValue As Object = member.GetType.GetProperty("Value").GetValue(member, Nothing)
            ' Each outer member's value is itself a node with its own non-public member list; the
            ' named integers sit one level down.
            Dim memberData As IList = DirectCast(memberValue.GetType.GetProperty("Members", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).GetValue(memberValue, Nothing), IList)
            For Each singleMember As Object In memberData
                Dim singleMemberNameProperty As System.Reflection.PropertyInfo = singleMember.GetType.GetProperty("Name")
                Dim singleMemberName As String = memberNameProperty.GetValue(singleMember, Nothing)
                Dim singleMemberData As Object = singleMember.GetType.GetProperty("Value", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public).GetValue(singleMember, Nothing)
                ' The integer sits two Value properties deep: the member's value node, then that
                ' node's own Value.
                Dim singleMemberDataValue As Integer = singleMemberData.GetType.GetProperty("Value", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public).GetValue(singleMemberData, Nothing)

                ' Names not listed here are ignored. If a name occurs more than once, the last
                ' value wins.
                If singleMemberName = "OutCount" Then
                    cnt = singleMemberDataValue
                ElseIf singleMemberName = "OutReport" Then
                    rep = singleMemberDataValue
                ElseIf singleMemberName = "OutBib" Then
                    bib = singleMemberDataValue
                ElseIf singleMemberName = "OutAbst" Then
                    abst = singleMemberDataValue
                ElseIf singleMemberName = "OutClaims" Then
                    clm = singleMemberDataValue
                ElseIf singleMemberName = "OutDesc" Then
                    dsc = singleMemberDataValue
                ElseIf singleMemberName = "OutFigure" Then
                    fig = singleMemberDataValue
                End If
            Next

         Next
    End Sub

    ''' <summary>
    ''' Does the same page-to-section mapping as GetFileInfo, but asks the second image service over
    ''' a WCF channel.
    ''' </summary>
    Shared Sub GetFileInfo_FromImageServer2(cc As String, docNo As String, kd As String, _
                                            ByRef SectionsArr() As Integer)

        Dim client As IPatDownload = Nothing
        Try
            Dim Service2URI As String = SimpleInterface.ImageServer2_RemoteAddress

            client = ChannelFactory(Of IPatDownload).CreateChannel(GetHTTPBinding(), New EndpointAddress(Service2URI))

            Dim iPatID As Integer = client.CreatePatent(cc, docNo, kd)

            Dim xmlString As String = ""
            ' The -1 defaults can never equal a 1-based page number, so a section the service does
            ' not report never marks a page.
            Dim isInfo As Integer = -1
            Dim rep As Integer = -1
            Dim bib As Integer = -1
            Dim abst As Integer = -1
            Dim clm As Integer = -1
            Dim dsc As Integer = -1
            Dim fig As Integer = -1

            client.GetImageInfo(iPatID, isInfo, rep, bib, abst, clm, dsc, fig, xmlString)

            ReDim SectionsArr(isInfo - 1)
            For i As Integer = 0 To isInfo - 1
                Select Case i + 1
                    Case bib
                        SectionsArr(i) = PageType.Bib
                    Case abst
                        SectionsArr(i) = PageType.Abst
                    Case clm
                        SectionsArr(i) = PageType.Claims
                    Case dsc
                        SectionsArr(i) = PageType.Desc
                    Case fig
                        SectionsArr(i) = PageType.Figure
                    Case rep
                        SectionsArr(i) = PageType.Report
                End Select
            Next

        Catch ex As Exception
            ' Every failure, including connection errors, comes out as a plain Exception that
            ' keeps only the original message.
            Throw New Exception("Error getting document information: " & ex.Message)
        Finally
            ' Runs whether or not the call worked, so the channel is never left open.
            CloseChannel(client)
        End Try
    End Sub

    Private Shared Function GetHTTPBinding() As System.ServiceModel.WSHttpBinding
        Dim binding As New System.ServiceModel.WSHttpBinding
        With binding
            .TransactionFlow = False
            .Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.Windows
            .Security.Mode = SecurityMode.None
            ' The limits are set to the maximum so that large image payloads are not rejected by
            ' message-size or reader quotas.
            .ReaderQuotas.MaxStringContentLength = Int32.MaxValue
            .ReaderQuotas.MaxArrayLength = Int32.MaxValue
            .MaxReceivedMessageSize = Int32.MaxValue
            ' Opening and receiving never time out; only sending is limited, by the user's TimeOut
            ' setting in minutes (a setting of 5 gives 5 minutes).
            .OpenTimeout = TimeSpan.MaxValue
            .ReceiveTimeout = TimeSpan.MaxValue
            .SendTimeout = TimeSpan.FromMinutes(INavOptions.InavUserIni.Instance.TimeOut)
        End With
        Return binding
    End Function

    Private Shared Sub CloseChannel(client As IPatDownload)
        Dim channel As ICommunicationObject = TryCast(client, ICommunicationObject)
        ' The client is Nothing when channel creation failed, and then there is nothing to close.
        If channel Is Nothing Then Return
        Try
            ' Close throws on a faulted channel, so a faulted channel is aborted instead.
            If channel.State = CommunicationState.Faulted Then
                channel.Abort()
            Else
                channel.Close()
            End If
        Catch
            ' If a graceful Close fails, Abort still releases the channel.
            channel.Abort()
        End Try
    End Sub


    ''' <summary>
    ''' Writes one TIFF file per page into the temporary image directory and appends each path to l.
    ''' It uses the first image server's pages when there are any, and otherwise falls back to the
    ''' second service.
    ''' </summary>
    Private Shared Sub CreateTiffs(docId As Integer, doc As Document, ByRef l As List(Of String))
        Dim tmpDir As New INavOptions.TempDirectory
        Dim imageDir As String = tmpDir.ImageDirectory

        If Not Directory.Exists(imageDir) Then
            Directory.CreateDirectory(imageDir)
        End If

        Dim fi = SimpleInterface.GetImageServer.GetAllPages(docId)
        If fi IsNot Nothing AndAlso fi.Pages IsNot Nothing Then
            For Each imagePage In fi.Pages
                ' The file name is country code, number and kind code plus the page number, so
                ' exporting the same document again overwrites its earlier files.
                Dim fName = imageDir & "\" & doc.CC & doc.DocNo & doc.KD & "_" & imagePage.PageNo.ToString & ".tif"
                File.WriteAllBytes(fName, imagePage.ImageData)
                l.Add(fName)
            Next
        Else
            ' This fallback runs only when the first server returned no page list.
            Dim client As IPatDownload = Nothing
            Try
                Dim Service2URI As String = SimpleInterface.ImageServer2_RemoteAddress
                client = ChannelFactory(Of IPatDownload).CreateChannel(GetHTTPBinding(), New EndpointAddress(Service2URI))

                Dim iPatID As Integer = client.CreatePatent(doc.CC, doc.DocNo, doc.KD)
                Dim xmlString As String = ""
                Dim isInfo As Integer = -1
                Dim rep As Integer = -1
                Dim bib As Integer = -1
                Dim abst As Integer = -1
                Dim clm As Integer = -1
                Dim dsc As Integer = -1
                Dim fig As Integer = -1
                client.GetImageInfo(iPatID, isInfo, rep, bib, abst, clm, dsc, fig, xmlString)

                Dim startPage As Integer = 1
                ' Requests pages 1 to the page count that GetImageInfo reported.
                Dim endPage As Integer = isInfo

                ' Starts as an empty jagged array, which the service call fills through ByRef.
                Dim tmpArray(-1)() As Byte
                client.GetImagePages(iPatID, startPage, endPage, tmpArray)
                If tmpArray.Length > 0 Then
                    For i As Integer = 0 To tmpArray.Length - 1
                        ' Here the suffix is the zero-based array index, not a page number as in
                        ' the branch above.
                        Dim fName = imageDir & "\" & doc.CC & doc.DocNo & doc.KD & "_" & i.ToString & ".tif"
                        File.WriteAllBytes(fName, tmpArray(i))
                        l.Add(fName)
                    Next
                Else
                    ' An empty page set is turned into the same "not available" error as any other
                    ' failure in this block.
                    Throw New Exception
                End If
            Catch
                ' Any failure in the fallback, whatever its cause, ends up as this one message
                ' naming the document.
                Throw New Exception(String.Format("Document data not available: {0} {1} {2}", _
                    doc.CC, doc.DocNo, doc.KD))
            Finally
                CloseChannel(client)
            End Try
        End If
    End Sub

    Private Shared Sub DeleteTiffs(ByRef l As List(Of String))
        For Each f In l
            ' Each delete is attempted separately, so one file that cannot be removed does not
            ' stop the rest.
            Try
                File.Delete(f)
            Catch eX As Exception
                'do nothing
            End Try
        Next
    End Sub

End Class
