/*
 * Tests SwfToPdfConverter, which wraps an SWF movie in a one-page PDF; the results are read back
 * with iTextSharp from the assembly referenced under the core alias. EmbeddedSwf walks from the
 * page's only annotation, which must be RichMedia, to its poster image. It then follows the asset
 * named by the first configuration's first instance and returns that asset's embedded file bytes.
 * The converter is called with a path, a stream and a path, and a stream alone. Its failures are
 * checked too: false or null for unreadable input or an unwritable output, and
 * FileNotFoundException for a missing input file.
 */
extern alias core;

using System;
using System.IO;
using System.Linq;
using Elnerex.TransformationServices;
using Xunit;
using Pdf = core::iTextSharp.text.pdf;

namespace ElnerexTransformationServices.Tests
{
    public class SwfToPdfConverterTests
    {
        // An uncompressed SWF 8 header: 800x600 stage, 24 fps, one frame, ShowFrame, End.
        static readonly byte[] Swf = { 0x46, 0x57, 0x53, 0x08, 0x19, 0, 0, 0, 0x80, 0x00, 0x01, 0xf4, 0x00, 0x00, 0x01, 0x77, 0x00, 0x00, 0x18, 0x01, 0x00, 0x40, 0x00, 0x00, 0x00 };

        /// <summary>
        /// Each call makes a new directory under the temp path, so the same file name, such as
        /// out.pdf, can be used for several outputs without clashing.
        /// </summary>
        static string Temp(string name)
        {
            string dir = Path.Combine(Path.GetTempPath(), "swf2pdf-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            return Path.Combine(dir, name);
        }

        // The one RichMedia annotation of the one page: its embedded file's bytes, after checking the page and poster.
        static byte[] EmbeddedSwf(byte[] pdf)
        {
            var reader = new Pdf.PdfReader(pdf);
            Assert.Equal(1, reader.NumberOfPages);
            // The page must have the stage size in PDF units, 800 by 600.
            Assert.Equal(800f, reader.GetPageSize(1).Width);
            Assert.Equal(600f, reader.GetPageSize(1).Height);
            var annots = reader.GetPageN(1).GetAsArray(Pdf.PdfName.Annots);
            Assert.Equal(1, annots.Size);
            var annot = (Pdf.PdfDictionary)Pdf.PdfReader.GetPdfObject(annots[0]);
            Assert.Equal(Pdf.PdfName.Richmedia, annot.GetAsName(Pdf.PdfName.Subtype));

            // The annotation's normal appearance is the poster: a form whose resources must hold
            // exactly one XObject, an 800 by 600 image.
            var poster = (Pdf.PdfDictionary)Pdf.PdfReader.GetPdfObject(annot.GetAsDict(Pdf.PdfName.Ap).Get(Pdf.PdfName.N));
            var images = poster.GetAsDict(Pdf.PdfName.Resources).GetAsDict(Pdf.PdfName.Xobject);
            var image = (Pdf.PdfDictionary)Pdf.PdfReader.GetPdfObject(images.Get(images.Keys.Single()));
            Assert.Equal(800, image.GetAsNumber(Pdf.PdfName.Width).IntValue);
            Assert.Equal(600, image.GetAsNumber(Pdf.PdfName.Height).IntValue);

            var content = annot.GetAsDict(Pdf.PdfName.Richmediacontent);
            // A Names array alternates keys and values, so index 1 is the value of the first
            // entry, the asset's file specification.
            var names = content.GetAsDict(Pdf.PdfName.Assets).GetAsArray(Pdf.PdfName.Names);
            var asset = (Pdf.PdfDictionary)Pdf.PdfReader.GetPdfObject(names[1]);
            var instance = (Pdf.PdfDictionary)Pdf.PdfReader.GetPdfObject(content.GetAsArray(Pdf.PdfName.Configurations).GetAsDict(0).GetAsArray(Pdf.PdfName.Instances)[0]);
            // The instance's Asset entry must resolve to the same object as that asset, tying the
            // played content to the embedded file.
            Assert.Same(asset, Pdf.PdfReader.GetPdfObject(instance.Get(Pdf.PdfName.Asset)));
            // The asset's EF dictionary holds the embedded stream under F, and its decoded bytes
            // are returned for comparison with the input.
            var file = (Pdf.PrStream)Pdf.PdfReader.GetPdfObject(asset.GetAsDict(Pdf.PdfName.EF).Get(Pdf.PdfName.F));
            return Pdf.PdfReader.GetStreamBytes(file);
        }

        [Fact]
        public void EachOverloadEmbedsTheSwfUnchangedOnAPosterPage()
        {
            string input = Temp("in.swf"), output = Temp("out.pdf"), output2 = Temp("out2.pdf");
            File.WriteAllBytes(input, Swf);

            Assert.True(SwfToPdfConverter.CreatePdfFromSwf(input, output));
            // The embedded bytes must equal the input exactly, for each overload, including the
            // stream-only one, whose result's ToArray gives the PDF.
            Assert.Equal(Swf, EmbeddedSwf(File.ReadAllBytes(output)));
            using (var stream = new MemoryStream(Swf))
                Assert.True(SwfToPdfConverter.CreatePdfFromSwf(stream, output2));
            Assert.Equal(Swf, EmbeddedSwf(File.ReadAllBytes(output2)));
            using (var stream = new MemoryStream(Swf))
                Assert.Equal(Swf, EmbeddedSwf(SwfToPdfConverter.CreatePdfFromSwf(stream).ToArray()));
        }

        [Fact]
        public void AnInputThatCantBeReadOrAnOutputThatCantBeWrittenFails()
        {
            string unreadable = Temp("write-only.swf"), earlier = Temp("out.pdf");
            // Existing content shows whether a failed conversion left the output file as it was.
            File.WriteAllText(earlier, "earlier output");
            using (var writeOnly = new FileStream(unreadable, FileMode.Create, FileAccess.Write))
            {
                // A write-only stream can't be read: the stream overload returns null and the path
                // overload returns false without touching the earlier file.
                Assert.Null(SwfToPdfConverter.CreatePdfFromSwf(writeOnly));
                Assert.False(SwfToPdfConverter.CreatePdfFromSwf(writeOnly, earlier));
            }
            Assert.Equal("earlier output", File.ReadAllText(earlier));
            using (var stream = new MemoryStream(Swf))
                Assert.False(SwfToPdfConverter.CreatePdfFromSwf(stream, Path.Combine(Temp("none"), "out.pdf")));
            // A missing input path is not reported by a return value; it throws
            // FileNotFoundException.
            Assert.Throws<FileNotFoundException>(() => SwfToPdfConverter.CreatePdfFromSwf(Temp("missing.swf"), Temp("out.pdf")));
        }
    }
}
