/*
 * Converts a map document stream into another XML form and exposes the result and its map
 * identifier. The converted document is built on first use: MapDocumentReaderFilter pre-processes
 * the source into a buffer, and GetDenaliXmlFromMindManagerXml from the base class transforms that
 * buffer. The result is cached in a MemoryStream that is rewound before every read. WriteTo and
 * GetBase64MapId read that cache, while WriteToMindManagerXml re-reads the source from its
 * recorded start. Dispose releases the cache, and a later call rebuilds it.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using System.Xml.XPath;

namespace Elnerex.Denali.X5Support {

    public class X5XmlReader : X5XmlUtility, IDisposable {

        #region Variables

        private static string MapLocalName = "Map";
        private static string IdLocalName = "Id";

        private static string DenaliCoreNamespaceUri = "http://schemas.elnerex.com/Denali/Core/2005";
        private static string DenaliModelNamespaceUri = "http://schemas.elnerex.com/Denali/Model/2005";

        private static string EmptyXmlMessage = "Transformed XML content is empty.";
        private static string MapIdNotFoundMessage = "Map ID not found.";

        /// <summary>
        /// Cached after the first successful lookup, so later calls skip the document scan.
        /// </summary>
        private string _base64MapId;
        /// <summary>
        /// The converted document, built lazily. It is null until PrepareDenaliDocumentStream runs,
        /// and null again after Dispose.
        /// </summary>
        private MemoryStream _denaliDocumentStream;

        private readonly Stream _mapDocumentStream;
        /// <summary>
        /// Position of the source stream when this object was built, or 0 for a null or unseekable
        /// stream. Every pass over a seekable source seeks back here first.
        /// </summary>
        private readonly long _mapDocumentStartPosition;
        private readonly Dictionary<string, byte[]> _binaries;
        private readonly bool _isConvertImageToPng;

        #endregion

        #region Constructors

        public X5XmlReader(Stream mapDocumentStream) : this(mapDocumentStream, null, false) { }
        public X5XmlReader(Stream mapDocumentStream, bool isConvertImageToPng) : this(mapDocumentStream, null, isConvertImageToPng) { }
        public X5XmlReader(Stream mapDocumentStream, Dictionary<string, byte[]> binaries) : this(mapDocumentStream, binaries, false) { }

        public X5XmlReader(Stream mapDocumentStream, Dictionary<string, byte[]> binaries, bool isConvertImageToPng) {
            _mapDocumentStream = mapDocumentStream;
            _mapDocumentStartPosition = (mapDocumentStream != null && mapDocumentStream.CanSeek) ? mapDocumentStream.Position : 0;
            _binaries = binaries;
            _isConvertImageToPng = isConvertImageToPng;
        }

        #endregion

        #region IDisposable Members

        public void Dispose() {
            if (_denaliDocumentStream != null) {
                _denaliDocumentStream.Dispose();
                _denaliDocumentStream = null;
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
            // Rewinds the cached document to position 0, building it first if needed. The reader
            // below does not close the MemoryStream when disposed, so the cache stays usable.
            PrepareDenaliDocumentStream();

            XmlReaderSettings settings = new XmlReaderSettings();
            // Fragment conformance matches the Fragment setting the cached document was written
            // with.
            settings.ConformanceLevel = ConformanceLevel.Fragment;
            settings.IgnoreWhitespace = false;

            using (XmlReader denaliXmlReader = XmlReader.Create(_denaliDocumentStream, settings)) {
                DenaliDocumentWriterFilter filter = new DenaliDocumentWriterFilter(denaliXmlReader, writer, _binaries, _isConvertImageToPng);
                filter.Filter();
            }
        }

        /// <summary>
        /// Gets the X5 XML via writer.
        /// </summary>
        /// <param name="writer">
        /// The writer.
        /// </param>
        public void WriteToMindManagerXml(XmlWriter writer) {
            XmlReaderSettings readerSettings = new XmlReaderSettings();
            readerSettings.ConformanceLevel = ConformanceLevel.Fragment;
            readerSettings.IgnoreWhitespace = false;

            // Each call rewinds a seekable source to its recorded start, so this method can run
            // before or after the converted document is built.
            if (_mapDocumentStream.CanSeek) {
                _mapDocumentStream.Seek(_mapDocumentStartPosition, SeekOrigin.Begin);
            }

            using (XmlReader mindManagerXmlReader = XmlReader.Create(_mapDocumentStream, readerSettings)) {
                MapDocumentWriterFilter filter = new MapDocumentWriterFilter(mindManagerXmlReader, writer, _binaries);
                filter.ConvertImagesToPng(true);
                filter.Filter();
            }
        }

        public string GetBase64MapId() {
            if (_base64MapId == null) {
                PrepareDenaliDocumentStream();

                XmlReaderSettings settings = new XmlReaderSettings();
                settings.ConformanceLevel = ConformanceLevel.Fragment;
                settings.IgnoreWhitespace = false;

                using (XmlReader reader = XmlReader.Create(_denaliDocumentStream, settings)) {
                    // Scans node by node until the first Map element in the core namespace. The
                    // outer break ends the scan at that element whether or not an Id attribute was
                    // found on it.
                    do {
                        // Locate the Map element.
                        if ((reader.NodeType == XmlNodeType.Element) && 
                            (reader.NamespaceURI == DenaliCoreNamespaceUri) &&
                            (reader.LocalName == MapLocalName)) {
                            // Search attribute Id.
                            while (reader.MoveToNextAttribute()) {
                                // Called from the element, MoveToNextAttribute moves to the first
                                // attribute and then steps through the rest.
                                if ((reader.NamespaceURI == DenaliModelNamespaceUri) &&
                                    (reader.LocalName == IdLocalName)) {

                                    if (reader.ReadAttributeValue()) {
                                        // Takes the first text piece of the attribute value.
                                        _base64MapId = reader.Value;
                                        break;
                                    }
                                }
                            }

                            break;
                        }
                    } while (reader.Read());
                }

                // Throws when no matching Map element or Id attribute exists. Nothing is cached in
                // that case, so the next call scans again.
                if (_base64MapId == null) {
                    throw new InvalidDataException(MapIdNotFoundMessage);
                }
            }

            return _base64MapId;
        }

        public Guid GetMapId() {
            // The Guid constructor needs exactly 16 bytes, so an Id that decodes to any other
            // length throws ArgumentException. Invalid Base64 throws FormatException.
            return new Guid(Convert.FromBase64String(GetBase64MapId()));
        }

        #region Worker Methods

        private void PrepareDenaliDocumentStream() {
            if (_denaliDocumentStream == null) {
                GetDenaliDocument(out _denaliDocumentStream);

                // An empty transformation result throws InvalidDataException.
                if (_denaliDocumentStream.Length <= 0) {
                    throw new InvalidDataException(EmptyXmlMessage);
                }
            }

            // Runs on every call so each reader of the cache starts at the beginning.
            _denaliDocumentStream.Seek(0, SeekOrigin.Begin);
        }

        private void GetDenaliDocument(out MemoryStream denaliDocumentStream) {
            using (MemoryStream partialDocumentStream = new MemoryStream()) {
                XmlWriterSettings documentWriterSettings = new XmlWriterSettings();
                documentWriterSettings.Encoding = System.Text.Encoding.UTF8;

                XmlReaderSettings readerSettings = new XmlReaderSettings();
                readerSettings.IgnoreWhitespace = false;

                if (_mapDocumentStream.CanSeek) {
                    _mapDocumentStream.Seek(_mapDocumentStartPosition, SeekOrigin.Begin);
                }

                using (XmlReader mindManagerReader = XmlReader.Create(_mapDocumentStream, readerSettings)) {
                    // The writer is disposed before the rewind below, flushing its UTF-8 output
                    // into the buffer.
                    using (XmlWriter documentWriter = XmlWriter.Create(partialDocumentStream, documentWriterSettings)) {
                        MapDocumentReaderFilter filter = new MapDocumentReaderFilter(mindManagerReader, documentWriter, _binaries);
                        filter.Filter();
                    }
                }

                partialDocumentStream.Seek(0, SeekOrigin.Begin);
                // In the second stage, the pre-processed buffer is loaded as an XPathDocument and
                // passed to GetDenaliXmlFromMindManagerXml. The result is written into a new
                // MemoryStream returned through the out parameter.
                TransformMapDocument(partialDocumentStream, out denaliDocumentStream);
            }
        }

        private void TransformMapDocument(Stream mapDocumentStream, out MemoryStream denaliDocumentStream) {
            denaliDocumentStream = new MemoryStream();

            XmlWriterSettings settings = new XmlWriterSettings();
            settings.ConformanceLevel = ConformanceLevel.Fragment;
            settings.Encoding = System.Text.Encoding.UTF8;

            // The writer uses Fragment conformance and UTF-8. Disposing it flushes the output into
            // the new stream before the caller checks its Length.
            using (XmlWriter documentWriter = XmlWriter.Create(denaliDocumentStream, settings)) {
                GetDenaliXmlFromMindManagerXml(new XPathDocument(mapDocumentStream), documentWriter);
            }
        }

        #endregion

        #endregion

    }
}
