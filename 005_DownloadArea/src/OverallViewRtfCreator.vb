' Turns the selected rows of a result grid into one RTF string. Both public GetRtf overloads
' collect the selected SipViewRow items, put them in order and walk them one at a time. For each
' row they read values from the grid cells by column name and from ctrlList by the row's Key, then
' add a table from GetRowTable. An optional bold header table built by the same method comes
' first, so its columns line up with the rows. The image overload also adds a second table per row
' from GetImageFullTextTable, holding a thumbnail, a bold title and the sub-text.
Imports System.Drawing
Imports System.Windows.Forms
Imports Common.Collections
Imports Common.Controls
Imports Common.Data.RTF
Imports SearchArea

Public Class OverallViewRtfCreator

  Const imgWidth As Integer = 2000
  Const docNoWidth As Integer = 2000
  Const filedWidth As Integer = 1500
  Const appWidth As Integer = 2000
  Const invWidth As Integer = 2000

  Public Shared Function GetRtf(ByVal ctrlList As SipResultList, ByVal imageEnabled As Boolean, ByVal inRows As DataGridViewSelectedRowCollection, Optional ByVal noHeader As Boolean = False) As String
    ' build RTF
    Dim rtfBuilder As New Common.Data.RTF.Document
    Dim rowImage As System.Drawing.Image
    Dim rtf As String = ""
    Dim title As String
    Dim subText As String
    Dim isIncorrect As Boolean = False
    Dim docNo As String
    Dim filed As String
    Dim app As String
    Dim inv As String

    ' add items into a default sorted List<>
    Dim rows As New List(Of SipViewRow)
    ' Selected rows that are not SipViewRow instances are dropped, so an empty or foreign
    ' selection yields only the header, or an empty document when noHeader is set.
    For Each item As Object In inRows
      Dim row As SipViewRow = TryCast(item, SipViewRow)
      If Not row Is Nothing Then rows.Add(row)
    Next
    ' Orders the rows by their Index property rather than by selection order; the loop below reads
    ' them through Next until it returns Nothing.
    Dim sortedRows As New SortedListOf(Of SipViewRow)(rows.ToArray, "Index", SortedListOf.AttributeType.prop)

    ' load values to create RTF
    Dim sortedRow As SipViewRow = sortedRows.Next
    Dim imageEnabledCopy As Boolean = imageEnabled

    Try
      ' The header passes literal captions and member id 0, so it gets no link; with imageEnabled
      ' it also gets an "Image" column to match the data rows.
      If Not noHeader Then rtfBuilder.Elements.Add(GetRowTable(True, "DocNo", "Title", "Filed", "Applicant", "Inventor", 0L, imageEnabledCopy, False))

      While Not sortedRow Is Nothing

        ' Get image and title
        Dim hasImage As Boolean = False
        Dim memData As PatentMember = Nothing
        Dim docId As Long = 0L

        isIncorrect = ctrlList.IsIncorrect(sortedRow.Key)
        title = ctrlList.GetTitle(sortedRow.Key)
        subText = ctrlList.GetSubTextRtf(sortedRow.Key, False)
        ' Every value is keyed on sortedRow.Key, which is also passed to GetRowTable as the member
        ' id for the link.
        rowImage = ctrlList.GetImage(sortedRow.Key, hasImage)
        docNo = sortedRow.Cells("colDocNo").Value.ToString
        filed = sortedRow.Cells("colFiled").Value.ToString
        app = sortedRow.Cells("colApp").Value.ToString
        inv = sortedRow.Cells("colInv").Value.ToString

        ' Shrinks the image to a 150-size thumbnail before it is embedded in the full-text table.
        rowImage = ResultListImage.CreateValidThumbnail(rowImage, 150)

        ' docId stays 0 when GetMember returns False, which makes GetRowTable build its link from
        ' the member id instead.
        If ctrlList.GetMember(sortedRow.Key, memData) Then
          docId = memData.DocId
        End If

        ' Two blank lines separate each record from the one before it only when a header is
        ' present; with noHeader the tables follow one another directly.
        If Not noHeader Then
          rtfBuilder.Elements.Add(New Text(Environment.NewLine))
          rtfBuilder.Elements.Add(New Text(Environment.NewLine))
        End If

        rtfBuilder.Elements.Add(GetRowTable(False, docNo, title, filed, app, inv, sortedRow.Key, imageEnabledCopy, isIncorrect, docId))
        rtfBuilder.Elements.Add(GetImageFullTextTable(rowImage, title, subText, imageEnabledCopy))

        sortedRow = sortedRows.Next
      End While

      rtf = rtfBuilder.RTF
      ' In RTF, \fs18 sets a 9-point font (size in half-points), and adding \sl300 gives those
      ' runs 300-twip (15-point) line spacing.
      rtf = rtf.Replace("\fs18", "\fs18\sl300")

    Catch e As Exception
      ' Any failure shows a critical message box and returns an empty string instead of a partial
      ' document.
      MsgBox("Error in function OverallViewRtfCreator.GetRtf: " & e.Message, MsgBoxStyle.Critical)
      rtf = ""
    End Try

    ' Keeps the return value non-Nothing even if the RTF property produced Nothing.
    If rtf Is Nothing Then rtf = ""
    Return rtf
  End Function


  ''' <summary>
  ''' Text-only variant: it always passes False for the image column and adds no image or full-text
  ''' table, so each record is a single row table.
  ''' </summary>
  Public Shared Function GetRtf(ByVal ctrlList As SipResultList, ByVal inRows As DataGridViewSelectedRowCollection, Optional ByVal noHeader As Boolean = False) As String
    ' build RTF
    Dim rtfBuilder As New Common.Data.RTF.Document
    Dim rtf As String = ""
    Dim title As String
    Dim isIncorrect As Boolean = False
    Dim docNo As String
    Dim filed As String
    Dim app As String
    Dim inv As String

    ' add items into a default sorted List<>
    Dim rows As New List(Of SipViewRow)
    For Each item As Object In inRows
      Dim row As SipViewRow = TryCast(item, SipViewRow)
      If Not row Is Nothing Then rows.Add(row)
    Next
    Dim sortedRows As New SortedListOf(Of SipViewRow)(rows.ToArray, "Index", SortedListOf.AttributeType.prop)

    ' load values to create RTF
    Dim sortedRow As SipViewRow = sortedRows.Next

    Try
      If Not noHeader Then rtfBuilder.Elements.Add(GetRowTable(True, "DocNo", "Title", "Filed", "Applicant", "Inventor", 0L, False, False))

      While Not sortedRow Is Nothing
        ' Add row to RTF

        Dim memData As PatentMember = Nothing
        Dim docId As Long = 0L

        isIncorrect = ctrlList.IsIncorrect(sortedRow.Key)
        title = ctrlList.GetTitle(sortedRow.Key)
        ' The sub-text result is not stored here; only the row table below is written.
        ctrlList.GetSubTextRtf(sortedRow.Key, False)
        docNo = sortedRow.Cells("colDocNo").Value.ToString
        filed = sortedRow.Cells("colFiled").Value.ToString
        app = sortedRow.Cells("colApp").Value.ToString
        inv = sortedRow.Cells("colInv").Value.ToString

        If ctrlList.GetMember(sortedRow.Key, memData) Then
          docId = memData.DocId
        End If

        If Not noHeader Then
          rtfBuilder.Elements.Add(New Text(Environment.NewLine))
          rtfBuilder.Elements.Add(New Text(Environment.NewLine))
        End If

        rtfBuilder.Elements.Add(GetRowTable(False, docNo, title, filed, app, inv, sortedRow.Key, False, isIncorrect, docId))

        sortedRow = sortedRows.Next
      End While

      rtf = rtfBuilder.RTF
      ' Applies the same 9-point line-spacing change as the image overload.
      rtf = rtf.Replace("\fs18", "\fs18\sl300")

    Catch e As Exception
      MsgBox("Error in function OverallViewRtfCreator.GetRtf: " & e.Message, MsgBoxStyle.Critical)
      rtf = ""
    End Try

    If rtf Is Nothing Then rtf = ""
    Return rtf
  End Function

  ''' <summary>
  ''' Builds a one-row table whose optional left cell holds the image and whose main cell holds the
  ''' title in bold, a blank line, then the full text.
  ''' </summary>
  Private Shared Function GetImageFullTextTable(ByVal inImage As System.Drawing.Image, ByVal inTitle As String, ByVal inFullText As String, Optional ByVal withImg As Boolean = True) As Table
    Dim rtfTable As New Table

    If withImg Then rtfTable.Columns.Add(New Table.Column(2000))
    rtfTable.Columns.Add(New Table.Column(7500))
    rtfTable.Rows.Add(New Table.Row)

    For Each row As Table.Row In rtfTable.Rows.Values
      ' The title and full-text elements go into one Text array, which later becomes the content
      ' of a single cell.
      Dim tableTitle() As Text = New Text() {}
      Dim doc As New Common.Data.RTF.Document
      doc.RTF = inTitle
      ' Copies the parsed elements in Index order by looking for Index 1, 2, … up to Count; an
      ' index that is not present is simply skipped.
      For i As Integer = 1 To doc.Elements.Count
        For Each elm As Element In doc.Elements.Values
          If elm.Index = i Then
            Array.Resize(tableTitle, tableTitle.Length + 1)
            ' The clone is made bold, not the parsed element, and a non-Text element becomes
            ' Nothing through TryCast.
            tableTitle(tableTitle.Length - 1) = TryCast(Common.Objects.Clone(elm), Text)
            tableTitle(tableTitle.Length - 1).Bold = True
            Exit For
          End If
        Next
      Next
      Array.Resize(tableTitle, tableTitle.Length + 1)
      tableTitle(tableTitle.Length - 1) = New Text(Environment.NewLine & Environment.NewLine)

      ' The same Document is reloaded with the full-text RTF, and its elements are added after the
      ' separator without bold.
      doc.RTF = inFullText
      For i As Integer = 1 To doc.Elements.Count
        For Each elm As Element In doc.Elements.Values
          If elm.Index = i Then
            Array.Resize(tableTitle, tableTitle.Length + 1)
            tableTitle(tableTitle.Length - 1) = TryCast(Common.Objects.Clone(elm), Text)
            Exit For
          End If
        Next
      Next

      If withImg Then row.Cells.Add(New Table.Cell(CType(New Common.Data.RTF.Image(inImage), Element)))

      ' The Text array is passed as an Element array so the whole title-plus-text sequence fills
      ' one cell.
      row.Cells.Add(New Table.Cell(CType(tableTitle, Element())))

      row.Height = 1000
    Next

    Return rtfTable
  End Function


  ''' <summary>
  ''' Builds a one-row table with cells for image (optional), document number, filed, applicant and
  ''' inventor. The header and the data rows use the same column widths.
  ''' </summary>
  Private Shared Function GetRowTable(Optional ByVal isHeaderTable As Boolean = True, Optional ByVal inDocNo As String = "DocNo", Optional ByVal inTitle As String = "Title", Optional ByVal inFiled As String = "Filed", Optional ByVal inApp As String = "Applicant", Optional ByVal inInv As String = "Inventor", Optional ByVal memId As Long = 0L, Optional ByVal withImg As Boolean = True, Optional ByVal isIncorrect As Boolean = False, Optional ByVal docId As Long = 0L) As Table
    Dim rtfTable As New Table

    ' The optional 2000-wide image column plus four data columns gives five cells with an image
    ' and four without, matching the cells added below.
    If withImg Then rtfTable.Columns.Add(New Table.Column(2000))
    rtfTable.Columns.Add(New Table.Column(2000))
    rtfTable.Columns.Add(New Table.Column(OverallViewRtfCreator.filedWidth))
    rtfTable.Columns.Add(New Table.Column(2000))
    rtfTable.Columns.Add(New Table.Column(2000))
    rtfTable.Rows.Add(New Table.Row)

    For Each row As Table.Row In rtfTable.Rows.Values
      Dim imgHeader As String = "Image"
      Dim docnoHeader As Text = New Text(inDocNo)

      If Not isHeaderTable Then
        ' Rows marked incorrect show a red document number with no link. Other rows get a blue
        ' link built from docId when it is positive, else from memId; for example, docId 0 and
        ' memId 42 link with m=42.
        If isIncorrect Then
          docnoHeader.Color = Common.Data.RTF.Color.Red
        Else
          docnoHeader.IsLink = True
          If docId > 0L Then
            docnoHeader.LinkURL = "http://www.patents.example/13_Data/PatentViewer.aspx?typ=1&ff=&d=" & docId.ToString
          Else
            docnoHeader.LinkURL = "http://www.patents.example/13_Data/PatentViewer.aspx?typ=1&ff=&m=" & memId.ToString
          End If
          docnoHeader.Color = Common.Data.RTF.Color.Blue
        End If

        ' An empty cell keeps data rows aligned under the header's "Image" caption.
        If withImg Then row.Cells.Add(New Table.Cell(""))

      Else
        If withImg Then row.Cells.Add(New Table.Cell(imgHeader))

      End If

      row.Cells.Add(New Table.Cell(CType(docnoHeader, Element)))
      row.Cells.Add(New Table.Cell(inFiled))
      row.Cells.Add(New Table.Cell(inApp))
      row.Cells.Add(New Table.Cell(inInv))

      ' For the header, every element in every cell is made bold.
      If isHeaderTable Then
        For Each cell As Table.Cell In row.Cells.Values
          For Each elm As Element In cell.Elements.Values
            elm.Bold = True
          Next
        Next
      End If

    Next

    Return rtfTable
  End Function
End Class
