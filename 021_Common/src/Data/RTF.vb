' Builds RTF markup from an object model and parses RTF text back into it. A Document holds
' Elements (Text, RTFSource, Table, Image) keyed by insertion order, plus a ColorTable. Reading
' Document.RTF first registers every element's colours in the table, which writes each colour's
' index back onto the colour object. It then has each element append its RTF in Index order, so
' the \cf and \highlight numbers an element writes are valid only after that registration. Tables
' nest rows, cells and cell elements, and gather cell colours through events that bubble from
' cells up to the table. Setting Document.RTF clears the model, reads the colour table, and turns
' each text run that Parser finds into a Text element; Parse tracks control words with a state
' machine and uses a brace stack to scope their formatting.
Option Strict On
Imports System.Windows.Forms
Imports System.Text
Imports System.Drawing

Namespace Data
''' <summary>
''' This namespace provides classes that parse and construct RTF text
''' </summary>
Public Class RTF

#Region "Classes"
    ''' <summary>
    ''' A run of characters with one set of formatting. Its foreground and highlight colours live in
    ''' the inherited Colors collection and are told apart by Tag 1 and Tag 2, so the owning
    ''' Document can find and index them like any other element's colours.
    ''' </summary>
    Public Class Text
        Inherits RTF.Element
        Public Text As String = ""

        ''' <summary>
        ''' When IsLink is True, AddRTF wraps the output in a HYPERLINK field whose instruction
        ''' quotes LinkURL exactly as given; LinkURL is not read otherwise.
        ''' </summary>
        Public IsLink As Boolean = False
        Public LinkURL As String = ""

        Public Sub New()
            Color = Color.Black
            Text = ""
        End Sub
        Public Sub New(ByVal inText As String)
            Color = Color.Black
            Text = inText
        End Sub
        Public Sub New(ByVal inText As String, ByVal inColor As Color)
            Color = inColor
            Text = inText
        End Sub

        ''' <summary>
        ''' This overload sets no colour, so Colors stays empty. The Color getter then falls back to
        ''' a new Black with Index 0, and AddRTF writes \cf0, the colour table's automatic entry.
        ''' </summary>
        Public Sub New(ByVal inText As String, ByVal inBold As Boolean)
            Text = inText
            Bold = inBold
        End Sub
        Public Sub New(ByVal inText As String, ByVal inColor As Color, ByVal inBold As Boolean)
            Color = inColor
            Text = inText
            Bold = inBold
        End Sub

        ''' <summary>
        ''' Returns the first colour tagged 1. When none is stored, each call returns a fresh Black
        ''' object, so changing that object does not reach the element.
        ''' </summary>
        Public Property Color() As Color
            Get
                If Colors.Count > 0 Then
                    For Each clr As Color In Colors.Values
                        If clr.Tag = 1 Then
                            Return clr
                        End If
                    Next
                End If
                Return Color.Black
            End Get
            Set(ByVal value As Color)
                ' The previous foreground colour is removed first so that only one Tag 1 entry
                ' exists. The passed object itself is retagged and stored, so that same instance
                ' later receives its index from ColorTable.Add.
                RemoveExistingColorByTag(1)
                value.Tag = 1
                If Not Colors.ContainsKey(value) Then
                    Colors.Add(value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Mirrors Color, using Tag 2 and falling back to a new White.
        ''' </summary>
        Public Property Highlight() As Color
            Get
                If Colors.Count > 0 Then
                    For Each clr As Color In Colors.Values
                        If clr.Tag = 2 Then
                            Return clr
                        End If
                    Next
                End If
                Return Color.White
            End Get
            Set(ByVal value As Color)
                RemoveExistingColorByTag(2)
                value.Tag = 2
                If Not Colors.ContainsKey(value) Then
                    Colors.Add(value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Finds the last matching entry during enumeration and removes it afterwards, because a
        ''' Dictionary cannot change while it is enumerated. The setters keep at most one entry per
        ''' tag, so one removal is enough.
        ''' </summary>
        Private Sub RemoveExistingColorByTag(inTag As Integer)
            Dim remClr As Color = Nothing
            For Each clr As Color In Colors.Values
                If clr.Tag = inTag Then
                    remClr = clr
                End If
            Next

            If remClr IsNot Nothing Then
                Colors.Remove(remClr)
            End If
        End Sub

        ''' <summary>
        ''' The colour numbers come from each colour's Index, which ColorTable.Add sets when
        ''' Document.RTF registers element colours before writing; until then they are 0. Example:
        ''' bold "Hi" whose colour has index 2, at the default size and with no highlight set,
        ''' becomes "\b \fs18\cf2\highlight0 Hi\b0 ".
        ''' </summary>
        Public Overrides Sub AddRTF(ByVal rtfText As StringBuilder)
            Dim s As String = Me.Text
            If s Is Nothing Then s = ""
            Dim colorString As String = "\cf" & Me.Color.Index.ToString
            Dim highlightString As String = "\highlight" & Me.Highlight.Index.ToString
            Dim fsString As String = "\fs" & Me.meFontSize.ToString
            If Me.Highlight Is Color.Transparent Or Me.Highlight Is Color.White Then
                highlightString = ""
            End If

            ' Text that is itself a whole RTF document is nested as a group. The "\rtf1" word is
            ' cut up to the next backslash, so "{\rtf1\ansi x}" becomes "{\ansi x}". Such text
            ' skips the escaping below.
            If IsRtf(s) Then
                Dim pos = s.IndexOf("\rtf", 0)
                If pos > -1 Then
                    Dim p2 = s.IndexOf("\", pos + 1)
                    If p2 > -1 Then
                        s = s.Substring(0, pos) & s.Substring(p2)
                    End If
                End If
            Else
                ' Plain text has every character above 127 escaped, and each Environment.NewLine
                ' becomes a paragraph mark.
                s = ReplaceSpecialChars(s)
                s = s.Replace(Environment.NewLine, "\par ")
            End If

            s = fsString & colorString & highlightString & " " & s
            If Bold Then s = "\b " & s & "\b0 "
            If Italic Then s = "\i " & s & "\i0 "
            If Unterlined Then s = "\ul " & s & "\ul0 "
            ' No separator is needed before s, because s starts with a backslash once the line
            ' above has run.
            If LineSpace > -1 Then s = "\sl" & LineSpace.ToString & s

            If IsLink Then
                s = "{\field{\fldinst{HYPERLINK """ & LinkURL & """}}{\fldrslt{" & s & "}}}"
            End If

            rtfText.Append(s)
        End Sub

        ''' <summary>
        ''' Renders only this element into a new builder. Unlike Document.RTF, it registers no
        ''' colours, so the indices written are whatever was last assigned.
        ''' </summary>
        Public Overrides ReadOnly Property RTF() As String
            Get
                Dim rText As New System.Text.StringBuilder
                AddRTF(rText)
                Return rText.ToString
            End Get
        End Property

        ''' <summary>
        ''' Each distinct character above 127 is replaced everywhere through CharToRTF, so "café"
        ''' becomes "caf\'E9". ASCII characters pass through unchanged.
        ''' </summary>
        Public Shared Function ReplaceSpecialChars(ByVal inText As String) As String
            Dim chars() As Char = inText.ToCharArray
            Dim specialChars As New List(Of Char)
            Dim testChar As Char
            For Each testChar In chars
                If Convert.ToInt32(testChar) > 127 Then
                    If Not specialChars.Contains(testChar) Then specialChars.Add(testChar)
                End If
            Next

            For Each c As Char In specialChars
                inText = inText.Replace(c.ToString, CharToRTF(c))
            Next

            Return inText
        End Function
        ''' <summary>
        ''' First collects every distinct four-character "\'xx" sequence, then replaces each one
        ''' through RTFToChar, so "caf\'e9" gives "café" (hex digits may be in either case). A "\'"
        ''' with fewer than two characters after it ends the scan and is left as it is. Nothing as
        ''' input gives "".
        ''' </summary>
        Public Shared Function ConvertToNonRTF(ByVal inText As String) As String
            Dim hexStr As String = ""
            Dim searchPos As Integer = 0
            Dim hexStrings As New List(Of String)
            Dim strCopy As String
            If Not inText Is Nothing Then
                strCopy = inText
                Do Until searchPos < 0
                    If (searchPos + 1) > strCopy.Length Then Exit Do
                    searchPos = strCopy.IndexOf("\'", searchPos)
                    If searchPos > -1 Then
                        If searchPos + 4 >= strCopy.Length + 1 Then Exit Do
                        hexStr = strCopy.Substring(searchPos, 4)
                        If Not hexStrings.Contains(hexStr) Then hexStrings.Add(hexStr)
                        ' Moving one past the match lets IndexOf find the next escape, even one
                        ' that follows immediately.
                        searchPos += 1
                    End If
                Loop

                For Each str As String In hexStrings
                    strCopy = strCopy.Replace(str, RTFToChar(str))
                Next
                ' A \uN? escape gives the character N, which is signed: "\u8364?" gives the euro
                ' sign and "\u-3?" gives U+FFFD.
                strCopy = RegularExpressions.Regex.Replace(strCopy, "\\u(-?\d{1,5})\?", Function(m) ChrW(CInt(m.Groups(1).Value) And &HFFFF).ToString)
            Else
                strCopy = ""
            End If

            Return strCopy
        End Function
        ''' <summary>
        ''' Reads the two characters after "\'" as hex and returns the character with that code, so
        ''' "\'E9" gives U+00E9. If they do not parse, the input comes back unchanged, which leaves
        ''' the escape in the text.
        ''' </summary>
        Private Shared Function RTFToChar(ByVal inText As String) As String
            Dim hexStr As String = inText.Substring(2)
            Dim hexVal As Integer = 0
            Dim outText As String = inText
            Try
                If Integer.TryParse(hexStr, Globalization.NumberStyles.HexNumber, Application.CurrentCulture, hexVal) Then
                    outText = Convert.ToChar(hexVal).ToString
                End If
            Catch ex As Exception
                Common.Diagnostics.ErrorReporting.ReportError(ex)
                outText = inText
            End Try

            Return outText
        End Function
        Public Shared Function CharToRTF(ByVal inChar As Char) As String
            ' Uppercase, two hex digits: 233 gives "E9". Above 255 the signed code goes in a \u
            ' word with "?" for readers without Unicode: the euro sign gives "\u8364?".
            Dim code As Integer = Convert.ToInt32(inChar)
            If code > 255 Then Return "\u" & (code - If(code > 32767, 65536, 0)).ToString & "?"
            Return "\'" & String.Format("{0:X2}", code)
        End Function

        ''' <summary>
        ''' Leading white space is ignored and the comparison is case-sensitive, so only text that
        ''' begins exactly "{\rtf" counts as a nested document.
        ''' </summary>
        Private Shared Function IsRtf(ByVal txt As String) As Boolean
            If Left(txt.Trim, 5).Equals("{\rtf") Then
                Return True
            Else
                Return False
            End If
        End Function
    End Class

    ''' <summary>
    ''' Appends RTFText verbatim, so the caller must supply valid RTF. It adds no colours to the
    ''' table, so any \cf numbers inside it must match the table that Document writes.
    ''' </summary>
    Public Class RTFSource
        Inherits RTF.Element
        Public RTFText As String = ""

        Public Sub New(ByVal inRTFText As String)
            RTFText = inRTFText
        End Sub

        Public Overrides Sub AddRTF(rtfText As StringBuilder)
            rtfText.Append(RTFText)
        End Sub

        Public Overrides ReadOnly Property RTF() As String
            Get
                Dim rText As New System.Text.StringBuilder
                AddRTF(rText)
                Return rText.ToString
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Writes one row definition from its columns, shared by every row, and then each row's cells
    ''' in key order. Cell colours are copied into the table's own Colors, so Document.RTF indexes
    ''' them like any other element's colours.
    ''' </summary>
    Public Class Table
        Inherits RTF.Element

        Enum Alignment
            Center = CInt(&H1)
            Left = CInt(&H2)
            Right = CInt(&H4)
        End Enum

        Public Rows As New RowCollection
        Public Columns As New ColumnCollection
        ''' <summary>
        ''' The row's left edge, and the starting point of the cumulative cell boundaries; it is in
        ''' the same unit as column widths.
        ''' </summary>
        Public Left As Integer = 0
        Public Align As Alignment = Alignment.Left
        ''' <summary>
        ''' The parents are set before any Add, so ColumnCollection.Add and RowCollection.Add can
        ''' pass the table on to each item. The handlers rebuild the colour list whenever a row or
        ''' cell is added or a cell reports a change.
        ''' </summary>
        Public Sub New()
            Rows.Parent = Me
            Columns.Parent = Me
            AddHandler Rows.CellValueChanged, AddressOf Cell_ValueChanged
            AddHandler Rows.CellAdded, AddressOf Cell_Added
            AddHandler Rows.RowAdded, AddressOf Row_Added
        End Sub

        Public Overrides Sub AddRTF(ByVal rtfText As StringBuilder)
            Dim rowText As String = ""
            Dim x As Integer = Left

            ' Rebuilt again here because elements added to a cell's Elements raise no event, so
            ' the list must match the cells at write time.
            SetCellColors()

            rtfText.Append("{")
            rtfText.Append("\trowd" & Environment.NewLine)
            ' \trgaph108 sets half the gap between cells; every row uses this same definition.
            rtfText.Append("\trgaph108" & Environment.NewLine)
            rtfText.Append("\trleft" & Left.ToString & Environment.NewLine)
            If Align = Alignment.Center Then rtfText.Append("\trqc" & Environment.NewLine)
            If Align = Alignment.Right Then rtfText.Append("\trqr" & Environment.NewLine)
            If Align = Alignment.Left Then rtfText.Append("\trql" & Environment.NewLine)

            ' \cellx gives each cell's right edge, not its width, so widths are summed from Left.
            ' With Left 0 and widths 1000 and 1500, the boundaries are \cellx1000 and \cellx2500.
            ' The inner loop finds the column whose key is i, so columns come out in the order
            ' they were added.
            For i As Integer = 1 To Columns.Count
                For Each col In Columns
                    If col.Key = i Then
                        x += col.Value.Width
                        rtfText.Append("\cellx" & x.ToString & Environment.NewLine)
                        Exit For
                    End If
                Next
            Next
            rtfText.Append("\pard" & Environment.NewLine)
            ' Each row is written as \intbl, then its height, then each cell's elements followed
            ' by \cell, and finally \row. Rows and cells are visited by key, which is their order
            ' of addition.
            For i As Integer = 1 To Rows.Count
                For Each r In Rows
                    If r.Key = i Then
                        rowText = ""
                        For ii As Integer = 1 To r.Value.Cells.Count
                            For Each c In r.Value.Cells
                                If c.Key = ii Then
                                    rowText &= " " & c.Value.RTF & "\cell"
                                    Exit For
                                End If
                            Next
                        Next

                        ' \trrh takes Row.Height directly, which is 50 unless it has been changed.
                        rtfText.Append("\intbl\trrh" & r.Value.Height.ToString & rowText & "\row" & Environment.NewLine)
                    End If
                Next
            Next

            ' \pard resets the paragraph settings, so text written after the table does not land
            ' in a cell.
            rtfText.Append("\pard}" & Environment.NewLine)
        End Sub

        Public Overrides ReadOnly Property RTF() As String
            Get
                Dim rText As New System.Text.StringBuilder
                AddRTF(rText)
                Return rText.ToString
            End Get
        End Property

        ''' <summary>
        ''' Rebuilt from scratch each time: the list is cleared, then every colour of every element
        ''' in every cell is added. ColorCollection.Add skips an object that is already present, so
        ''' a colour object shared by several elements appears once.
        ''' </summary>
        Private Sub SetCellColors()
            Colors.Clear()
            For Each row In Rows.Values
                For Each cell In row.Cells.Values
                    For Each elem In cell.Elements.Values
                        For Each clr In elem.Colors.Values
                            Colors.Add(clr)
                        Next
                    Next
                Next
            Next
        End Sub

        Private Sub Cell_ValueChanged(ByVal sender As Cell)
            SetCellColors()
        End Sub
        Private Sub Cell_Added(ByVal c As Cell)
            SetCellColors()
        End Sub
        Private Sub Row_Added(ByVal r As Row)
            SetCellColors()
        End Sub

        ''' <summary>
        ''' Rows are keyed 1, 2, 3 ... in the order of Add. The collection relays cell events from
        ''' each row, so the table needs only this one subscription.
        ''' </summary>
        <System.Runtime.InteropServices.ComVisible(False)> _
        Public Class RowCollection
            Inherits Dictionary(Of Integer, Row)

            Event CellValueChanged(ByVal sender As Cell)
            Event CellAdded(ByVal c As Cell)
            Event RowAdded(ByVal r As Row)

            Public Parent As RTF.Table
            ''' <summary>
            ''' RowAdded is raised before the row's own handlers are attached. The table's handler
            ''' only rereads the cells, so this order does not matter.
            ''' </summary>
            Public Sub Add(ByVal inRow As RTF.Table.Row)
                inRow.Parent = Me.Parent
                MyBase.Add(Me.Count + 1, inRow)
                RaiseEvent RowAdded(inRow)
                AddHandler inRow.CellValueChanged, AddressOf Cell_ValueChanged
                AddHandler inRow.CellAdded, AddressOf NewCellAdded
            End Sub
            Private Sub NewCellAdded(ByVal c As Cell)
                RaiseEvent CellAdded(c)
            End Sub
            Private Sub Cell_ValueChanged(ByVal sender As Cell)
                RaiseEvent CellValueChanged(sender)
            End Sub
        End Class

        ''' <summary>
        ''' Columns are keyed 1, 2, 3 ... in the order of Add, which is the order AddRTF writes
        ''' their boundaries.
        ''' </summary>
        <System.Runtime.InteropServices.ComVisible(False)> _
        Public Class ColumnCollection
            Inherits Dictionary(Of Integer, Column)

            Public Parent As RTF.Table

            Public Sub Add(ByVal inCol As Column)
                inCol.Parent = Parent
                MyBase.Add(Me.Count + 1, inCol)
            End Sub
        End Class

        ''' <summary>
        ''' Cells are keyed 1, 2, 3 ... in the order of Add, and each cell's ValueChanged is relayed
        ''' up to its row.
        ''' </summary>
        <System.Runtime.InteropServices.ComVisible(False)> _
        Public Class CellCollection
            Inherits Dictionary(Of Integer, Cell)

            Event CellValueChanged(ByVal sender As Cell)
            Event CellAdded(ByVal c As Cell)

            Public Parent As Row

            Public Sub Add(ByVal inCell As Cell)
                inCell.Parent = Parent
                MyBase.Add(Me.Count + 1, inCell)
                RaiseEvent CellAdded(inCell)
                AddHandler inCell.ValueChanged, AddressOf Cell_ValueChanged
            End Sub
            Private Sub Cell_ValueChanged(ByVal sender As Cell)
                RaiseEvent CellValueChanged(sender)
            End Sub
        End Class

        ''' <summary>
        ''' Width is added into the \cellx boundaries, so it is in the same unit as they are.
        ''' </summary>
        Public Class Column
            Public Parent As RTF.Table

            Public Width As Integer
            Public Sub New(ByVal inWidth As Integer)
                Width = inWidth
            End Sub
        End Class

        ''' <summary>
        ''' Holds its content in an ElementCollection, which overwrites each element's Index with
        ''' its position in this cell.
        ''' </summary>
        Public Class Cell
            Event ValueChanged(ByVal sender As Cell)

            Public Elements As New ElementCollection
            Public Parent As RTF.Table.Row

            Private meText As String = ""
            ''' <summary>
            ''' Elements are written in Index order, each preceded by a line break. An exception is
            ''' reported, and the text built up to that point is returned.
            ''' </summary>
            Public ReadOnly Property RTF() As String
                Get
                    Dim cellText As New System.Text.StringBuilder
                    Try
                        For i As Integer = 1 To Elements.Count
                            For Each el In Elements.Values
                                If el.Index = i Then
                                    cellText.Append(Environment.NewLine & el.RTF)
                                    Exit For
                                End If
                            Next
                        Next
                    Catch ex As Exception
                        Common.Diagnostics.ErrorReporting.ReportError(ex)
                    End Try

                    Return cellText.ToString
                End Get
            End Property

            ''' <summary>
            ''' Creates a new cell with one text object
            ''' </summary>
            ''' <param name="inText">The text to add to the cell</param>
            Public Sub New(ByVal inText As String)
                Elements.Add(New Text(inText))
            End Sub

            ''' <summary>
            ''' Creates a new cell with specified Element object
            ''' </summary>
            Public Sub New(inElement As Element)
                ' The element's Index is reassigned to its position in this cell.
                Elements.Add(inElement)
            End Sub

            ''' <summary>
            ''' Creates a new cell with specified Element array
            ''' </summary>
            Public Sub New(inElements As Element())
                For Each elem In inElements
                    Elements.Add(elem)
                Next
            End Sub
        End Class

        ''' <summary>
        ''' A table row with a height and its cells; it relays cell events to the RowCollection that
        ''' holds it.
        ''' </summary>
        Public Class Row
            Event CellValueChanged(ByVal sender As Cell)
            Event CellAdded(ByVal c As Cell)

            Public Cells As New CellCollection
            Public Parent As RTF.Table

            Public Height As Integer = 50
            Public Sub New()
                ' Set before any cell is added, because CellCollection.Add copies this Parent onto
                ' each cell.
                Cells.Parent = Me
                AddHandler Cells.CellValueChanged, AddressOf Cell_ValueChanged
                AddHandler Cells.CellAdded, AddressOf NewCellAdded
            End Sub

            Private Sub Cell_ValueChanged(ByVal sender As Cell)
                RaiseEvent CellValueChanged(sender)
            End Sub
            Private Sub NewCellAdded(ByVal c As Cell)
                RaiseEvent CellAdded(c)
            End Sub
        End Class
    End Class

    ''' <summary>
    ''' Embeds a picture as a Windows metafile: the image is redrawn into an enhanced metafile,
    ''' converted to WMF bits and written as hex. Pixel sizes are converted at a fixed 96 dpi.
    ''' </summary>
    Public Class Image
        Inherits RTF.Element

        ''' <summary>
        ''' The image's pixel size, copied from it when Image is set.
        ''' </summary>
        Public Width As Integer = 10
        Public Height As Integer = 10

        ''' <summary>
        ''' The display size in twips, computed once in SetResolutionSettings when the image is
        ''' assigned.
        ''' </summary>
        Private twWidth As Integer = 10
        Private twHeight As Integer = 10

        Private Const HORZSIZE As Long = 4
        Private Const VERTSIZE As Long = 6
        Private Const HORZRES As Long = 8
        Private Const VERTRES As Long = 10

        Private xDpi As Integer = 96
        Private yDpi As Integer = 96
        Private screenHSize As Long = 0
        Private screenVSize As Long = 0
        Private screenHRes As Long = 0
        Private screenVRes As Long = 0

        Private meImage As System.Drawing.Image = Nothing

        Public Sub New(ByVal inImage As System.Drawing.Image)
            Me.Image = inImage
        End Sub

        ''' <summary>
        ''' Setting Nothing is ignored, so the previous image and sizes remain. New(Nothing)
        ''' therefore leaves no image, and AddRTF writes nothing.
        ''' </summary>
        Public Property Image() As System.Drawing.Image
            Get
                Return meImage
            End Get
            Set(ByVal value As System.Drawing.Image)
                If Not value Is Nothing Then
                    meImage = value
                    Width = meImage.Width
                    Height = meImage.Height
                    SetResolutionSettings(meImage)
                End If
            End Set
        End Property
        ''' <summary>
        ''' The goal size comes from the pixel size: a 192-pixel-wide image is 2 inches at 96 dpi,
        ''' so twWidth is 2 × Screen.TWIPS_PER_INCH.
        ''' </summary>
        Private Sub SetResolutionSettings(ByVal inImage As System.Drawing.Image)
            Try
                twWidth = GetWidth2(Width)
                twHeight = GetHeight2(Height)
                screenHRes = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
                screenVRes = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
                screenHSize = CType((screenHRes * 35.26F), Long)
                screenVSize = CType((screenVRes * 35.26F), Long)
            Catch ex As Exception
                Common.Diagnostics.ErrorReporting.ReportError(ex)
            End Try
        End Sub

        ''' <summary>
        ''' \wmetafile8 declares WMF data with mapping mode 8, the same mode passed to
        ''' GdipEmfToWmfBits. \picw and \pich carry the picture's size converted through
        ''' HMM_PER_INCH, while \picwgoal and \pichgoal carry the display size in twips.
        ''' </summary>
        Public Overrides Sub AddRTF(ByVal rtfText As StringBuilder)
            If Image() Is Nothing Then Exit Sub

            rtfText.Append("{\pict\wmetafile8" & Environment.NewLine)
            rtfText.Append("\picw" & GetWidth1(Image.Width).ToString & Environment.NewLine)
            rtfText.Append("\pich" & GetHeight1(Image.Height).ToString & Environment.NewLine)
            rtfText.Append("\picwgoal" & twWidth.ToString & Environment.NewLine)
            rtfText.Append("\pichgoal" & twHeight.ToString & Environment.NewLine)

            ' The hex is appended as one unbroken run of digits.
            AddImageHex(Image, rtfText)
            rtfText.Append(Environment.NewLine)
            rtfText.Append("}" & Environment.NewLine)
        End Sub

        Public Overrides ReadOnly Property RTF() As String
            Get
                Dim rText As New System.Text.StringBuilder
                AddRTF(rText)
                Return rText.ToString
            End Get
        End Property

        ''' <summary>
        ''' Converts pixels to inches at 96 dpi, then scales by Screen's constant. CInt rounds to
        ''' the nearest integer, sending halves to the even one.
        ''' </summary>
        Private Function GetWidth1(ByVal inWidth As Integer) As Integer
            Return CInt((inWidth / xDpi) * Screen.HMM_PER_INCH)
        End Function
        Private Function GetHeight1(ByVal inHeight As Integer) As Integer
            Return CInt((inHeight / yDpi) * Screen.HMM_PER_INCH)
        End Function
        Private Function GetWidth2(ByVal inWidth As Integer) As Integer
            Return CInt((inWidth / xDpi) * Screen.TWIPS_PER_INCH)
        End Function
        Private Function GetHeight2(ByVal inHeight As Integer) As Integer
            Return CInt((inHeight / yDpi) * Screen.TWIPS_PER_INCH)
        End Function

        ''' <summary>
        ''' Each byte becomes two uppercase hex digits, so 10 is written "0A".
        ''' </summary>
        Private Sub AddImageHex(ByVal inImage As System.Drawing.Image, ByVal inText As System.Text.StringBuilder)
            Try
                ' Failures are reported and leave the picture group with no data.
                Dim byteArr() As Byte = GetMetaBytes(inImage)
                For i As Integer = 0 To byteArr.Length - 1
                    inText.Append(String.Format("{0:X2}", byteArr(i)))
                Next
            Catch ex As Exception
                Common.Diagnostics.ErrorReporting.ReportError(ex)
            End Try
        End Sub
        ''' <summary>
        ''' The screen device context is needed only while the metafile is constructed. The image is
        ''' then drawn at its own pixel size, and disposing metaG ends the recording before
        ''' GetHenhmetafile takes the handle. That handle is released separately with
        ''' DeleteEnhMetaFile.
        ''' </summary>
        Private Function GetMetaBytes(ByVal inImage As System.Drawing.Image) As Byte()
            Dim screenG As Graphics = Graphics.FromHwnd(IntPtr.Zero)
            Dim hdc As IntPtr = screenG.GetHdc
            Dim mStream As New IO.MemoryStream
            ' The screen's device context serves as the reference device for recording; an
            ' indexed-pixel image, such as a GIF, has none of its own. GetHdc must be paired with
            ' ReleaseHdc before the Graphics is disposed.
            Dim metaF As New System.Drawing.Imaging.Metafile(mStream, hdc)
            screenG.ReleaseHdc()
            screenG.Dispose()

            Dim metaG As Graphics = Graphics.FromImage(metaF)
            metaG.DrawImage(inImage, New Rectangle(0, 0, inImage.Width, inImage.Height))
            metaG.Dispose()

            Dim mfHeader As IntPtr = metaF.GetHenhmetafile
            ' The first call, with a zero size and no buffer, returns the number of bytes needed;
            ' the second call fills a buffer of exactly that size. 8 is the mapping mode.
            Dim bitsize As Integer = Common.WindowsAPI.GdiPlus.GdipEmfToWmfBits(mfHeader, 0, Nothing, 8, Common.WindowsAPI.Constants.EmfToWmfBitsFlags.EmfToWmfBitsFlagsDefault)
            ' VB array bounds are inclusive, so bits(bitsize - 1) holds exactly bitsize bytes.
            Dim bits(bitsize - 1) As Byte
            Common.WindowsAPI.GdiPlus.GdipEmfToWmfBits(mfHeader, bitsize, bits, 8, Common.WindowsAPI.Constants.EmfToWmfBitsFlags.EmfToWmfBitsFlagsDefault)
            Common.WindowsAPI.Gdi32.DeleteEnhMetaFile(mfHeader)

            metaF.Dispose()
            mStream.Close()
            metaF = Nothing
            mStream = Nothing

            Return bits
        End Function
    End Class

    ''' <summary>
    ''' Holds the top-level elements and the colour table they share. The table persists across
    ''' reads of RTF, so colour indices stay the same from one call to the next.
    ''' </summary>
    Public Class Document
        Public Elements As New ElementCollection
        Public ColorTable As New RTF.ColorTable

        Public Property RTF() As String
            Get
                ' The header fixes code page 1252 and a single font, Verdana as \f0. Text elements
                ' select no font, so all their text uses it.
                Dim rTextBuilder As New StringBuilder("{\rtf1\ansi\ansicpg1252\deff0{\fonttbl{\f0\fnil\fcharset0 Verdana;}}")
                ' Colours must be registered before any element is written: ColorTable.Add stores
                ' each colour's index on the colour object, and Text.AddRTF reads that index for
                ' \cf and \highlight. A colour equal to one already in the table receives the
                ' existing index.
                For Each el In Elements.Values
                    For Each clr In el.Colors.Values
                        ColorTable.Add(clr)
                    Next
                Next

                ' The colour table has to come before the body that refers to it.
                rTextBuilder.Append(Environment.NewLine & ColorTable.RTF)
                ' Elements are written by Index, which is their order of addition.
                For i As Integer = 1 To Elements.Count
                    For Each el In Elements.Values
                        If el.Index = i Then
                            el.AddRTF(rTextBuilder)
                            Exit For
                        End If
                    Next
                Next

                ' The final \par closes the last paragraph before the document group ends.
                rTextBuilder.Append("\par }")
                Return rTextBuilder.ToString
            End Get
            Set(ByVal value As String)
                ' Setting replaces the whole model. The Text elements that result keep only bold,
                ' colour, size, highlight and paragraph marks.
                Me.Elements.Clear()
                Me.ColorTable.Clear()
                AddElements(value)
            End Set
        End Property

        ''' <summary>
        ''' The colour table is read first, so cf and highlight numbers in the body resolve to the
        ''' same colour objects. ColorTable.Add renumbers them 1, 2, ... in the order found, which
        ''' matches RTF numbering after the automatic entry 0.
        ''' </summary>
        Private Sub AddElements(ByVal inRTF As String)
            Dim txtObjects As Dictionary(Of Integer, RTF.Parser.TextObject)
            Dim ctTable As RTF.ColorTable = Common.Data.RTF.Parser.GetColorTable(inRTF)

            For Each c As RTF.Color In ctTable.Values
                Me.ColorTable.Add(c)
            Next

            txtObjects = Common.Data.RTF.Parser.Parse(inRTF)
            For i As Integer = 1 To txtObjects.Count
                Dim txtObj As RTF.Parser.TextObject = txtObjects(i)
                Dim txtElem As New RTF.Text(txtObj.Text)
                ' Options are the control words in force for this run; their names are compared in
                ' lower case.
                For Each op In txtObj.Options
                    Dim opObj As RTF.Parser.OpObject = op.Value
                    Dim opName As String = opObj.Name.ToLower.Trim
                    Dim clr As RTF.Color = Color.Black
                    If opName = "b" Then
                        ' \b alone is stored with Value -1 and turns bold on. \b0 has Value 0 and
                        ' leaves bold at its default of off.
                        If opObj.Value = -1 Then
                            txtElem.Bold = True
                        End If
                    ElseIf opName = "cf" Then
                        ' Index 0, or an index not in the table, gives a new black colour. A
                        ' colour that is found is the colour table's own object, and the Color
                        ' setter retags it.
                        If (Me.ColorTable.ContainsIndex(opObj.Value) And opObj.Value <> 0) Then
                            clr = Me.ColorTable.Color(opObj.Value)
                        End If
                        txtElem.Color = clr
                    ElseIf opName = "fs" Then
                        ' \fs counts half-points: \fs24 gives a FontSize of 12, which is stored
                        ' back as 24 and written as \fs24.
                        txtElem.FontSize = CSng(opObj.Value / 2)
                    ElseIf opName = "highlight" Then
                        If (Me.ColorTable.ContainsIndex(opObj.Value) And opObj.Value <> 0) Then
                            clr = Me.ColorTable.Color(opObj.Value)
                        Else
                            clr = Color.White
                        End If
                        txtElem.Highlight = clr
                    ElseIf opName = "par" Then
                        ' Each pending \par adds one line break before the run, so "\par\par x"
                        ' gives two.
                        txtElem.Text = Environment.NewLine & txtElem.Text
                    End If
                Next

                Me.Elements.Add(txtElem)
            Next
        End Sub

        ''' <summary>
        ''' Writes the generated RTF with File.WriteAllText's default encoding, replacing any
        ''' existing file.
        ''' </summary>
        Public Sub Save(ByVal inPath As String)
            IO.File.WriteAllText(inPath, RTF)
        End Sub
    End Class

    ''' <summary>
    ''' Formatting shared by every element kind. Font size is held in half-points, as RTF's \fs
    ''' expects; the default of 18 means 9 points.
    ''' </summary>
    Public MustInherit Class Element
        Public Name As String = ""
        Public Colors As New ColorCollection

        ''' <summary>
        ''' Set by ElementCollection.Add, and decides the order of output.
        ''' </summary>
        Public Index As Integer = 0
        Public Bold As Boolean = False
        Public Italic As Boolean = False
        Public Unterlined As Boolean = False
        ''' <summary>
        ''' -1 means no \sl word is written.
        ''' </summary>
        Public LineSpace As Integer = -1
        Protected meFontSize As Integer = 18
        ''' <summary>
        ''' The setter rounds to whole half-points with CInt: 10.25 becomes 20.5, which rounds to 20
        ''' (half to even), and reads back as 10.
        ''' </summary>
        Public Property FontSize() As Single
            Get
                Return CSng(meFontSize / 2)
            End Get
            Set(ByVal value As Single)
                meFontSize = CInt(value * 2)
            End Set
        End Property

        Public MustOverride ReadOnly Property RTF() As String
        Public Overloads MustOverride Sub AddRTF(ByVal rtfText As System.Text.StringBuilder)
    End Class

    ''' <summary>
    ''' Add sets an element's Index to Count + 1 and uses it as the key. Adding the same element to
    ''' a second collection therefore changes its Index.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class ElementCollection
        Inherits Dictionary(Of Integer, Element)

        Public Overloads Sub Add(ByVal inElement As Element)
            inElement.Index = Me.Count + 1
            MyBase.Add(inElement.Index, inElement)
        End Sub

        ''' <summary>
        ''' Returns the smallest positive key not yet used, as a string: with keys 1, 2 and 3 it
        ''' gives "4". It returns "" only if every key up to Integer.MaxValue is taken.
        ''' </summary>
        Public Function GetNewName() As String
            For i As Long = 1 To Integer.MaxValue
                If Not Me.ContainsKey(CInt(i.ToString)) Then
                    Return i.ToString
                End If
            Next
            Return ""
        End Function
    End Class

    ''' <summary>
    ''' The keys are the RTF.Color objects themselves, and Color does not override equality, so two
    ''' objects with the same RGB values are separate entries. Add ignores an object that is already
    ''' present.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class ColorCollection
        Inherits Dictionary(Of Color, Color)

        Public Overloads Sub Add(ByVal inColor As Color)
            If Not ContainsKey(inColor) Then
                MyBase.Add(inColor, inColor)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Keyed by System.Drawing.Color, so RTF.Color objects with an equal ColorObject share one
    ''' entry and one index.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class ColorTable
        Inherits Dictionary(Of System.Drawing.Color, RTF.Color)

        ''' <summary>
        ''' Every call writes an index onto the passed object: the existing entry's index for a
        ''' known colour, otherwise Count + 1. The first colour gets 1, because 0 is the automatic
        ''' entry written as the leading ";".
        ''' </summary>
        Public Overloads Sub Add(ByVal inColor As Color)
            If ContainsKey(inColor.ColorObject) Then
                inColor.Index = MyBase.Item(inColor.ColorObject).Index
            Else
                inColor.Index = MyBase.Count + 1
                MyBase.Add(inColor.ColorObject, inColor)
            End If
        End Sub

        ''' <summary>
        ''' Searches the entries one by one for the given index.
        ''' </summary>
        Public Function ContainsIndex(ByVal index As Integer) As Boolean
            For Each c As Color In Me.Values
                If c.Index = index Then
                    Return True
                End If
            Next

            Return False
        End Function

        ''' <summary>
        ''' Returns the entry with that index, or a new Black with Index 0 when none matches.
        ''' </summary>
        Default Public Overloads ReadOnly Property Color(ByVal index As Integer) As Color
            Get
                For Each c As Color In Values
                    If c.Index = index Then
                        Return c
                    End If
                Next

                Return Common.Data.RTF.Color.Black
            End Get
        End Property

        ''' <summary>
        ''' Returns -1 when no entry has that colour.
        ''' </summary>
        Public Function GetColorIndex(ByVal inClr As System.Drawing.Color) As Integer
            For Each c As Color In Values
                If c.ColorObject = inClr Then
                    Return c.Index
                End If
            Next

            Return -1
        End Function

        ''' <summary>
        ''' Entries are written in index order after the empty automatic entry: red at 1 and blue at
        ''' 2 give "{\colortbl;\red255\green0\blue0;\red0\green0\blue255;}".
        ''' </summary>
        Public ReadOnly Property RTF() As String
            Get
                Dim tableText As String = "{\colortbl;"
                For i As Integer = 1 To Me.Count
                    For Each c As Color In Me.Values
                        If c.Index = i Then
                            tableText &= GetRGB(c.ColorObject)
                            Exit For
                        End If
                    Next
                Next
                tableText &= "}"

                Return tableText
            End Get
        End Property
        Private Function GetRGB(ByVal inColor As System.Drawing.Color) As String
            Return "\red" & inColor.R.ToString & "\green" & inColor.G.ToString & "\blue" & inColor.B.ToString & ";"
        End Function
    End Class

    ''' <summary>
    ''' Wraps a System.Drawing.Color with its colour-table Index and a Tag, which Text uses to tell
    ''' the foreground colour (1) from the highlight (2).
    ''' </summary>
    Public Class Color
        Public ColorObject As System.Drawing.Color = Drawing.Color.Black
        Public Index As Integer = 0

        Public Tag As Integer = 0

        Public Sub New(ByVal inColor As System.Drawing.Color)
            ColorObject = inColor
        End Sub
        Public Sub New(ByVal inColor As System.Drawing.Color, ByVal inIndex As Integer)
            ColorObject = inColor
            Index = inIndex
        End Sub

        ''' <summary>
        ''' Each of these shared properties returns a new object on every call, so changing its
        ''' Index or Tag affects only that one instance.
        ''' </summary>
        Public Shared ReadOnly Property Black() As Color
            Get
                Return New Color(Drawing.Color.Black)
            End Get
        End Property
        Public Shared ReadOnly Property White() As Color
            Get
                Return New Color(Drawing.Color.White)
            End Get
        End Property
        Public Shared ReadOnly Property Red() As Color
            Get
                Return New Color(Drawing.Color.Red)
            End Get
        End Property
        Public Shared ReadOnly Property Blue() As Color
            Get
                Return New Color(Drawing.Color.Blue)
            End Get
        End Property
        Public Shared ReadOnly Property Green() As Color
            Get
                Return New Color(Drawing.Color.Green)
            End Get
        End Property
        Public Shared ReadOnly Property Brown() As Color
            Get
                Return New Color(Drawing.Color.Brown)
            End Get
        End Property
        Public Shared ReadOnly Property Gold() As Color
            Get
                Return New Color(Drawing.Color.Gold)
            End Get
        End Property
        Public Shared ReadOnly Property Yellow() As Color
            Get
                Return New Color(Drawing.Color.Yellow)
            End Get
        End Property

        Public Shared ReadOnly Property Transparent() As Color
            Get
                Return New Color(System.Drawing.Color.Transparent)
            End Get
        End Property
    End Class

    Public Class Parser
        Public Enum SearchDirection
            forward = 1
            backward = 2
        End Enum

        ''' <summary>
        ''' One text run: its text with CR, LF and tab removed, the control words in force, and its
        ''' start and end offsets in the text left after RemoveBlocks.
        ''' </summary>
        Public Class TextObject
            Public Id As Integer = 0
            Public Text As String = ""
            Public Options As New Dictionary(Of Integer, OpObject)
            Public StartPos As Integer = 0
            Public EndPos As Integer = 0
        End Class
        ''' <summary>
        ''' A control word split into a name and a number; Value is -1 when no number was written.
        ''' </summary>
        Public Class OpObject
            Public Id As Integer
            Public Name As String = ""
            Public Value As Integer = 0
        End Class

        ''' <summary>
        ''' Returns the runs keyed 1, 2, ... in document order. An exception is reported, and the
        ''' runs found up to that point are kept.
        ''' </summary>
        Public Shared Function Parse(ByVal inText As String) As Dictionary(Of Integer, TextObject)
            ' The font table, colour table, first table-row group, style sheet, document info and
            ' groups marked \* are cut from this local copy first, so their control words, names
            ' and ";" separators do not become text runs. inText is ByVal, so the caller's string is
            ' untouched.
            RTF.Parser.RemoveBlocks(inText)

            ' opList is the formatting in force while scanning, and each run records a snapshot of
            ' it.
            Dim objList As New Dictionary(Of Integer, TextObject)
            Dim chars() As Char = inText.ToCharArray
            Dim testChar As Char
            Dim inText_ As Boolean = False
            Dim inOp_ As Boolean = False
            Dim ops As String = ""
            Dim rtfText As String = ""
            Dim opStart As Integer = 0
            ' -99 marks that no run is open.
            Dim txtStart As Integer = -99
            Dim opList As New Dictionary(Of Integer, RTF.Parser.OpObject)
            ' The formatting in force at each open brace, without its paragraph marks.
            Dim groupOps As New Stack(Of List(Of RTF.Parser.OpObject))
            Dim potentialOp As Boolean = False

            Try
                ' Example: "{\b Hi\b0  there}" gives "Hi" with b = -1 and " there" with b = 0. The
                ' first space after a control word ends the word and is dropped, while a later
                ' space opens or continues a run.
                For i As Integer = 0 To chars.Length - 1
                    testChar = chars(i)
                    ' A backslash followed by an apostrophe is a hex escape (\'xx), one followed by
                    ' u and a number a character (\uN?). It stays in the text run instead of
                    ' starting a control word, and opens the run at its backslash where none is
                    ' open; ConvertToNonRTF decodes such escapes.
                    If testChar.ToString = "\" Then
                        potentialOp = True
                        If (i + 1) <= chars.Length - 1 Then
                            If chars(i + 1).ToString = "'" OrElse (chars(i + 1).ToString = "u" AndAlso (i + 2) <= chars.Length - 1 AndAlso (Char.IsDigit(chars(i + 2)) OrElse chars(i + 2).ToString = "-")) Then
                                potentialOp = False
                            End If
                        End If

                        If potentialOp = True Then
                            ' A control word ends any open run, so the run is recorded with the
                            ' options that were in force before this word.
                            If inText_ = True Then
                                rtfText = New String(chars, txtStart, i - txtStart)
                                AddTextObjToList(objList, rtfText, opList, txtStart, i)
                                txtStart = -99
                            End If

                            ' A backslash straight after another control word ends that word, so
                            ' "\b\i" gives two options.
                            If inOp_ Then
                                ops = New String(chars, opStart, i - opStart)
                                AddToOpList(opList, ops)
                            End If

                            inText_ = False
                            inOp_ = True
                            opStart = i
                        ElseIf Not inText_ Then
                            If inOp_ Then
                                ops = New String(chars, opStart, i - opStart)
                                AddToOpList(opList, ops)
                            End If
                            inOp_ = False
                            inText_ = True
                            txtStart = i
                        End If
                    ElseIf testChar.ToString = " " Or _
                        Convert.ToInt32(testChar) = 13 Or _
                        Convert.ToInt32(testChar) = 10 Then

                        ' A space, CR or LF ends a control word and is dropped along with it.
                        ' Outside a control word, it opens or continues a run.
                        If inOp_ Then
                            ops = New String(chars, opStart, i - opStart)
                            AddToOpList(opList, ops)
                        Else
                            inText_ = True
                            If txtStart = -99 Then txtStart = i
                        End If
                        inOp_ = False
                    ElseIf testChar.ToString = "{" Then
                        ' Braces close any open run or control word. An open brace keeps the
                        ' formatting in force, and its closing brace restores it, so formatting set
                        ' inside a group ends with the group.
                        If inText_ Then
                            rtfText = New String(chars, txtStart, i - txtStart)
                            AddTextObjToList(objList, rtfText, opList, txtStart, i)
                            txtStart = -99
                        End If
                        If inOp_ Then
                            ops = New String(chars, opStart, i - opStart)
                            AddToOpList(opList, ops)
                        End If

                        inText_ = False
                        txtStart = -99
                        inOp_ = False
                        ' An escaped brace (\{) opens no group.
                        If i = 0 OrElse chars(i - 1) <> "\"c Then groupOps.Push(opList.Values.Where(Function(o) o.Name.Trim.ToLower <> "par").ToList)
                    ElseIf testChar.ToString = "}" Then
                        If inText_ Then
                            rtfText = New String(chars, txtStart, i - txtStart)
                            AddTextObjToList(objList, rtfText, opList, txtStart, i)
                            txtStart = -99
                        End If
                        If inOp_ Then
                            ops = New String(chars, opStart, i - opStart)
                            AddToOpList(opList, ops)
                        End If

                        inText_ = False
                        txtStart = -99
                        inOp_ = False
                        ' Paragraph marks still waiting for a run stay for the run after the group.
                        If groupOps.Count > 0 AndAlso (i = 0 OrElse chars(i - 1) <> "\"c) Then
                            For Each o In opList.Values.Where(Function(op) op.Name.Trim.ToLower <> "par").ToList
                                opList.Remove(o.Id)
                            Next
                            For Each o In groupOps.Pop
                                opList.Add(o.Id, o)
                            Next
                        End If
                    Else
                        ' Any other character belongs to the open control word if there is one,
                        ' and otherwise opens or continues a run.
                        If Not inOp_ Then
                            inText_ = True
                            If txtStart = -99 Then txtStart = i
                        End If
                    End If
                Next

                ' A run still open at the end is recorded up to the last character.
                If inText_ Then
                    rtfText = New String(chars, txtStart, chars.Length - txtStart)
                    AddTextObjToList(objList, rtfText, opList, txtStart, chars.Length)
                End If
            Catch ex As Exception
                Common.Diagnostics.ErrorReporting.ReportError(ex)
            End Try

            TrimEnd(objList)

            Return objList
        End Function
        ''' <summary>
        ''' Walks down from the highest key and removes runs that are empty or only white space,
        ''' stopping at the first run with visible text: runs "Hi", " " and "" leave only "Hi".
        ''' </summary>
        Private Shared Sub TrimEnd(ByRef objList As Dictionary(Of Integer, TextObject))
            Dim length As Integer = objList.Count

            For i As Integer = objList.Count To 0 Step -1
                If objList.ContainsKey(i) Then
                    If objList.Item(i).Text.Trim.Length <> 0 Then
                        Exit For
                    Else
                        objList.Remove(i)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' FindBlock returns the whole {\colortbl ...} group. The first ";" ends the automatic
        ''' entry, which is skipped, and the text between each later pair of ";" is one colour, so
        ''' "{\colortbl ;\red255\green0\blue0;}" gives red at index 1.
        ''' </summary>
        Public Shared Function GetColorTable(ByVal inText As String) As RTF.ColorTable
            Dim p1 As Integer = 0
            Dim p2 As Integer = 0
            Dim ctChars() As Char
            Dim ctTest As Char
            Dim colorTable As New RTF.ColorTable
            Dim attributeCount As Integer = 0
            Dim rgbText As String = ""

            If RTF.Parser.FindBlock(inText, "colortbl", p1, p2) Then
                ctChars = inText.Substring(p1, p2 - p1).ToCharArray
                For j As Integer = 0 To ctChars.Length - 1
                    ctTest = ctChars(j)
                    If ctTest.ToString = ";" Then
                        attributeCount += 1
                        ' p2 takes the start of the entry just ended, and p1 the start of the next
                        ' one.
                        p2 = p1
                        p1 = j + 1
                        If attributeCount > 1 Then
                            rgbText = New String(ctChars, p2, p1 - p2 - 1)
                            colorTable.Add(GetColor(rgbText))
                        End If
                    ElseIf ctTest.ToString = "}" Then
                        If j - p1 > 1 Then
                            rgbText = New String(ctChars, p1, j - p1 - 1)
                            colorTable.Add(GetColor(rgbText))
                        End If
                    End If
                Next
            End If

            Return colorTable
        End Function
        ''' <summary>
        ''' Splits on backslashes and reads the number after red, green or blue, matching those
        ''' names case-insensitively. A missing component stays 0, so "\red255\blue0" gives (255, 0,
        ''' 0).
        ''' </summary>
        Private Shared Function GetColor(ByVal inRgb As String) As RTF.Color
            Dim rgbStrings() As String = inRgb.Split(CChar("\"))
            Dim red As Integer = 0, green As Integer = 0, blue As Integer = 0

            For Each s As String In rgbStrings
                If s.Trim.Length > 0 Then
                    If s.StartsWith("red", StringComparison.OrdinalIgnoreCase) Then
                        red = Convert.ToInt32(s.Substring(3))
                    ElseIf s.StartsWith("green", StringComparison.OrdinalIgnoreCase) Then
                        green = Convert.ToInt32(s.Substring(5))
                    ElseIf s.StartsWith("blue", StringComparison.OrdinalIgnoreCase) Then
                        blue = Convert.ToInt32(s.Substring(4))
                    End If
                End If
            Next

            Return New Color(System.Drawing.Color.FromArgb(red, green, blue))
        End Function

        ''' <summary>
        ''' Each named group is removed only once, at its first occurrence.
        ''' </summary>
        Private Shared Sub RemoveBlocks(ByRef inText As String)
            Dim p1 As Integer = 0
            Dim p2 As Integer = 0

            RemoveBlock(inText, "fonttbl")
            RemoveBlock(inText, "colortbl")
            RemoveBlock(inText, "trowd")
            RemoveBlock(inText, "stylesheet")
            RemoveBlock(inText, "info")
            ' Every group marked \* (a destination to skip, such as {\*\generator ...}) goes too.
            Do While FindBlock(inText, "*", p1, p2) AndAlso inText.Substring(p1, 3) = "{\*"
                inText = inText.Substring(0, p1) & inText.Substring(p2)
            Loop
        End Sub
        ''' <summary>
        ''' Cuts the text from the group's opening brace through its closing brace; nothing changes
        ''' when FindBlock fails.
        ''' </summary>
        Public Shared Sub RemoveBlock(ByRef inText As String, ByVal inName As String)
            Dim p1 As Integer = 0
            Dim p2 As Integer = 0

            If RTF.Parser.FindBlock(inText, inName, p1, p2) Then
                Dim s1 As String = inText.Substring(0, p1)
                Dim s2 As String = inText.Substring(p2)
                inText = s1 & s2
            End If
        End Sub

        ''' <summary>
        ''' Finds the first place "\" &amp; inName occurs, case-insensitively. For
        ''' "{\rtf1{\fonttbl{\f0 Verdana;}}text}" and "fonttbl", p1 becomes 6 and p2 becomes 30, and
        ''' cutting that span leaves "{\rtf1text}". p1 moves to the nearest "{" before the name even
        ''' when no closing brace is found. Returns True only when the closing brace was found.
        ''' </summary>
        Public Shared Function FindBlock(ByVal inText As String, ByVal inName As String, ByRef p1 As Integer, ByRef p2 As Integer) As Boolean
            Dim rtfChars() As Char = inText.ToCharArray
            Dim outFound As Boolean
            Dim testChar As Char
            Dim bracketCount As Integer = 0

            p1 = inText.IndexOf("\" & inName, 0, StringComparison.OrdinalIgnoreCase)

            If p1 > -1 Then
                ' Braces opened after the name are counted so their closing braces are skipped;
                ' the first unmatched "}" closes the enclosing group.
                For j As Integer = p1 To rtfChars.Length - 1
                    testChar = rtfChars(j)
                    If testChar.ToString = "{" Then
                        bracketCount += 1
                    ElseIf testChar.ToString = "}" Then
                        If bracketCount = 0 Then
                            p2 = j + 1
                            outFound = True
                            Exit For
                        Else
                            bracketCount -= 1
                        End If
                    End If
                Next

                For j As Integer = p1 To 0 Step -1
                    testChar = rtfChars(j)
                    If testChar.ToString = "{" Then
                        p1 = j
                        Exit For
                    End If
                Next
            End If

            Return outFound
        End Function

        ''' <summary>
        ''' Records a run together with a snapshot of the options in force, then clears the pending
        ''' paragraph marks from opList.
        ''' </summary>
        Private Shared Sub AddTextObjToList(ByVal inDict As Dictionary(Of Integer, TextObject), ByVal inText As String, ByVal opList As Dictionary(Of Integer, OpObject), ByVal startPos As Integer, ByVal endpos As Integer)
            Dim txtObj As New RTF.Parser.TextObject
            Dim opObj As New RTF.Parser.OpObject

            ' CR and LF are line breaks in the RTF source, not text; paragraph breaks come from
            ' \par instead. Tabs are removed as well.
            inText = inText.Replace(Chr(10), "")
            inText = inText.Replace(Chr(13), "")
            inText = inText.Replace(Chr(9), "")

            txtObj.Text = inText
            txtObj.StartPos = startPos
            txtObj.EndPos = endpos
            ' Each run stores the result of Objects.Clone for every option, under the same key it
            ' has in opList.
            For Each op In opList
                txtObj.Options.Add(op.Key, CType(Objects.Clone(op.Value), OpObject))
            Next

            opObj.Name = "par"
            ' Only "par" is dropped once a run is emitted. A paragraph mark applies to the next
            ' run alone, while every other option stays in force until a later control word of the
            ' same name replaces it or its group closes.
            Parser.RemoveExistingOp(opList, opObj)

            Parser.AddToDictionary(inDict, txtObj)
        End Sub
        ''' <summary>
        ''' par entries accumulate, each under its own Id. Any other word replaces the earlier word
        ''' of the same name and takes over its key: with {1: b, 2: fs24}, "\fs20" is stored under
        ''' 2.
        ''' </summary>
        Private Shared Sub AddToOpList(ByVal opList As Dictionary(Of Integer, OpObject), ByVal op As String)
            Try
                Dim opObj As RTF.Parser.OpObject = RTF.Parser.GetOpObject(op)
                ' One past the highest key: once a "par" has left the middle of the list, Count + 1
                ' can be a key still in use.
                opObj.Id = If(opList.Count = 0, 1, opList.Keys.Max + 1)

                If opObj.Name.Trim.ToLower = "par" Then
                Else
                    RemoveExistingOp(opList, opObj)
                End If

                opList.Add(opObj.Id, opObj)
            Catch ex As Exception
                Common.Diagnostics.ErrorReporting.ReportError(ex)
            End Try
        End Sub
        ''' <summary>
        ''' Ids are collected first because a Dictionary cannot change while it is enumerated. The
        ''' passed op takes the Id of the last entry removed, which is how a replacement keeps its
        ''' key. Names are compared case-insensitively.
        ''' </summary>
        Private Shared Sub RemoveExistingOp(ByVal opList As Dictionary(Of Integer, OpObject), ByVal op As OpObject)
            Dim removedIds As New ArrayList
            For Each opO In opList.Values
                If opO.Name.ToLower.Equals(op.Name.ToLower) Then
                    removedIds.Add(opO.Id)
                End If
            Next

            For Each i As Integer In removedIds
                opList.Remove(i)
                op.Id = i
            Next
        End Sub

        ''' <summary>
        ''' The name is the text between the backslash and the first digit from which the rest
        ''' parses as an integer: "\fs24" gives fs and 24, "\b0" gives b and 0, and "\par" gives par
        ''' and -1.
        ''' </summary>
        Private Shared Function GetOpObject(ByVal op As String) As RTF.Parser.OpObject
            Dim opChars() As Char = op.ToCharArray
            Dim testAsc As Integer = 0
            Dim hasNumber As Boolean = False
            Dim opObj As New RTF.Parser.OpObject
            Dim inte As Integer

            For i As Integer = 0 To opChars.Length - 1
                testAsc = Convert.ToInt32(opChars(i))
                If testAsc > 47 And testAsc < 58 Then
                    If Integer.TryParse(New String(opChars, i, opChars.Length - i), inte) Then
                        opObj.Name = New String(opChars, 1, i - 1)
                        opObj.Value = inte
                        hasNumber = True
                        Exit For
                    End If
                End If
            Next

            If Not hasNumber Then
                opObj.Name = New String(opChars, 1, opChars.Length - 1)
                opObj.Value = -1
            End If

            Return opObj
        End Function

        ''' <summary>
        ''' Ids run 1, 2, 3 ... in order of creation; TrimEnd and AddElements both walk the keys in
        ''' that range.
        ''' </summary>
        Private Shared Sub AddToDictionary(ByRef inDict As Dictionary(Of Integer, TextObject), ByRef inItem As TextObject)
            inItem.Id = inDict.Count + 1
            inDict.Add(inItem.Id, inItem)
        End Sub

        ''' <summary>
        ''' Compares the trimmed sPar, case-insensitively, against each position from startPos,
        ''' stepping one at a time forwards or backwards. On a match, outPos is set to the match's
        ''' start and True is returned; otherwise outPos is untouched and the result is False. Going
        ''' forwards, the last position tried is the one where sPar just fits. inRTF is passed ByRef
        ''' but is not changed.
        ''' </summary>
        Public Shared Function FindParameter(ByRef inRTF As String, ByVal sPar As String, ByVal startPos As Integer, ByVal d As SearchDirection, ByRef outPos As Integer) As Boolean
            Dim chars() As Char = inRTF.ToCharArray
            Dim rText As String = ""
            Dim finish As Integer = 0
            Dim step_ As Integer = 0
            Dim retVal As Boolean = False

            sPar = sPar.Trim
            ' finish is the last position where sPar can start.
            If d = SearchDirection.forward Then
                finish = chars.Length - sPar.Length
                step_ = 1
            ElseIf d = SearchDirection.backward Then
                finish = 0
                step_ = -1
            End If

            For i As Integer = startPos To finish Step step_
                rText = ""
                For j As Integer = i To i + sPar.Length - 1
                    rText &= chars(j)
                Next
                If rText.ToLower.Equals(sPar.ToLower) Then
                    outPos = i
                    retVal = True
                    Exit For
                End If
            Next

            Return retVal
        End Function
    End Class
#End Region

End Class
End Namespace
