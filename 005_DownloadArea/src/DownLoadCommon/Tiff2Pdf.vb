' Turns a list of image files into one PDF through the native imagetopdf.dll. G4TifToPdf runs a
' temp-folder cleanup once, tracked by the shared initDone flag. It then calls
' Tiff2PdfWithImageToPdf, which creates the document and adds one page per image with an optional
' section bookmark. Each image is fitted and centred in a 594 by 792 box before the file is
' closed. Derived classes must supply GetBookmarkText.
Imports System.IO

Namespace DownLoadCommon
  Public MustInherit Class Tiff2Pdf

    ''' <summary>
    ''' Codes of the Ap_Set_ group are passed as func_code to ApSetFunction, and those of the
    ''' Ap_Get_ group to ApGetFunction.
    ''' </summary>
    Private Const Ap_Set_MultiPage As Integer = 101
    Private Const Ap_Set_ImagePosAndSize As Integer = 104
    Private Const Ap_Set_Encrypt As Integer = 105
    Private Const Ap_Set_Font As Integer = 106
    Private Const Ap_Set_NewOrClosePage As Integer = 109
    Private Const Ap_Set_BookMark As Integer = 110
    Private Const Ap_Set_ViewerPreferences As Integer = 121
    Private Const Ap_Set_Orientation As Integer = 122
    Private Const Ap_Set_Recompress As Integer = 123
    Private Const Ap_Set_Skewcorrect As Integer = 126
    Private Const Ap_Set_JpegQuality As Integer = 128
    Private Const Ap_Get_ImagePageCount As Integer = 201
    Private Const Ap_Get_ImageSizeW As Integer = 202
    Private Const Ap_Get_ImageSizeH As Integer = 203
    Private Const Ap_Get_ImageDpiX As Integer = 204
    Private Const Ap_Get_ImageDpiY As Integer = 205
    Private Const Ap_Get_PdfPageCount As Integer = 206
    Private Const Ap_Get_PdfCurrentPageSize As Integer = 209
    Private Const Ap_Get_StringWidth As Integer = 250
    Private Const Ap_Get_StringHeight As Integer = 251
    Private Const Ap_Get_Recomporess As Integer = 210
    Private Const Ap_Get_ImageBits As Integer = 211
    Private Const Ap_DT_LEFT As Integer = 0
    Private Const Ap_DT_CENTER As Integer = 1
    Private Const Ap_DT_RIGHT As Integer = 2
    Private Const Ap_DT_WORDBREAK As Integer = 16
    Private Const Ap_DT_CALCRECT As Integer = 1024
    Private Const permission_Print As Integer = 1
    Private Const permission_Copy As Integer = 2
    Private Const permission_Modify As Integer = 4

    ''' <summary>
    ''' Shared across all instances, so the temp-folder cleanup runs once however many converters
    ''' are created.
    ''' </summary>
    Private Shared initDone As Boolean

    Private Declare Function ApCreate Lib "imagetopdf.dll" (ByRef lpFileName As String) As Integer
    Private Declare Function ApOpen Lib "imagetopdf.dll" (ByRef lpFileName As String) As Integer
    Private Declare Sub ApClose Lib "imagetopdf.dll" (ByVal id As Integer)
    Private Declare Function ApAddImage Lib "imagetopdf.dll" (ByVal id As Integer, ByRef lpFileName As String) As Integer
    Private Declare Function ApAddImageData Lib "imagetopdf.dll" (ByVal id As Integer, ByVal MemData() As Byte, ByVal width As Integer, ByVal height As Integer, ByVal color As Integer) As Integer
    Private Declare Function ApAddTextEx Lib "imagetopdf.dll" (ByVal id As Integer, ByVal x As Integer, ByVal y As Integer, ByRef str As String, ByVal color As Integer) As Integer
    Private Declare Function ApAddText Lib "imagetopdf.dll" (ByVal id As Integer, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByRef str As String, ByVal color As Integer, ByVal bkcolor As Integer, ByVal lformat As Integer) As Integer
    Private Declare Function ApAddTxt Lib "imagetopdf.dll" (ByVal id As Integer, ByRef lpFileName As String, ByVal color As Integer, ByVal PageWidth As Integer, ByVal PageHeight As Integer, ByVal AutoNewLine As Integer, ByVal AutoWidthAdjust As Integer, ByVal LeftMargin As Integer, ByVal RightMargin As Integer, ByVal TopMargin As Integer, ByVal BottomMargin As Integer, ByVal TabSize As Integer) As Integer
    Private Declare Function ApAddLine Lib "imagetopdf.dll" (ByVal id As Integer, ByVal sx As Integer, ByVal sy As Integer, ByVal ex As Integer, ByVal ey As Integer, ByVal side_width As Integer, ByVal side_color As Integer) As Integer
    Private Declare Function ApAddRect Lib "imagetopdf.dll" (ByVal id As Integer, ByVal sx As Integer, ByVal sy As Integer, ByVal ex As Integer, ByVal ey As Integer, ByVal side_width As Integer, ByVal side_color As Integer, ByVal flagFill As Integer, ByVal fill_color As Integer) As Integer
    Private Declare Function ApAddInfo Lib "imagetopdf.dll" (ByVal id As Integer, ByRef Title As String, ByRef Subject As String, ByRef Author As String, ByRef Keywords As String, ByRef Creator As String) As Integer
    Private Declare Function ApSetFunction Lib "imagetopdf.dll" (ByVal id As Integer, ByVal func_code As Integer, ByVal Para1 As Integer, ByVal Para2 As Integer, ByRef szPara3 As String, ByRef szPara4 As String) As Integer
    Private Declare Function ApGetFunction Lib "imagetopdf.dll" (ByVal id As Integer, ByVal func_code As Integer, ByVal Para1 As Integer, ByVal Para2 As Integer, ByRef szPara3 As String, ByRef szPara4 As String) As Integer

    Public MustOverride Function GetBookmarkText(ByVal pos As Integer) As String

    Public Sub G4TifToPdf(ByVal pPdf As String, ByVal pImage() As String, ByVal sectionsArr() As Integer)
      If Not initDone Then
        Init()
      End If
      Tiff2PdfWithImageToPdf(pPdf, pImage, sectionsArr)
    End Sub

    Private Sub Init()
      CleanTempDir()
      initDone = True
    End Sub

    Private Sub Tiff2PdfWithImageToPdf(ByVal pPdf As String, ByVal pImage() As String, ByVal sectionsArr() As Integer)
      Dim pdfId, idx, imgWidth, imgHeight As Integer
      ' 0.75 equals 594 / 792, the width-to-height ratio of the target box used below.
      Dim ratioA4 As Single = 0.75
      pdfId = ApCreate(pPdf)
      Dim ratio As Single
      ApAddInfo(pdfId, "Original", "", "", "", "Example Corp")
      ' Pages are added and ApClose is called only for a positive id from ApCreate.
      If pdfId > 0 Then
        ' Pages follow pImage order; an empty array adds no pages before ApClose.
        For idx = 0 To pImage.Length - 1
          ApSetFunction(pdfId, Ap_Set_NewOrClosePage, 2, 2, Nothing, Nothing)
          ' When sectionsArr is given, it needs at least as many entries as pImage. A 0 entry, or
          ' a value matching no PageType case, adds no bookmark.
          If sectionsArr IsNot Nothing AndAlso sectionsArr(idx) <> 0 Then
            Select Case sectionsArr(idx)
              Case PageType.Abst
                ApSetFunction(pdfId, Ap_Set_BookMark, 0, 0, "Abstract", Nothing)
              Case PageType.Bib
                ApSetFunction(pdfId, Ap_Set_BookMark, 0, 0, "Bibliographic Data", Nothing)
              Case PageType.Claims
                ApSetFunction(pdfId, Ap_Set_BookMark, 0, 0, "Claims", Nothing)
              Case PageType.Desc
                ApSetFunction(pdfId, Ap_Set_BookMark, 0, 0, "Description", Nothing)
              Case PageType.Figure
                ApSetFunction(pdfId, Ap_Set_BookMark, 0, 0, "Figures", Nothing)
              Case PageType.Report
                ApSetFunction(pdfId, Ap_Set_BookMark, 0, 0, "Search Report", Nothing)
            End Select
          End If
          ' Width and height are read from the image file before it is added, by passing its path
          ' as szPara3.
          imgWidth = ApGetFunction(pdfId, Ap_Get_ImageSizeW, 0, 0, pImage(idx), Nothing)
          imgHeight = ApGetFunction(pdfId, Ap_Get_ImageSizeH, 0, 0, pImage(idx), Nothing)
          ' Integer / Integer yields a Double here. A zero height gives an infinite ratio (width
          ' 594, height 0), and 0/0 gives NaN, which fails both tests and falls to the full box.
          ratio = CSng(imgWidth / imgHeight)
          ' Wider images fill the width and taller ones the height. A 1700 x 2200 image has a
          ' ratio of about 0.773, so it becomes 594 wide and CInt(594 / 0.773) = 769 high.
          If ratio > ratioA4 Then
            imgWidth = 594
            imgHeight = CInt(imgWidth / ratio)
          ElseIf ratio < ratioA4 Then
            imgHeight = 792
            imgWidth = CInt(imgHeight * ratio)
          Else
            imgWidth = 594
            imgHeight = 792
          End If
          ' The offsets centre the image: for the 594 x 769 case they are 0 and CInt(23 / 2) = 12,
          ' because CInt rounds 11.5 to even. Str passes the size with a leading space for
          ' non-negative numbers.
          ApSetFunction(pdfId, Ap_Set_ImagePosAndSize, CInt((594 - imgWidth) / 2), CInt((792 - imgHeight) / 2), Str(imgWidth), Str(imgHeight))
          ApAddImage(pdfId, pImage(idx))
        Next
        ApClose(pdfId)
      End If
    End Sub

    ''' <summary>
    ''' Deletes only empty files in the temp folder whose name is 9 to 11 characters long with a
    ''' .tmp extension in any case, such as a 0-byte "AB12CD.TMP". Every condition is evaluated
    ''' because And does not short-circuit. Any exception silently ends the cleanup.
    ''' </summary>
    Private Sub CleanTempDir()
      Dim tmpPath As String = Path.GetTempPath()
      Try
        If Directory.Exists(tmpPath) Then
          Dim dirInfo As New DirectoryInfo(tmpPath)
          Dim tmpFiles As FileInfo() = dirInfo.GetFiles()
          For Each tmpFile As FileInfo In tmpFiles
            If tmpFile.Exists And tmpFile.Name.Length > 8 And tmpFile.Name.Length < 12 And tmpFile.Extension.ToLower().Trim() = ".tmp" And tmpFile.Length = 0 Then
              tmpFile.Delete()
            End If
          Next
        End If
      Catch ex As Exception
      End Try
    End Sub

    Private Sub Tiff2PdfWithItextSharp(ByVal pPdf As String, ByVal pImage() As String)
    End Sub

  End Class
End Namespace
