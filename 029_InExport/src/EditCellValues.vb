Imports System.Globalization
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports VelneZa

''' <summary>
''' Builds the cells of the Excel exports. The cells carry no reference: a row's cells fill its
''' columns in the order they are appended. Bold cells take the header style of
''' ExcelExportCommon.CreateStylesheet.
''' </summary>
Public Class EditCellValues

    ''' <summary>
    ''' A text cell whose value is in the cell itself, so its text can be read back from CellValue.
    ''' </summary>
    Public Function CreateTextCell(text As String, colIdx As Integer, bold As Boolean) As Cell
        Dim c As New Cell With {.DataType = CellValues.String, .CellValue = New CellValue(If(text, ""))}
        If bold Then c.StyleIndex = ExcelExportCommon.StyleBold
        Return c
    End Function

    ''' <summary>
    ''' A number cell when value is a number (numbers in text are read in the invariant culture,
    ''' e.g. "2001" or "1.5"), else a text cell.
    ''' </summary>
    Public Function CreateNumericOrTextCell(value As Object, colIdx As Integer, bold As Boolean) As Cell
        Dim num As Double
        Dim isNum As Boolean
        If TypeOf value Is String OrElse value Is Nothing Then
            isNum = Double.TryParse(CStr(value), NumberStyles.Float, CultureInfo.InvariantCulture, num)
        Else
            isNum = TypeOf value Is IConvertible AndAlso Not TypeOf value Is Boolean AndAlso Not TypeOf value Is Date
            If isNum Then num = Convert.ToDouble(value, CultureInfo.InvariantCulture)
        End If
        If Not isNum Then Return CreateTextCell(CStr(value), colIdx, bold)

        Dim c As New Cell With {.DataType = CellValues.Number, .CellValue = New CellValue(num.ToString("R", CultureInfo.InvariantCulture))}
        If bold Then c.StyleIndex = ExcelExportCommon.StyleBold
        Return c
    End Function

    ''' <summary>
    ''' A cell whose text is kept once in the workbook's shared string table. hyp tells that the
    ''' export links the cell; the link itself is added by ExcelExport_v2.
    ''' </summary>
    Public Function CreateShareTextCell(text As String, colIdx As Integer, shareStringTable As SharedStringTablePart, hyp As Boolean) As Cell
        Dim sst As SharedStringTable = shareStringTable.SharedStringTable
        Dim items As List(Of SharedStringItem) = sst.Elements(Of SharedStringItem)().ToList()
        Dim i As Integer = items.FindIndex(Function(s) s.InnerText = text)
        If i < 0 Then
            sst.AppendChild(New SharedStringItem(New Text(text)))
            i = items.Count
        End If
        Return New Cell With {.DataType = CellValues.SharedString, .CellValue = New CellValue(i.ToString(CultureInfo.InvariantCulture))}
    End Function

    ''' <summary>
    ''' The date of a date text in the export's date format yyyy.MM.dd, e.g. "26.07.2001 00:00:00"
    ''' (de-DE) gives "2001.07.26". Text that is no date, such as "-", is returned as it is.
    ''' </summary>
    Public Function GetDateString(dateText As String) As String
        Dim d As DateTime
        If DateTime.TryParse(dateText, CultureInfo.CurrentCulture, DateTimeStyles.None, d) Then
            Return d.ToString("yyyy.MM.dd", CultureInfo.InvariantCulture)
        End If
        Return dateText
    End Function

    ''' <summary>
    ''' True when one of the chosen additional fields has this column's name.
    ''' </summary>
    Public Function AddFldSelected(columnName As String, addFldLst As List(Of AdditionalField)) As Boolean
        Return GetAddFld(columnName, addFldLst) IsNot Nothing
    End Function

    Public Function GetAddFld(columnName As String, addFldLst As List(Of AdditionalField)) As AdditionalField
        If addFldLst Is Nothing Then Return Nothing
        Return addFldLst.FirstOrDefault(Function(f) f.Name = columnName)
    End Function
End Class
