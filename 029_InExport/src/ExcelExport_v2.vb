Imports System.IO
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports VelneZa
Imports A = DocumentFormat.OpenXml.Drawing
Imports Xdr = DocumentFormat.OpenXml.Drawing.Spreadsheet

''' <summary>
''' Writes the downloaded result list as a workbook: the header and one row per document as
''' CreateRowsAndHeader builds them from the columns chosen in ShowColumn.showCol, with links and
''' thumbnails.
''' </summary>
Public Class ExcelExport_v2

    ''' <summary>Height in pixels of a thumbnail, which fits the 100 point image rows.</summary>
    Private Const ImgHeight As Integer = 128
    ''' <summary>
    ''' EMUs per pixel at 96 dpi (914400 per inch / 96); pixel sizes are multiplied by it to get
    ''' drawing extents.
    ''' </summary>
    Private Const Emu As Long = 9525

    ''' <summary>
    ''' Writes filePath. With docNoIsLink the document number links to the document's PDF and the
    ''' legal status to its legal status page. progBar is the caller's ProgressBar or
    ''' SipProgressBar, set to the share of rows written.
    ''' </summary>
    Public Sub CreateExcelWorksheet(resList As ResultListData, imgList As Dictionary(Of Long, Image), patList As Dictionary(Of Long, SipPatentMember),
                                    docNoIsLink As Boolean, filePath As String, addFlds As List(Of AdditionalField), progBar As Object)
        ' Only the first table of the result list is exported.
        Dim dt As DataTable = resList.Tables(0)
        Dim wsPart As WorksheetPart = Nothing
        ' CreateWorkbook hands back the worksheet part through wsPart; the rows, links, columns
        ' and drawing built below are all appended to it.
        Using doc As SpreadsheetDocument = ExcelExportCommon.CreateWorkbook(filePath, "Result list", wsPart)
            Dim sst As SharedStringTablePart = doc.WorkbookPart.SharedStringTablePart
            Dim crh As New CreateRowsAndHeader
            Dim sheetData As New SheetData
            Dim links As New Hyperlinks

            Dim header As Row = crh.AddColumnHeaders(dt, addFlds)
            ExcelExportCommon.SetReferences(header, 1)
            sheetData.Append(header)
            ' The header texts give the column count and the image column; IndexOf returns -1 when
            ' there is no "Images" header, so imgCol becomes 0 and no images are placed.
            Dim names As List(Of String) = header.Elements(Of Cell).Select(Function(c) c.CellValue.InnerText).ToList()
            Dim imgCol As Integer = names.IndexOf("Images") + 1

            For i As Integer = 0 To dt.Rows.Count - 1
                Dim dr As DataRow = dt.Rows(i)
                ' Row 1 holds the header, so data row i goes to sheet row i + 2, e.g. the first
                ' data row (i = 0) is row 2.
                Dim rowIndex As Integer = i + 2
                Dim row As Row = crh.CreateContentRow(resList, dr, rowIndex, docNoIsLink, addFlds, sst, docNoIsLink)
                ExcelExportCommon.SetReferences(row, rowIndex)
                sheetData.Append(row)
                Dim cells As List(Of Cell) = row.Elements(Of Cell).ToList()

                ' The column keyed 3200 serves both the document-number link and the PDF link
                ' column.
                Dim pdfUrl As String = dr(resList.GetColIdx(3200)).ToString
                If docNoIsLink Then
                    AddLink(wsPart, links, cells(0), pdfUrl)
                    ' LegalStatePos is 1-based, with 0 meaning the column is absent, so the cell
                    ' index is LegalStatePos - 1.
                    If crh.LegalStatePos > 0 Then AddLink(wsPart, links, cells(crh.LegalStatePos - 1), dr(resList.GetColIdx(2700)).ToString)
                End If
                ' AddLink runs only when the PDF column exists; the cell text is replaced by the
                ' address only when that address was accepted as a link.
                If crh.pdfLinkPos > 0 AndAlso AddLink(wsPart, links, cells(crh.pdfLinkPos - 1), pdfUrl) Then
                    cells(crh.pdfLinkPos - 1).CellValue = New CellValue(pdfUrl)
                End If

                If imgCol > 0 Then
                    ' The i-th entry of GetPatFromIdx is taken as the document of the i-th table
                    ' row; rows without a stored image are left empty.
                    Dim docId As Long = resList.GetPatFromIdx(i).DocId
                    If imgList.ContainsKey(docId) Then AddImage(wsPart, imgList(docId), imgCol, rowIndex)
                End If

                ' Integer percent of rows done, e.g. 3 of 12 rows gives 300 \ 12 = 25; with no
                ' rows the loop never runs, so there is no division by zero.
                SetProgress(progBar, (i + 1) * 100 \ dt.Rows.Count)
            Next

            ' The image column gets width 36 and every other column 30.
            Dim cols As New Columns
            For c As Integer = 1 To names.Count
                cols.Append(New Column With {.Min = CUInt(c), .Max = CUInt(c), .Width = If(c = imgCol, 36, 30), .CustomWidth = True})
            Next
            ' The worksheet children must follow schema order (cols, sheetData, hyperlinks,
            ' drawing), so they are appended in that order; an empty cols element is not allowed,
            ' hence the count check.
            If names.Count > 0 Then wsPart.Worksheet.Append(cols)
            wsPart.Worksheet.Append(sheetData)
            If links.HasChildren Then wsPart.Worksheet.Append(links)
            ' The drawing part exists only if AddImage ran; the worksheet refers to it by its
            ' relationship id.
            If wsPart.DrawingsPart IsNot Nothing Then
                wsPart.Worksheet.Append(New Drawing With {.Id = wsPart.GetIdOfPart(wsPart.DrawingsPart)})
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Links the cell to url; False when url is empty or no absolute address.
    ''' </summary>
    Private Function AddLink(wsPart As WorksheetPart, links As Hyperlinks, cell As Cell, url As String) As Boolean
        Dim uri As Uri = Nothing
        ' Empty or relative addresses fail TryCreate, so nothing is added and the cell keeps its
        ' style.
        If Not Uri.TryCreate(url, UriKind.Absolute, uri) Then Return False
        ' The True argument makes this an external relationship, which the hyperlink references by
        ' id.
        Dim rel As HyperlinkRelationship = wsPart.AddHyperlinkRelationship(uri, True)
        links.Append(New Hyperlink With {.Reference = cell.CellReference, .Id = rel.Id})
        cell.StyleIndex = ExcelExportCommon.StyleLink
        Return True
    End Function

    ''' <summary>
    ''' Places the image at the top left of the cell (col, row), scaled to the row height.
    ''' </summary>
    Private Sub AddImage(wsPart As WorksheetPart, img As Image, col As Integer, row As Integer)
        ' The drawing part is created at the first image and then shared by all later ones.
        If wsPart.DrawingsPart Is Nothing Then
            wsPart.AddNewPart(Of DrawingsPart)().WorksheetDrawing = New Xdr.WorksheetDrawing()
        End If
        Dim dp As DrawingsPart = wsPart.DrawingsPart
        Dim ip As ImagePart = dp.AddImagePart(ImagePartType.Png)
        Using ms As New MemoryStream
            img.Save(ms, Imaging.ImageFormat.Png)
            ms.Position = 0
            ip.FeedData(ms)
        End Using

        ' Images are only shrunk, never enlarged, e.g. 200x256 px gives scale 0.5, so 100x128 px
        ' and cx = 100 * 9525 = 952500; Max(…, 1) guards against a zero height.
        Dim scale As Double = System.Math.Min(1.0, ImgHeight / System.Math.Max(img.Height, 1))
        Dim cx As Long = CLng(img.Width * scale) * Emu
        Dim cy As Long = CLng(img.Height * scale) * Emu
        ' Each anchor gets the next number, 1, 2, 3 and so on, so picture ids stay unique within
        ' the drawing.
        Dim id As UInteger = CUInt(dp.WorksheetDrawing.ChildElements.Count + 1)
        ' The markers are zero-based, so cell (3, 2) is anchored at ColumnId 2, RowId 1.
        dp.WorksheetDrawing.Append(New Xdr.OneCellAnchor(
            New Xdr.FromMarker(New Xdr.ColumnId((col - 1).ToString), New Xdr.ColumnOffset("0"), New Xdr.RowId((row - 1).ToString), New Xdr.RowOffset("0")),
            New Xdr.Extent With {.Cx = cx, .Cy = cy},
            New Xdr.Picture(
                New Xdr.NonVisualPictureProperties(
                    New Xdr.NonVisualDrawingProperties With {.Id = id, .Name = "Picture " & id},
                    New Xdr.NonVisualPictureDrawingProperties(New A.PictureLocks With {.NoChangeAspect = True})),
                New Xdr.BlipFill(New A.Blip With {.Embed = dp.GetIdOfPart(ip)}, New A.Stretch(New A.FillRectangle())),
                New Xdr.ShapeProperties(
                    New A.Transform2D(New A.Offset With {.X = 0, .Y = 0}, New A.Extents With {.Cx = cx, .Cy = cy}),
                    New A.PresetGeometry(New A.AdjustValueList()) With {.Preset = A.ShapeTypeValues.Rectangle})),
            New Xdr.ClientData()))
    End Sub

    ''' <summary>
    ''' A ProgressBar gets its Value set; any other object is late-bound and must offer GrayPercent
    ''' and Refresh, or the call fails at run time.
    ''' </summary>
    Private Sub SetProgress(progBar As Object, percent As Integer)
        If progBar Is Nothing Then Return
        If TypeOf progBar Is ProgressBar Then
            CType(progBar, ProgressBar).Value = percent
        Else
            progBar.GrayPercent = percent
        End If
        progBar.Refresh()
    End Sub
End Class
