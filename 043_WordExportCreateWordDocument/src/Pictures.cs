using System.IO;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using A = DocumentFormat.OpenXml.Drawing;
using DW = DocumentFormat.OpenXml.Drawing.Wordprocessing;
using PIC = DocumentFormat.OpenXml.Drawing.Pictures;

namespace WordExport.CreateWordDocument
{
    /// <summary>
    /// Pictures in the document: the image part's data and size, and the paragraph that shows it
    /// in line.
    /// </summary>
    class Pictures
    {
        const long EmuPerInch = 914400;
        // The widest picture: the page's text width, and beside the abstract a third of it.
        const long MaxWidth = 6 * EmuPerInch;
        const long MaxAbstractWidth = 2 * EmuPerInch;

        /// <summary>Feeds the image file into the part; width and height in EMU, scaled down to fit.</summary>
        public void GenerateImagePart(ImagePart imagePart, string file, ref long width, ref long height, bool abstPic)
        {
            using (FileStream stream = File.OpenRead(file))
                imagePart.FeedData(stream);
            using (System.Drawing.Image img = System.Drawing.Image.FromFile(file))
            {
                float dpiX = img.HorizontalResolution > 0 ? img.HorizontalResolution : 96;
                float dpiY = img.VerticalResolution > 0 ? img.VerticalResolution : 96;
                width = (long)(img.Width * EmuPerInch / dpiX);
                height = (long)(img.Height * EmuPerInch / dpiY);
            }
            long max = abstPic ? MaxAbstractWidth : MaxWidth;
            if (width > max)
            {
                height = height * max / width;
                width = max;
            }
        }

        /// <summary>A paragraph with the picture of part "rIdP" + picId, followed by the text if any.</summary>
        public Paragraph GenerateMainDocumentPart(string file, long width, long height, int picId, string text)
        {
            Paragraph paragraph = new Paragraph(new Run(Drawing("rIdP" + picId, width, height, (uint)picId, Path.GetFileName(file))));
            if (!string.IsNullOrEmpty(text))
                paragraph.Append(new Paragraphs().RunNormalText(" " + text));
            return paragraph;
        }

        /// <summary>An in-line picture of the image part relId, cx by cy EMU.</summary>
        public static Drawing Drawing(string relId, long cx, long cy, uint id, string name)
        {
            return new Drawing(
                new DW.Inline(
                    new DW.Extent() { Cx = cx, Cy = cy },
                    new DW.DocProperties() { Id = id, Name = name },
                    new A.Graphic(
                        new A.GraphicData(
                            new PIC.Picture(
                                new PIC.NonVisualPictureProperties(
                                    new PIC.NonVisualDrawingProperties() { Id = id, Name = name },
                                    new PIC.NonVisualPictureDrawingProperties()),
                                new PIC.BlipFill(new A.Blip() { Embed = relId }, new A.Stretch(new A.FillRectangle())),
                                new PIC.ShapeProperties(
                                    new A.Transform2D(new A.Offset() { X = 0L, Y = 0L }, new A.Extents() { Cx = cx, Cy = cy }),
                                    new A.PresetGeometry(new A.AdjustValueList()) { Preset = A.ShapeTypeValues.Rectangle })))
                        { Uri = "http://schemas.openxmlformats.org/drawingml/2006/picture" }))
                { DistanceFromTop = 0U, DistanceFromBottom = 0U, DistanceFromLeft = 0U, DistanceFromRight = 0U });
        }
    }
}
