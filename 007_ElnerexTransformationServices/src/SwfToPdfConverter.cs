/*
 * Wraps an SWF stream as an embedded rich-media Flash annotation on a single 800 by 600 PDF page,
 * using iTextSharp. The stream overload builds the whole PDF in memory and returns it, or null if
 * any exception occurs. The path overloads feed that overload and write the resulting bytes to
 * disk, reporting the outcome as a bool.
 */
using System.IO;
using iTextSharp.text;
using iTextSharp.text.pdf;

namespace Elnerex.TransformationServices
{
    public  class SwfToPdfConverter
    {
        public static MemoryStream CreatePdfFromSwf(Stream inputSwf)
        {
            MemoryStream outputPdf = null;
            try
            {
                using (outputPdf = new MemoryStream())
                {
                    // The page size matches rect and the template, so the annotation covers the
                    // whole page.
                    Document doc = new Document(new Rectangle(800, 600));
                    PdfWriter writer = PdfWriter.GetInstance(doc, outputPdf);  //we always want pdf 1.9
                    writer.PdfVersion = '9';
                    doc.Open();
                    Rectangle rect = new Rectangle(0, 0, 800, 600);  //our targeted rectable

                    // Seeded with 4096 so the loop runs at least once; it stops when Read returns
                    // 0, e.g. 10000 bytes arrive as 4096, 4096, 1808, then 0.
                    int bytesread = 4096;
                    MemoryStream tempMemStream = new MemoryStream();
                    while (bytesread > 0)
                    {
                        byte[] fileContent = new byte[4096];
                        //read up to 4096 byte from SWF and write to memory,until finished.
                        bytesread = inputSwf.Read(fileContent, 0, 4096);
                        tempMemStream.Write(fileContent, 0, bytesread);
                    }

                    tempMemStream.Seek(0, SeekOrigin.Begin);

                    //file spec 
                    PdfFileSpecification fileSpecification = PdfFileSpecification.FileEmbedded(writer, "MindManagerPlayer.swf", "MindManager", tempMemStream.ToArray(), false);
                    //create rich media
                    PdfAnnotation flash = PdfAnnotation.CreateRichMedia(writer, rect, "MindManager", fileSpecification);

                    PdfTemplate template = PdfTemplate.CreateTemplate(writer, 800, 600);

                    Image image;
                    using (System.Drawing.Bitmap playerBitmap = Elnerex.TransformationServices.Properties.Resources.playerImage)
                    {
                        image = Image.GetInstance(playerBitmap, Color.WHITE);
                    }
                    image.SetAbsolutePosition(0, 0);
                    template.AddImage(image);
                    // PdfName.N sets the annotation's normal appearance, so viewers draw the
                    // player bitmap template for it.
                    flash.SetAppearance(PdfName.N, template);
                    writer.AddAnnotation(flash);

                    doc.Close();
                    // outputPdf is disposed when the using block ends, so its bytes are copied
                    // into a new stream that stays open for the caller.
                    return new MemoryStream(outputPdf.ToArray());
                }
            }
            catch
            {
                return null;
            }
        }
        public static bool CreatePdfFromSwf(Stream inputSwf, string outputPdffilePath)
        {
            try
            {
                // A null result means building the PDF in memory threw an exception.
                MemoryStream outputpdf = CreatePdfFromSwf(inputSwf);
                if (outputpdf == null)
                {
                    return false;
                }
                // Any existing file is removed first, so the new PDF replaces it.
                if (File.Exists(outputPdffilePath))
                {
                    File.Delete(outputPdffilePath);
                }
                using (FileStream fs = File.Create(outputPdffilePath))
                {
                    //write from memory to output file
                    outputpdf.WriteTo(fs);
                }
                outputpdf.Dispose();
                return true;
            }
            catch
            {
                return false;
            }
        }
        /// <summary>
        /// An exception from opening the input file is not caught here; only failures inside the
        /// stream overload become false.
        /// </summary>
        public static bool CreatePdfFromSwf(string inputSwffilepath, string outputPdffilePath)
        {
            using (Stream inputStream = File.OpenRead(inputSwffilepath))
            {
                return CreatePdfFromSwf(inputStream, outputPdffilePath);
            }
        }
    }
}
