/*
 * Converts a source document, given as a stream or as an IXPathNavigable, into the map format and
 * writes it out. The first WriteTo builds the result in two stages. DenaliDocumentReaderFilter
 * copies the source into a buffer, moving Data payloads into the binaries dictionary when one is
 * supplied. GetMindManagerXmlFromDenaliXml from the base class then transforms that buffer. The
 * result is cached in a MemoryStream that is rewound for each WriteTo and read through
 * MapDocumentWriterFilter; Dispose drops the cache.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using System.Xml.XPath;

namespace Elnerex.Denali.X5Support {

    public class X5XmlWriter : X5XmlUtility, IDisposable {

        #region Variables

        private static string EmptyMapContentMessage = "Transformed map content is empty.";

        /// <summary>
        /// The cached transformation result. It is null until the first WriteTo, and null again
        /// after Dispose.
        /// </summary>
        private MemoryStream _mapDocumentStream;

        /// <summary>
        /// Every chained constructor passes null for one of these two sources.
        /// GetDenaliDocumentReader checks the stream first.
        /// </summary>
        private readonly Stream _denaliDocumentStream;
        private readonly IXPathNavigable _denaliXPathNavigableDocument;

        /// <summary>
        /// Null for the public constructors, in which case DenaliDocumentReaderFilter writes Data
        /// elements without extracting them.
        /// </summary>
        private readonly Dictionary<string, byte[]> _binaries;

        private readonly bool _stripDenaliOnlyProperties;

        #endregion

        #region Constructors

        public X5XmlWriter(IXPathNavigable denaliXPathNavigableDocument) : this(null, denaliXPathNavigableDocument, null, false) { }
        public X5XmlWriter(Stream denaliDocumentStream) : this(denaliDocumentStream, null, null, false) { }
        public X5XmlWriter(IXPathNavigable denaliXPathNavigableDocument, bool stripDenaliOnlyProperties) : this(null, denaliXPathNavigableDocument, null, stripDenaliOnlyProperties) { }
        public X5XmlWriter(Stream denaliDocumentStream, bool stripDenaliOnlyProperties) : this(denaliDocumentStream, null, null, stripDenaliOnlyProperties) { }

        internal X5XmlWriter(Stream denaliDocumentStream, Dictionary<string, byte[]> binaries, bool stripDenaliOnlyProperties) 
            : this(denaliDocumentStream, null, binaries, stripDenaliOnlyProperties) {
        }

        internal X5XmlWriter(IXPathNavigable denaliXPathNavigableDocument, Dictionary<string, byte[]> binaries, bool stripDenaliOnlyProperties)
            : this(null, denaliXPathNavigableDocument, binaries, stripDenaliOnlyProperties) {
        }

        private X5XmlWriter(Stream denaliDocumentStream, IXPathNavigable denaliXPathNavigableDocument, 
                            Dictionary<string, byte[]> binaries, bool stripDenaliOnlyProperties) {
            _denaliDocumentStream = denaliDocumentStream;
            _denaliXPathNavigableDocument = denaliXPathNavigableDocument;
            _binaries = binaries;
            _stripDenaliOnlyProperties = stripDenaliOnlyProperties;
        }

        #endregion

        #region IDisposable Members

        public void Dispose() {
            if (_mapDocumentStream != null) {
                _mapDocumentStream.Dispose();
                _mapDocumentStream = null;
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Gets the document via writer.
        /// </summary>
        /// <param name="writer">
        /// The writer.
        /// </param>
        public void WriteTo(XmlWriter writer) {
            // Builds the cached result on the first call and then rewinds it, so the source is
            // read only during that first build.
            PrepareMapDocumentStream();

            XmlReaderSettings settings = new XmlReaderSettings();
            settings.IgnoreWhitespace = false;

            using (XmlReader mindManagerXmlReader = XmlReader.Create(_mapDocumentStream, settings)) {
                MapDocumentWriterFilter filter = new MapDocumentWriterFilter(mindManagerXmlReader, writer, _binaries);
                filter.Filter();
            }
        }

        #region Worker Methods

        private void PrepareMapDocumentStream() {
            if (_mapDocumentStream == null) {
                GetMapDocument(out _mapDocumentStream);

                // Throws InvalidDataException when the transformation wrote nothing.
                if (_mapDocumentStream.Length <= 0) {
                    throw new InvalidDataException(EmptyMapContentMessage);
                }
            }

            _mapDocumentStream.Seek(0, SeekOrigin.Begin);
        }

        private void GetMapDocument(out MemoryStream mapDocumentStream) {
            using (MemoryStream partialDocumentStream = new MemoryStream()) {
                XmlWriterSettings documentWriterSettings = new XmlWriterSettings();
                documentWriterSettings.Encoding = System.Text.Encoding.UTF8;

                using (XmlReader denaliXmlReader = GetDenaliDocumentReader()) {
                    using (XmlWriter documentWriter = XmlWriter.Create(partialDocumentStream, documentWriterSettings)) {
                        DenaliDocumentReaderFilter filter = new DenaliDocumentReaderFilter(denaliXmlReader, documentWriter, _binaries);
                        filter.Filter();
                    }
                }

                // The filter's writer was disposed above, so the UTF-8 buffer is complete before
                // it is rewound for the transform.
                partialDocumentStream.Seek(0, SeekOrigin.Begin);
                TransformDenaliDocument(partialDocumentStream, out mapDocumentStream);
            }
        }

        private void TransformDenaliDocument(Stream denaliDocumentStream, out MemoryStream mapDocumentStream) {
            mapDocumentStream = new MemoryStream();

            XmlWriterSettings settings = new XmlWriterSettings();
            using (XmlWriter documentWriter = XmlWriter.Create(mapDocumentStream, settings)) {
                XmlReaderSettings readerSettings = new XmlReaderSettings();
                readerSettings.IgnoreWhitespace = false;

                XmlReader reader = XmlReader.Create(denaliDocumentStream, readerSettings);
                // XmlSpace.Preserve keeps whitespace-only text nodes in the navigable document
                // passed to the transform.
                XPathDocument document = new XPathDocument(reader, XmlSpace.Preserve);
                GetMindManagerXmlFromDenaliXml(document, documentWriter, _stripDenaliOnlyProperties);
            }
        }

        private XmlReader GetDenaliDocumentReader() {
            XmlReader reader = null;
            if (_denaliDocumentStream != null) {
                XmlReaderSettings settings = new XmlReaderSettings();
                settings.IgnoreWhitespace = false;

                reader = XmlReader.Create(_denaliDocumentStream, settings);
            }
            else if (_denaliXPathNavigableDocument != null) {
                // A navigable source is read through ReadSubtree from a fresh navigator, starting
                // at the navigator's initial position. Null is returned when neither source was
                // supplied.
                reader = _denaliXPathNavigableDocument.CreateNavigator().ReadSubtree();
            }

            return reader;
        }

        #endregion

        #endregion

    }
}
