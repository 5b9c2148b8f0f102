// Stand-in for the iTextSharp.text.pdf names that SwfToPdfConverter (007) calls, and no more: each hands its work on
// to the served package iTextSharp.LGPLv2.Core (extern alias "core"); CreateRichMedia, which it lacks, is built here
// from its PDF objects.
extern alias core;

using System.IO;
using iTextSharp.text;
using CorePdf = core::iTextSharp.text.pdf;

namespace iTextSharp.text.pdf
{
    /// <summary>
    /// Only the name N is offered here, and no name can be made from a string, unlike iTextSharp's
    /// PdfName, which has a public string constructor and many predefined names.
    /// </summary>
    public class PdfName
    {
        public static readonly PdfName N = new PdfName(CorePdf.PdfName.N);

        internal readonly CorePdf.PdfName Core;

        PdfName(CorePdf.PdfName core)
        {
            Core = core;
        }
    }

    public class PdfWriter
    {
        internal readonly CorePdf.PdfWriter Core;

        PdfWriter(CorePdf.PdfWriter core)
        {
            Core = core;
        }

        public static PdfWriter GetInstance(Document document, Stream os)
        {
            return new PdfWriter(CorePdf.PdfWriter.GetInstance(document.Core, os));
        }

        public char PdfVersion
        {
            set { Core.PdfVersion = value; }
        }

        public void AddAnnotation(PdfAnnotation annot)
        {
            Core.AddAnnotation(annot.Core);
        }
    }

    public class PdfFileSpecification
    {
        internal readonly CorePdf.PdfFileSpecification Core;

        PdfFileSpecification(CorePdf.PdfFileSpecification core)
        {
            Core = core;
        }

        public static PdfFileSpecification FileEmbedded(PdfWriter writer, string filePath, string fileDisplay, byte[] fileStore, bool compress)
        {
            return new PdfFileSpecification(CorePdf.PdfFileSpecification.FileEmbedded(writer.Core, filePath, fileDisplay, fileStore, compress));
        }
    }

    public class PdfTemplate
    {
        internal readonly CorePdf.PdfTemplate Core;

        PdfTemplate(CorePdf.PdfTemplate core)
        {
            Core = core;
        }

        public static PdfTemplate CreateTemplate(PdfWriter writer, float width, float height)
        {
            return new PdfTemplate(CorePdf.PdfTemplate.CreateTemplate(writer.Core, width, height));
        }

        public void AddImage(Image image)
        {
            Core.AddImage(image.Core);
        }
    }

    public class PdfAnnotation
    {
        internal readonly CorePdf.PdfAnnotation Core;

        PdfAnnotation(CorePdf.PdfAnnotation core)
        {
            Core = core;
        }

        // A /RichMedia annotation over rect whose one asset, named name, is the file of fs, played by a Flash
        // instance once the user activates it; until then the annotation shows its appearance.
        public static PdfAnnotation CreateRichMedia(PdfWriter writer, Rectangle rect, string name, PdfFileSpecification fs)
        {
            CorePdf.PdfIndirectReference file = fs.Core.Reference;

            var instance = new CorePdf.PdfDictionary(CorePdf.PdfName.Richmediainstance);
            instance.Put(CorePdf.PdfName.Subtype, CorePdf.PdfName.Flash);
            instance.Put(CorePdf.PdfName.Asset, file);
            var configuration = new CorePdf.PdfDictionary(CorePdf.PdfName.Richmediaconfiguration);
            configuration.Put(CorePdf.PdfName.Subtype, CorePdf.PdfName.Flash);
            configuration.Put(CorePdf.PdfName.Instances, new CorePdf.PdfArray(instance));
            var names = new CorePdf.PdfArray(new CorePdf.PdfString(name, CorePdf.PdfObject.TEXT_UNICODE));
            names.Add(file);
            var assets = new CorePdf.PdfDictionary();
            assets.Put(CorePdf.PdfName.Names, names);
            var content = new CorePdf.PdfDictionary(CorePdf.PdfName.Richmediacontent);
            content.Put(CorePdf.PdfName.Assets, assets);
            content.Put(CorePdf.PdfName.Configurations, new CorePdf.PdfArray(configuration));

            var activation = new CorePdf.PdfDictionary(CorePdf.PdfName.Richmediaactivation);
            activation.Put(CorePdf.PdfName.Condition, CorePdf.PdfName.Xa);
            var settings = new CorePdf.PdfDictionary(CorePdf.PdfName.Richmediasettings);
            settings.Put(CorePdf.PdfName.Activation, activation);

            var annotation = new CorePdf.PdfAnnotation(writer.Core, rect.Core);
            annotation.Put(CorePdf.PdfName.Subtype, CorePdf.PdfName.Richmedia);
            annotation.Put(CorePdf.PdfName.Richmediacontent, writer.Core.AddToBody(content).IndirectReference);
            annotation.Put(CorePdf.PdfName.Richmediasettings, writer.Core.AddToBody(settings).IndirectReference);
            return new PdfAnnotation(annotation);
        }

        public void SetAppearance(PdfName ap, PdfTemplate template)
        {
            Core.SetAppearance(ap.Core, template.Core);
        }
    }
}
