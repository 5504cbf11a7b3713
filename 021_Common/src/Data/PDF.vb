Imports Common.Tools

Namespace Data
''' <summary>
''' Container for the byte-level DocumentParser, the object model (ObjectCollection, [Object],
''' Stream and the option and stream collections), StreamDecoder and the filter-name lookups, all
''' nested here so that outside code refers to them as PDF.Xxx.
''' </summary>
Public Class PDF
    ''' <summary>
    ''' Finds everything by searching the raw bytes for keyword patterns in file order.
    ''' </summary>
    Public Class DocumentParser
        ''' <summary>
        ''' Each pass walks every object and depends on the passes before it. The filter type comes
        ''' from the options, and decoding needs the streams, the filter type and the options (for
        ''' CCITT width and height). Reordering the calls leaves StreamFilterType at notSet or the
        ''' stream collections empty when decoding runs. The returned collection is keyed 1..n in
        ''' the order the objects appear in the bytes, not by PDF object number.
        ''' </summary>
        Public Shared Function GetObjectList(inByte() As Byte) As ObjectCollection
            'Create Object-List
            Dim lst As ObjectCollection = ReadObjects(inByte)
            'Add Options/Parameters to object list
            AddOptions(lst)
            'Set filter-Type
            SetStreamFilterType(lst)
            'Add streams to object list
            AddStreams(lst)
            'Decode stream
            DecodeStreams(lst)
            Return lst
        End Function

        Private Shared Sub SetStreamFilterType(objList As ObjectCollection)
            For Each obj As [Object] In objList.Values
                ' GetFilterName returns "" when there is no usable Filter entry; GetFilterType
                ' then matches nothing, so the object keeps notSet and its streams pass through
                ' Decode unchanged.
                obj.StreamFilterType = FilterKnownNames.GetFilterType(GetFilterName(obj))
            Next
        End Sub

        Private Shared Sub AddOptions(objList As ObjectCollection)
            For Each obj As [Object] In objList.Values
                AddOptions(obj)
            Next
        End Sub

        Private Shared Sub DecodeStreams(ByRef objList As ObjectCollection)
            For Each item As [Object] In objList.Values
                DecodeStreams(item)
            Next
        End Sub

        Private Shared Sub DecodeStreams(ByRef obj As [Object])
            ' All streams of one object are decoded with that object's single filter type and
            ' option set; a failure yields an empty DecodedBytes for that stream, and the other
            ' streams are still processed.
            For Each item As Stream In obj.Streams.Values
                item.DecodedBytes = TryDecodeStream(item.OriginalBytes, obj.StreamFilterType, obj.Options)
            Next
        End Sub

        Private Shared Sub AddStreams(ByRef objList As ObjectCollection)
            For Each item As [Object] In objList.Values
                AddStreams(item)
            Next
        End Sub

        ''' <summary>
        ''' Collects each byte range between a "stream" keyword and the following "endstream", in
        ''' order, into obj.Streams, so the streams are keyed 1, 2, ... within each object.
        ''' </summary>
        Private Shared Sub AddStreams(ByRef obj As [Object])
            Dim bytes() As Byte = obj.Bytes
            Dim startPos As Integer = 0
            Dim endPos As Integer = 0
            Dim newStream As Stream
            Dim byteList() As Byte = {}
            Do Until endPos = -1
                ' startPos points just past the keyword, at the line break that precedes the data.
                startPos = ByteTools.IndexOf(bytes, ByteTools.StoBA("stream"), endPos) + "stream".Length
                If startPos > -1 Then
                    endPos = ByteTools.IndexOf(bytes, ByteTools.StoBA("endstream"), startPos)
                    If endPos > -1 Then
                        newStream = New Stream
                        Array.Resize(byteList, endPos - startPos)
                        Array.Copy(bytes, startPos, byteList, 0, endPos - startPos)
                        ' Only the leading line break is removed, and a break before "endstream"
                        ' stays in the data. Example: "stream\r\nABC\r\nendstream" gives
                        ' "ABC\r\n".
                        byteList = DocumentParser.Trim(byteList)
                        newStream.OriginalBytes = byteList
                        obj.Streams.Add(newStream)
                    End If
                Else
                    endPos = -1
                End If
            Loop
        End Sub

        ''' <summary>
        ''' Strips exactly one leading line break: the pair CR LF or LF CR, or a single LF. A lone
        ''' CR, a trailing break and empty input are left as they are, and in that case the same
        ''' array is returned rather than a copy.
        ''' </summary>
        Public Shared Function Trim(inByte() As Byte) As Byte()
            If inByte.Length >= 2 AndAlso ((inByte(0) = 10 AndAlso inByte(1) = 13) OrElse (inByte(0) = 13 AndAlso inByte(1) = 10)) Then
                ' An upper bound of Length-3 gives Length-2 elements, so a 2-byte input becomes an
                ' empty array.
                Dim bytes(inByte.Length - 3) As Byte
                Array.Copy(inByte, 2, bytes, 0, inByte.Length - 2)
                Return bytes
            ElseIf inByte.Length >= 1 AndAlso inByte(0) = 10 Then
                Dim bytes(inByte.Length - 2) As Byte
                Array.Copy(inByte, 1, bytes, 0, inByte.Length - 1)
                Return bytes
            Else
                Return inByte
            End If
        End Function

        ''' <summary>
        ''' Counts nesting depth to return the index of the first '&gt;' of the "&gt;&gt;" that
        ''' closes the outermost "&lt;&lt;". It returns -1 when none is found, including for inputs
        ''' shorter than two bytes. Example: "&lt;&lt; /A &lt;&lt; /B 1 &gt;&gt; &gt;&gt;" reaches
        ''' depth 1, 2, 1, then 0 at the last "&gt;&gt;", whose index is returned.
        ''' </summary>
        Private Shared Function FindDictEnd(inBytes() As Byte) As Integer
            Dim depth As Integer = 0
            Dim i As Integer = 0
            Do While i < inBytes.Length - 1
                If inBytes(i) = 60 AndAlso inBytes(i + 1) = 60 Then
                    depth += 1
                    ' Skipping the second bracket makes "<<<" count as one opener, not two
                    ' overlapping ones.
                    i += 1
                ElseIf inBytes(i) = 62 AndAlso inBytes(i + 1) = 62 Then
                    depth -= 1
                    ' A ">>" seen before any "<<" also returns here, since depth drops to -1.
                    If depth <= 0 Then Return i
                    i += 1
                End If
                i += 1
            Loop
            Return -1
        End Function

        ''' <summary>
        ''' Cuts the dictionary part of the object (up to FindDictEnd) at each '/', so each chunk
        ''' runs to the next '/' or the dictionary end and becomes one Option. A name value
        ''' therefore becomes its own option: "/Filter /FlateDecode" gives an option Filter with no
        ''' parameters followed by an option FlateDecode. With no closing "&gt;&gt;" (endDict -1),
        ''' no options are added.
        ''' </summary>
        Private Shared Sub AddOptions(obj As [Object])
            Dim objectBytes() As Byte = obj.Bytes
            Dim startPos As Integer = 0
            Dim endPos As Integer = 0
            Dim endDict As Integer = 0
            Dim byteList() As Byte = {}
            Dim q As Boolean = True
            endDict = FindDictEnd(objectBytes)
            Do Until q = False
                startPos = ByteTools.IndexOf(objectBytes, ByteTools.StoBA("/"), endPos)
                If startPos > -1 And startPos < endDict Then
                    endPos = ByteTools.IndexOf(objectBytes, ByteTools.StoBA("/"), startPos + 1)
                    ' A '/' beyond the dictionary, for example inside stream data, must not
                    ' stretch the last chunk past ">>", so the chunk is clipped and scanning
                    ' stops.
                    If endPos >= endDict Then
                        endPos = endDict
                        q = False
                    End If
                    If endPos = -1 Then
                        endPos = endDict
                        q = False
                    End If
                    If endPos > -1 Then
                        Array.Resize(byteList, endPos - startPos)
                        Array.Copy(objectBytes, startPos, byteList, 0, endPos - startPos)
                        byteList = ByteTools.Trim(byteList)
                        obj.Options.Add(CreateOptionObject(byteList))
                    Else
                        q = False
                    End If
                Else
                    q = False
                End If
            Loop
        End Sub

        ''' <summary>
        ''' Splits a chunk at spaces. The first piece becomes the option name, after String.Trim and
        ''' removal of surrounding '/', '[' and ']'. Each later piece, which begins with its
        ''' splitting space, is passed through ByteTools.Trim and appended as a string parameter.
        ''' Brackets are stripped only from the name. Example: "/Width 1728" gives the name "Width"
        ''' and one parameter made from " 1728".
        ''' </summary>
        Private Shared Function CreateOptionObject(inBytes() As Byte) As [Object].[Option]
            Dim startPos As Integer = 0
            Dim endPos As Integer = 0
            Dim byteList() As Byte = {}
            Dim delimiter() As Byte = {32}
            Dim paramCount As Integer = 0
            Dim q As Boolean = True
            Dim opt As New [Object].[Option]("")
            Dim s As String = ""
            Dim y = ByteTools.ToString(inBytes)
            Do Until q = False
                paramCount += 1
                ' Searching from startPos + 1 skips the space that ended the previous piece.
                endPos = ByteTools.IndexOf(inBytes, delimiter, startPos + 1)
                ' The last piece runs to the end of the chunk and ends the loop, so a chunk
                ' without spaces yields a name and no parameters.
                If endPos = -1 Then
                    endPos = inBytes.Length
                    q = False
                End If
                Array.Resize(byteList, endPos - startPos)
                Array.Copy(inBytes, startPos, byteList, 0, endPos - startPos)
                byteList = ByteTools.Trim(byteList)
                If paramCount = 1 Then
                    s = ByteTools.ToString(byteList).Trim
                    s = s.Trim("/"c, "["c, "]"c)
                    opt = New [Object].[Option](s)
                Else
                    Array.Resize(opt.Parameters, opt.Parameters.Length + 1)
                    opt.Parameters(opt.Parameters.Length - 1) = ByteTools.ToString(ByteTools.Trim(byteList))
                End If
                startPos = endPos
            Loop
            Return opt
        End Function

        ''' <summary>
        ''' Only CCITTFaxDecode reads options. Width comes from a "width" option, or from "columns"
        ''' when that is absent, and height from "height"; each is the first parameter parsed as
        ''' Int32, and a dimension stays 0 when its option is absent. Any exception, such as a
        ''' missing parameter, non-numeric text or a decoder failure, is reported and leaves an
        ''' empty array, so no exception leaves this function.
        ''' </summary>
        Private Shared Function TryDecodeStream(inBytes() As Byte, inFilterType As FilterType, opt As OptionCollection) As Byte()
            Dim streamDecoded() As Byte = {}
            Dim strWidth As Integer = 0
            Dim strHeight As Integer = 0
            Try
                If inFilterType = FilterType.CCITTFaxDecode Then
                    ' The indexer compares names case-insensitively, so "/Width" in the file
                    ' matches "width".
                    Dim w As [Object].[Option] = opt("width")
                    Dim h As [Object].[Option] = opt("height")
                    If w Is Nothing Then
                        w = opt("columns")
                        If w IsNot Nothing Then
                            strWidth = Convert.ToInt32(w.Parameters(0))
                        End If
                    Else
                        strWidth = Convert.ToInt32(w.Parameters(0))
                    End If
                    If h IsNot Nothing Then
                        strHeight = Convert.ToInt32(h.Parameters(0))
                    End If
                End If
                streamDecoded = StreamDecoder.Decode(inBytes, inFilterType, strWidth, strHeight)
            Catch ex As Exception
                Diagnostics.ErrorReporting.ReportError(ex)
            End Try
            Return streamDecoded
        End Function

        ''' <summary>
        ''' Option keys run 1..Count because OptionCollection.Add assigns Count + 1, so i + 1 is the
        ''' option written right after "/Filter", which holds the filter name. Only the first Filter
        ''' entry is examined, and an unknown name there gives "" rather than continuing the search.
        ''' For "/Filter [/FlateDecode /DCTDecode]" the next option is FlateDecode, so only the
        ''' first filter of an array is used.
        ''' </summary>
        Private Shared Function GetFilterName(obj As [Object]) As String
            Dim opt As [Object].[Option]
            Dim fn As String = ""
            For i As Integer = 1 To obj.Options.Count
                opt = obj.Options.Item(i)
                If opt.Name.ToLower.Equals("filter") AndAlso obj.Options.ContainsKey(i + 1) Then
                    opt = obj.Options.Item(i + 1)
                    If FilterKnownNames.IsKnown(opt.Name) Then
                        fn = opt.Name
                    Else
                        Exit For
                    End If
                    Exit For
                End If
            Next
            Return fn
        End Function

        Private Shared Function ReadObjects(inByte() As Byte) As ObjectCollection
            Dim lst As New ObjectCollection
            AddObjectToList(inByte, lst, 0)
            Return lst
        End Function

        ''' <summary>
        ''' Each object's bytes run from the space before "obj" through the end of "endobj", so the
        ''' object and generation numbers in front are not included. A " obj" with no later "endobj"
        ''' ends the scan.
        ''' </summary>
        Private Shared Sub AddObjectToList(ByRef inBytes() As Byte, ByRef inLst As ObjectCollection, startPos As Integer)
            Dim tmpStartPos As Integer = 0
            Dim nextStartPos As Integer = 0
            Dim endPos As Integer = 0
            Do Until startPos = -1
                tmpStartPos = ByteTools.IndexOf(inBytes, ByteTools.StoBA(" obj"), startPos)
                If tmpStartPos = -1 Then Exit Do
                nextStartPos = ByteTools.IndexOf(inBytes, ByteTools.StoBA(" obj"), tmpStartPos + 1)
                endPos = ByteTools.IndexOf(inBytes, ByteTools.StoBA("endobj"), tmpStartPos)
                If endPos = -1 Then Exit Do
                'check if nextStartPos <> endPos  (obj-kommt vor dem kommenden endpos auf -> endobj
                If Not (Not nextStartPos = -1 And nextStartPos < endPos) Then
                    endPos += "endobj".Length
                    ' An upper bound of endPos - tmpStartPos - 1 gives exactly endPos -
                    ' tmpStartPos bytes, a span that includes "endobj".
                    Dim Bytes(endPos - tmpStartPos - 1) As Byte
                    Array.Copy(inBytes, tmpStartPos, Bytes, 0, Bytes.Length)
                    inLst.Add(New [Object](Bytes))
                    startPos = endPos
                Else
                    startPos = nextStartPos
                End If
            Loop
        End Sub

        Private Shared Function GetObjStartPos(inByte() As Byte, pos As Integer) As Integer
            Dim cnt As Integer = 0
            Dim isInvert As Boolean = False
            Dim tmpPos As Integer = 0
            Dim chkPos As Integer = 0
            For i As Integer = pos To 0 Step -1
                chkPos = Convert.ToInt32(inByte(i))
                If chkPos > 47 And chkPos < 58 Then
                    'is 0-9 digit
                    If isInvert = False Then
                        cnt += 1
                        tmpPos = i
                    End If
                Else
                    If cnt = 2 Then
                        Exit For
                    Else
                        isInvert = False
                    End If
                End If
            Next
            Return tmpPos
        End Function
    End Class

    ''' <summary>
    ''' The constructors that take input parse it completely; the parameterless one leaves Objects
    ''' empty.
    ''' </summary>
    Public Class Document
        Public Objects As New PDF.ObjectCollection
        Public Sub New()

        End Sub
        Public Sub New(ByVal inPDFPafh As String)
            ' The whole file is loaded into memory, and exceptions from reading it reach the
            ' caller.
            Objects = PDF.DocumentParser.GetObjectList(System.IO.File.ReadAllBytes(inPDFPafh))
        End Sub
        Public Sub New(b() As Byte)
            Objects = PDF.DocumentParser.GetObjectList(b)
        End Sub
        ''' <summary>
        ''' Returns the decoded first stream (key 1) of the last object whose filter is
        ''' CCITTFaxDecode, since later matches overwrite res, or an empty array when there is none.
        ''' A matching object without streams makes Streams(1) throw KeyNotFoundException, which is
        ''' reported and turns the result into an empty array even if an earlier object matched.
        ''' </summary>
        Public Function ExtractImage() As Byte()
            Dim res() As Byte = {}
            Try
                For Each obj As [Object] In Objects.Values
                    If obj.StreamFilterType = FilterType.CCITTFaxDecode Then
                        res = obj.Streams(1).DecodedBytes
                    End If
                Next

            Catch ex As Exception
                Diagnostics.ErrorReporting.ReportError(ex)
                res = {}
            End Try
            Return res
        End Function

    End Class

    ''' <summary>
    ''' Keys are 1-based positions in insertion order as long as only this Add is used.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class ObjectCollection
        Inherits Dictionary(Of Integer, [Object])
        Public Overloads Sub Add(ByVal inObject As [Object])
            MyBase.Add(Count + 1, inObject)
        End Sub

    End Class

    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class OptionCollection
        Inherits Dictionary(Of Integer, [Object].[Option])
        ''' <summary>
        ''' Scans all options linearly and returns the last one whose trimmed, lower-cased name
        ''' equals the trimmed, lower-cased argument, or Nothing when none matches.
        ''' </summary>
        Default Public ReadOnly Property [Option](ByVal inOptionName As String) As [Object].[Option]
            Get
                Dim opt As [Object].[Option] = Nothing
                For Each item As [Object].[Option] In Values
                    If item.Name.Trim.ToLower.Equals(inOptionName.Trim.ToLower) Then
                        opt = item
                    End If
                Next
                Return opt
            End Get
        End Property
        Public Overloads Sub Add(ByVal inOption As [Object].[Option])
            MyBase.Add(Count + 1, inOption)
        End Sub
    End Class

    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class StreamCollection
        Inherits Dictionary(Of Integer, Stream)
        Public Overloads Sub Add(ByVal inStream As Stream)
            MyBase.Add(Count + 1, inStream)
        End Sub
    End Class

    ''' <summary>
    ''' Bytes holds the object's raw span. Options, Streams and StreamFilterType are filled later by
    ''' the DocumentParser passes, and StreamFilterType stays notSet when no known filter is named.
    ''' </summary>
    Public Class [Object]
        Public Bytes() As Byte
        Public Options As New OptionCollection
        Public Streams As New StreamCollection
        Public StreamFilterType As FilterType = FilterType.notSet
        Public Sub New(inBytes() As Byte)
            Bytes = inBytes
        End Sub

        Public Class [Option]
            Public Name As String = ""
            Public Parameters() As String = {}
            Public Sub New(ByVal inName As String)
                Name = inName
            End Sub
        End Class

    End Class

    ''' <summary>
    ''' OriginalBytes is the stream data without its leading line break. DecodedBytes is the decoded
    ''' form, or an empty array when decoding failed.
    ''' </summary>
    Public Class Stream
        Public OriginalBytes() As Byte
        Public DecodedBytes() As Byte

    End Class

    Public Class StreamDecoder
        ''' <summary>
        ''' Only FlateDecode and CCITTFaxDecode are decoded. Every other type, notSet included,
        ''' returns the input array itself, and w and h are used only for CCITT.
        ''' </summary>
        Public Shared Function Decode(inByte() As Byte, filter As FilterType, w As Long, h As Long) As Byte()
            If filter = FilterType.FlateDecode Then
                Return DecodeDeflateStream(inByte)
            ElseIf filter = FilterType.CCITTFaxDecode Then
                Return DecodeCITTFaxStream(inByte, w, h)
            Else
                Return inByte
            End If
        End Function

        Public Shared Function DecodeCITTFaxStream(inBytes() As Byte, w As Long, h As Long) As Byte()
            Try
                ' CInt throws OverflowException for values beyond Int32, which is caught here like
                ' decoder errors and gives an empty array.
                Return New Imaging.CITTFaxDecoder().Decode(inBytes, CInt(w), CInt(h))
            Catch ex As Exception
                Diagnostics.ErrorReporting.ReportError(ex)
                Return {}
            End Try

        End Function

        ''' <summary>
        ''' DeflateStream reads raw deflate data, so a leading two-byte zlib header is removed
        ''' first. Errors from invalid data are not caught here and reach TryDecodeStream's handler.
        ''' </summary>
        Public Shared Function DecodeDeflateStream(inBytes() As Byte) As Byte()
            inBytes = RemovePDFStreamHeader(inBytes)
            Return ByteTools.FromStream(New System.IO.Compression.DeflateStream(New System.IO.MemoryStream(inBytes), System.IO.Compression.CompressionMode.Decompress))
        End Function

        Private Shared Function RemovePDFStreamHeader(inByte() As Byte) As Byte()
            Dim pattern() As Byte = {120, 156}
            Dim pos As Integer = ByteTools.IndexOf(inByte, pattern, 0)
            Dim bOut() As Byte = inByte
            ' The first test looks for the common header 0x78 0x9C at position 0. The second is
            ' the general zlib check: a low nibble of 8 (deflate) and a 16-bit header value that
            ' is a multiple of 31. Example: 0x78 0x9C gives 120 and 120*256+156 = 30876 = 31*996.
            If (pos > -1 AndAlso pos = 0) OrElse (inByte.Length >= 2 AndAlso (inByte(0) And &HF) = 8 AndAlso ((CInt(inByte(0)) * 256 + inByte(1)) Mod 31) = 0) Then
                ' Array.Resize allocates a new array for bOut, so the caller's inByte is left
                ' unmodified.
                Array.Resize(bOut, bOut.Length - 2)
                Array.Copy(inByte, 2, bOut, 0, bOut.Length)
            End If
            Return bOut
        End Function
    End Class

    ''' <summary>
    ''' Each filter is a distinct power of two, and notSet (32768) lies apart from them. The parser
    ''' assigns a single value per object.
    ''' </summary>
    Public Enum FilterType
        ASCIIHexDecode = 1 '1BIT
        ASCII85Decode = 2 '2BIT
        LZWDecode = 4 '3BIT
        FlateDecode = 8 '4BIT
        RunLengthDecode = 16 '5BIT
        CCITTFaxDecode = 32 ' 6BIT
        JBIG2Decode = 64 '7BIT
        DCTDecode = 128 '8BIT
        JPXDecode = 256 '9BIT
        Crypt = 512 '10BIT
        notSet = 32768
    End Enum

    Public Class FilterKnownNames
        Public Shared ReadOnly Property Names() As String()
            Get
                Return {"ASCIIHexDecode",
                        "ASCII85Decode",
                        "LZWDecode",
                        "FlateDecode",
                        "RunLengthDecode",
                        "CCITTFaxDecode",
                        "JBIG2Decode",
                        "DCTDecode",
                        "JPXDecode",
                        "Crypt"}
            End Get
        End Property

        Public Shared Function IsKnown(ByVal inFilterName As String) As Boolean
            If GetKnownName(inFilterName) = "" Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Returns the canonical spelling from Names for a case-insensitive, trimmed match, or ""
        ''' when the name is unknown; IsKnown and GetFilterType depend on that empty result.
        ''' </summary>
        Public Shared Function GetKnownName(ByVal inFilterName As String) As String
            Dim tmpName As String = ""
            For Each item As String In Names
                If item.ToLower.Equals(inFilterName.Trim.ToLower) Then
                    tmpName = item
                    Exit For
                End If
            Next
            Return tmpName
        End Function

        Public Shared Function GetFilterType(ByVal inFilterName As String) As FilterType
            Dim tmpFilterType As FilterType = FilterType.notSet
            If IsKnown(inFilterName) Then
                ' The Case labels must match the spellings in Names exactly, because GetKnownName
                ' returns those strings; a name added to Names without a Case here falls through
                ' to notSet.
                Select Case GetKnownName(inFilterName)
                    Case "ASCIIHexDecode"
                        Return FilterType.ASCIIHexDecode
                    Case "ASCII85Decode"
                        Return FilterType.ASCII85Decode
                    Case "LZWDecode"
                        Return FilterType.LZWDecode
                    Case "FlateDecode"
                        Return FilterType.FlateDecode
                    Case "RunLengthDecode"
                        Return FilterType.RunLengthDecode
                    Case "CCITTFaxDecode"
                        Return FilterType.CCITTFaxDecode
                    Case "JBIG2Decode"
                        Return FilterType.JBIG2Decode
                    Case "DCTDecode"
                        Return FilterType.DCTDecode
                    Case "JPXDecode"
                        Return FilterType.JPXDecode
                    Case "Crypt"
                        Return FilterType.Crypt
                End Select
            End If
            Return tmpFilterType
        End Function
    End Class
End Class
End Namespace
