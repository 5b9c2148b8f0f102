/*
 * Copies an XML document node by node, stopping on each Base64 element of the MindManager core
 * namespace. Its text is decoded and given to GetBinaryFileName, and a returned name replaces the
 * element by a Uri element holding that name. Otherwise the element is written back, its data run
 * through ConvertToPng when ConvertImagesToPng(true) was called before Filter.
 */
using System;
using System.Collections.Generic;
using System.Xml;

namespace Elnerex.Denali.X5Support {

    /// <summary>
    /// Copies a map document. A Base64 block that names one of the binaries becomes a Uri of
    /// that binary; the other Base64 blocks keep their data, re-encoded as PNG if asked.
    /// </summary>
    internal class MapDocumentWriterFilter : DocumentFilter {

        #region Variables

        /// <summary>
        /// False unless ConvertImagesToPng sets it; it is read at each Base64 element, so it has to
        /// be set before Filter runs.
        /// </summary>
        private bool _convertImagesToPng;

        #endregion

        #region Constructors

        public MapDocumentWriterFilter(XmlReader reader, XmlWriter writer, Dictionary<string, byte[]> binaries)
            : base(reader, writer, binaries) {
        }

        #endregion

        #region Methods

        public void ConvertImagesToPng(bool convertImagesToPng) {
            _convertImagesToPng = convertImagesToPng;
        }

        public override void Filter() {
            do {
                if ((DocumentReader.NodeType == XmlNodeType.Element) &&
                    (DocumentReader.NamespaceURI == MindManagerCoreNamespaceUri) &&
                    (DocumentReader.LocalName == Base64LocalName)) {
                    ReadWriteBase64Element();
                } else {
                    ReadWriteXmlNode(DocumentReader, DocumentWriter);
                }
            } while (DocumentReader.Read());
        }

        private void ReadWriteBase64Element() {
            XmlDocument document = ReadElementIntoXmlDocument(DocumentReader);
            XmlElement element = document.DocumentElement;

            // The bytes are decoded even when no conversion is asked, since GetBinaryFileName
            // needs them; text that is not valid Base64 throws FormatException here.
            byte[] data = Convert.FromBase64String(element.InnerText);
            string fileName = GetBinaryFileName(data);
            if (fileName != null) {
                DocumentWriter.WriteElementString(element.Prefix, UriLocalName, MindManagerCoreNamespaceUri, fileName);
                // Returning here skips the PNG step, so a linked binary is not converted, and
                // attributes of the Base64 element are dropped.
                return;
            }

            if (_convertImagesToPng) {
                element.InnerText = Convert.ToBase64String(ConvertToPng(data));
            }

            document.WriteTo(DocumentWriter);
        }

        #endregion

    }
}
