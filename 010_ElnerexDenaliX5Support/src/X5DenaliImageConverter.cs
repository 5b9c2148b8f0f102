/*
 * Rewrites a document stream in two passes through an in-memory buffer. First,
 * DenaliDocumentReaderFilter moves the Base64 payloads of Data elements into a local dictionary
 * and writes the reduced document to the buffer. The buffer is then read back through
 * DenaliDocumentWriterFilter with that same dictionary and its flag set to true. The result goes
 * to the caller's writer.
 */
using System.Collections.Generic;
using System.IO;
using System.Xml;

namespace Elnerex.Denali.X5Support {
    public class X5DenaliImageConverter {

        #region Variables

        private readonly Stream _denaliDocumentStream;

        #endregion

        #region Constructors

        public X5DenaliImageConverter(Stream denaliDocumentStream) {
            _denaliDocumentStream = denaliDocumentStream;
        }

        #endregion

        #region Methods

        public void WriteTo(XmlWriter writer) {
            XmlReaderSettings settings = new XmlReaderSettings();
            settings.IgnoreWhitespace = false;

            // Reading starts at the stream's current position; the stream is not rewound here.
            // Whitespace is kept so it reaches the output.
            using (XmlReader documentReader = XmlReader.Create(_denaliDocumentStream, settings)) {
                ConvertImages(documentReader, writer);
            }
        }

        public void WriteTo(Stream stream) {
            XmlReaderSettings settings = new XmlReaderSettings();
            settings.IgnoreWhitespace = false;

            using (XmlReader documentReader = XmlReader.Create(_denaliDocumentStream, settings)) {
                XmlWriterSettings writerSettings = new XmlWriterSettings();

                // Uses default writer settings. Disposing this XmlWriter at the end flushes its
                // output into the caller's stream.
                using (XmlWriter documentWriter = XmlWriter.Create(stream, writerSettings)) {
                    ConvertImages(documentReader, documentWriter);
                }
            }
        }

        #region Worker Methods

        private void ConvertImages(XmlReader documentReader, XmlWriter documentWriter) {
            Dictionary<string, byte[]> binaries = new Dictionary<string, byte[]>();

            using (MemoryStream stream = new MemoryStream()) {
                XmlWriterSettings settings = new XmlWriterSettings();
                using (XmlWriter writer = XmlWriter.Create(stream, settings)) {
                    DenaliDocumentReaderFilter readerFilter = new DenaliDocumentReaderFilter(
                        documentReader, writer, binaries);
                    readerFilter.Filter();
                }

                // The first writer was disposed above, flushing its output, so the buffer is
                // complete before it is rewound for the second pass.
                stream.Seek(0, SeekOrigin.Begin);

                XmlReaderSettings readerSettings = new XmlReaderSettings();
                readerSettings.IgnoreWhitespace = false;

                using (XmlReader reader = XmlReader.Create(stream, readerSettings)) {
                    DenaliDocumentWriterFilter writerFilter = new DenaliDocumentWriterFilter(
                        reader, documentWriter, binaries, true);
                    writerFilter.Filter();
                }
            }
        }

        #endregion

        #endregion

    }
}
