// Blank placeholder page images for the stand-in image server (the real page art can't be had):
// a white bilevel TIFF, compressed with CCITT Group 4 (T.6) as the client's PDF step (G4TifToPdf)
// expects.
namespace ImageServer;

static class BlankPage
{
    /// <summary>A white page of width x height pixels at dpi dots per inch.</summary>
    public static byte[] Tiff(int width, int height, int dpi)
    {
        // Group 4 codes each row against the row above it (the first row against a white one): on a
        // white page every row is vertical mode V0, the single bit 1. EOFB (two EOL codes) ends it.
        var code = new string('1', height) + "000000000001000000000001";
        var strip = new byte[(code.Length + 7) / 8];
        for (int i = 0; i < code.Length; i++)
            if (code[i] == '1') strip[i / 8] |= (byte)(0x80 >> (i % 8));

        const int entries = 12, ifd = 8, xres = ifd + 2 + entries * 12 + 4, yres = xres + 8, data = yres + 8;
        var ms = new MemoryStream();
        var w = new BinaryWriter(ms);
        w.Write("II"u8); w.Write((ushort)42); w.Write(ifd);
        w.Write((ushort)entries);
        void Entry(ushort tag, ushort type, int value)
        {
            w.Write(tag); w.Write(type); w.Write(1);
            if (type == 3) { w.Write((ushort)value); w.Write((ushort)0); } else w.Write(value);
        }
        Entry(256, 4, width);         // ImageWidth
        Entry(257, 4, height);        // ImageLength
        Entry(258, 3, 1);             // BitsPerSample
        Entry(259, 3, 4);             // Compression: CCITT Group 4
        Entry(262, 3, 0);             // Photometric: WhiteIsZero
        Entry(273, 4, data);          // StripOffsets
        Entry(277, 3, 1);             // SamplesPerPixel
        Entry(278, 4, height);        // RowsPerStrip
        Entry(279, 4, strip.Length);  // StripByteCounts
        Entry(282, 5, xres);          // XResolution
        Entry(283, 5, yres);          // YResolution
        Entry(296, 3, 2);             // ResolutionUnit: inch
        w.Write(0);                   // no further IFD
        w.Write(dpi); w.Write(1); w.Write(dpi); w.Write(1);
        w.Write(strip);
        return ms.ToArray();
    }
}
