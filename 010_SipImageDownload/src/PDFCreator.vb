' Builds a bookmarked PDF from a document's page images. Each page that downloads is written as a
' TIFF into a temp directory. The file list and a per-page array of section types go to the
' Tiff2Pdf-derived converter, and the files are then deleted. The nested TiffToPdf caches the
' document's sections once, so each bookmark lookup only scans that array.
Imports System.IO
Imports SipImageDownload.DownLoadCommon
Imports INavOptions

Public Class PDFCreator

    Private Class TiffToPdf
        Inherits DownLoadCommon.Tiff2Pdf

        Private mDoc As Document = Nothing
        Private mPgSectList() As PageSection = Nothing

        Public Sub New(ByVal inDoc As Document)
            ReDim mPgSectList(-1)
            mDoc = inDoc
            mPgSectList = mDoc.ImageInfo.Sections.GetSections(PageType.None)
        End Sub

        Public Overrides Function GetBookmarkText(ByVal pos As Integer) As String
            Dim result As String = ""
            For Each ps As PageSection In mPgSectList
                ' Several sections starting on one page are joined in list order. For example, Bib
                ' and Abst at page 1 give "Bibliographic Data/Abstract" once the trailing slash is
                ' trimmed; a page where no section starts gives an empty string.
                If ps.Start = pos Then
                    If ps.Type = PageType.Bib Then result &= "Bibliographic Data/"
                    If ps.Type = PageType.Report Then result &= "Search Report/"
                    If ps.Type = PageType.Abst Then result &= "Abstract/"
                    If ps.Type = PageType.Claims Then result &= "Claims/"
                    If ps.Type = PageType.Desc Then result &= "Description/"
                    If ps.Type = PageType.Figure Then result &= "Figures/"
                End If
            Next
            Return result.Trim("/"c)
        End Function
    End Class

    Public Shared Sub CreatePdf(ByVal doc As Document, ByVal filePath As String)
        Dim pdf As New TiffToPdf(doc)
        Dim l As New List(Of String)
        CreateTiffs(doc, l)
        ' If G4TifToPdf throws, DeleteTiffs is never reached and the temp files remain.
        ' Bookmarks: per page the type of the section that starts there, else 0.
        Dim sections(l.Count - 1) As Integer
        For Each ps As PageSection In doc.ImageInfo.Sections.GetSections(PageType.None)
            ' Start is 1-based, so a section at page 3 sets sections(2); starts beyond the number
            ' of written files are ignored.
            If ps.Start <= l.Count Then sections(ps.Start - 1) = ps.Type
        Next
        pdf.G4TifToPdf(filePath, l.ToArray, sections)
        DeleteTiffs(l)
    End Sub
    Private Shared Sub CreateTiffs(ByVal doc As Document, ByRef l As List(Of String))
        Try
            Dim tempDir As New TempDirectory()
            Dim p As String = tempDir.ImageDirectory
            If Directory.Exists(p) = False Then Directory.CreateDirectory(p)
            For i As Integer = 1 To doc.ImageInfo.Count
                Dim b As Byte()
                ReDim b(-1)
                ' Pages whose download fails are skipped. Example name: "EP", "1234567", "A1",
                ' page 2 gives EP1234567A1_2.tif.
                If doc.DownloadPage(i, b) Then
                    Dim f As String = p & "\" & doc.CC & doc.DocNo & doc.KD & "_" & i.ToString & ".tif"
                    File.WriteAllBytes(f, b)
                    l.Add(f)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    Private Shared Sub DeleteTiffs(ByRef l As List(Of String))
        Try
            For Each f As String In l
                File.Delete(f)
            Next
        Catch ex As Exception
        End Try
    End Sub

End Class
