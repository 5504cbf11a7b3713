' Wraps an already-encoded image strip, unchanged, in a single-strip TIFF. The file holds a
' header, the data padded to a 4-byte boundary, a fixed directory, and two trailing resolution
' values. Decode fills an oversized buffer while offBuf tracks the write position, back-patches
' the resolution offsets once they are known, and returns a copy trimmed to the bytes written.
Namespace Imaging
Public Class CITTFaxDecoder
    Private LIDDLE_INDIAN As Byte() = {73, 73}
    Private BIG_INDIAN As Byte() = {77, 77}
    Private TIFF_ID As Byte() = {42, 0}

    Private DICT_COUNT As Byte() = {14, 0}
    Private DICT_COLS As Byte() = {0, 1, 3, 0, 1, 0, 0, 0} 'cols - 256
    Private DICT_ROWS As Byte() = {1, 1, 3, 0, 1, 0, 0, 0} 'rows - 257
    Private DICT_RPS As Byte() = {22, 1, 3, 0, 1, 0, 0, 0} 'rows per strip - 278
    Private DICT_SSA As Byte() = {23, 1, 4, 0, 1, 0, 0, 0} 'strip byte counts array - 279
    Private DICT_XRES As Byte() = {26, 1, 5, 0, 1, 0, 0, 0}
    Private DICT_YRES As Byte() = {27, 1, 5, 0, 1, 0, 0, 0}

    Private DICT_BITSPS As Byte() = {2, 1, 3, 0, 1, 0, 0, 0, 1, 0, 0, 0} 'bits per sample
    Private DICT_COMP As Byte() = {3, 1, 3, 0, 1, 0, 0, 0, 4, 0, 0, 0} 'compression
    Private DICT_PMI As Byte() = {6, 1, 3, 0, 1, 0, 0, 0, 0, 0, 0, 0} 'photometric interpretation
    Private DICT_SO As Byte() = {17, 1, 4, 0, 1, 0, 0, 0, 8, 0, 0, 0} 'strip offset array
    Private DICT_ORI As Byte() = {18, 1, 3, 0, 1, 0, 0, 0, 1, 0, 0, 0} 'orientation
    Private DICT_SPP As Byte() = {21, 1, 3, 0, 1, 0, 0, 0, 1, 0, 0, 0} 'samples per pixel
    Private DICT_PC As Byte() = {28, 1, 3, 0, 1, 0, 0, 0, 1, 0, 0, 0} 'planar config
    Private DICT_RU As Byte() = {40, 1, 3, 0, 1, 0, 0, 0, 2, 0, 0, 0} ' resolution units
    Private DICT_END As Byte() = {0, 0, 0, 0}

    Private DICT_RES300DPI As Byte() = {0, 0, 128, 37, 0, 0, 32, 0} 'res

    Public Function Decode(ByVal dataIn As Byte(), ByVal w As Integer, ByVal h As Integer) As Byte()
        ' Output is dataIn.Length + 198 bytes plus up to 3 padding bytes (8 header, 2 count, 14
        ' entries of 12, 4 end, 16 resolution), well inside this buffer.
        Dim bufOut(dataIn.Length + 10000) As Byte


        Dim offBuf As Long = 0
        Array.Copy(LIDDLE_INDIAN, 0, bufOut, offBuf, 2)
        offBuf += 2
        Array.Copy(TIFF_ID, 0, bufOut, offBuf, 2)
        offBuf += 2

        ' The directory offset is the header (4), this offset field (4) and the data, rounded up
        ' to a multiple of 4. Example: 10 data bytes give 18, rounded to 20, so the loop below
        ' zeroes bytes 18 and 19.
        Dim imageOffset As Long = offBuf + dataIn.Length + 4
        While (imageOffset Mod 4 <> 0)
            imageOffset += 1
        End While
        ' GetBytes of a Long gives 8 bytes; the first 4 are its low 32 bits only on a
        ' little-endian machine, which every GetBytes copy here relies on.
        Array.Copy(BitConverter.GetBytes(imageOffset), 0, bufOut, offBuf, 4)
        offBuf += 4

        Array.Copy(dataIn, 0, bufOut, offBuf, dataIn.Length)
        offBuf += dataIn.Length

        While (offBuf <> imageOffset)
            bufOut(offBuf) = 0
            offBuf += 1
        End While

        ' Fourteen entries follow, one per DICT_ field other than COUNT, END and RES300DPI.
        Array.Copy(DICT_COUNT, 0, bufOut, offBuf, 2)
        offBuf += 2

        Array.Copy(DICT_COLS, 0, bufOut, offBuf, 8)
        offBuf += 8
        Array.Copy(BitConverter.GetBytes(w), 0, bufOut, offBuf, 4)
        offBuf += 4

        Array.Copy(DICT_ROWS, 0, bufOut, offBuf, 8)
        offBuf += 8
        Array.Copy(BitConverter.GetBytes(h), 0, bufOut, offBuf, 4)
        offBuf += 4

        Array.Copy(DICT_BITSPS, 0, bufOut, offBuf, 12)
        offBuf += 12
        Array.Copy(DICT_COMP, 0, bufOut, offBuf, 12)
        offBuf += 12
        Array.Copy(DICT_PMI, 0, bufOut, offBuf, 12)
        offBuf += 12
        Array.Copy(DICT_SO, 0, bufOut, offBuf, 12)
        offBuf += 12
        Array.Copy(DICT_ORI, 0, bufOut, offBuf, 12)
        offBuf += 12
        Array.Copy(DICT_SPP, 0, bufOut, offBuf, 12)
        offBuf += 12

        Array.Copy(DICT_RPS, 0, bufOut, offBuf, 8)
        offBuf += 8
        Array.Copy(BitConverter.GetBytes(h), 0, bufOut, offBuf, 4)
        offBuf += 4

        Array.Copy(DICT_SSA, 0, bufOut, offBuf, 8)
        offBuf += 8
        Array.Copy(BitConverter.GetBytes(dataIn.Length), 0, bufOut, offBuf, 4)
        offBuf += 4

        Array.Copy(DICT_XRES, 0, bufOut, offBuf, 8)
        offBuf += 8
        ' Reserves 4 bytes for the X resolution offset; it is patched once the directory end is
        ' written.
        Dim offBufXres As Long = offBuf
        offBuf += 4

        Array.Copy(DICT_YRES, 0, bufOut, offBuf, 8)
        offBuf += 8

        Dim offBufYres As Long = offBuf
        offBuf += 4

        Array.Copy(DICT_PC, 0, bufOut, offBuf, 12)
        offBuf += 12
        Array.Copy(DICT_RU, 0, bufOut, offBuf, 12)
        offBuf += 12

        Array.Copy(DICT_END, 0, bufOut, offBuf, 4)
        offBuf += 4

        ' Each resolution value goes after the directory, and its start position fills the hole
        ' reserved above.
        Array.Copy(BitConverter.GetBytes(offBuf), 0, bufOut, offBufXres, 4)
        Array.Copy(DICT_RES300DPI, 0, bufOut, offBuf, 8)
        offBuf += 8

        Array.Copy(BitConverter.GetBytes(offBuf), 0, bufOut, offBufYres, 4)
        Array.Copy(DICT_RES300DPI, 0, bufOut, offBuf, 8)
        offBuf += 8

        ' VB array bounds are inclusive, so this array holds exactly offBuf bytes.
        Dim resArr(offBuf - 1) As Byte
        Array.Copy(bufOut, 0, resArr, 0, offBuf)

        Return resArr
    End Function

End Class
End Namespace
