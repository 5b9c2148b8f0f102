/*
 * Copies an XML document node by node. Each Uri element of the MindManager core namespace whose
 * text is a key of Binaries is replaced by a Base64 element holding that binary's data, keeping
 * the element's prefix. Uri elements that match no key, and every node when Binaries is null, are
 * copied unchanged.
 */
using System;
using System.Collections.Generic;
using System.Xml;

namespace Elnerex.Denali.X5Support {

    /// <summary>
    /// Copies a map document and puts each linked binary (a Uri that names one of the binaries)
    /// inline, as a Base64 block holding its data.
    /// </summary>
    internal class MapDocumentReaderFilter : DocumentFilter {

        #region Constructors

        public MapDocumentReaderFilter(XmlReader reader, XmlWriter writer, Dictionary<string, byte[]> binaries)
            : base(reader, writer, binaries) {
        }

        #endregion

        #region Methods

        public override void Filter() {
            do {
                if ((Binaries != null) &&
                    (DocumentReader.NodeType == XmlNodeType.Element) &&
                    (DocumentReader.NamespaceURI == MindManagerCoreNamespaceUri) &&
                    (DocumentReader.LocalName == UriLocalName)) {
                    ReadWriteUriElement();
                } else {
                    ReadWriteXmlNode(DocumentReader, DocumentWriter);
                }
            } while (DocumentReader.Read());
        }

        private void ReadWriteUriElement() {
            XmlDocument document = ReadElementIntoXmlDocument(DocumentReader);
            XmlElement element = document.DocumentElement;

            byte[] data;
            // The lookup uses the element's whole text with the default string comparer, so the
            // Uri must equal a key exactly, case included.
            if (Binaries.TryGetValue(element.InnerText, out data)) {
                // WriteElementString writes only text, so attributes of the Uri element are not
                // carried into the new Base64 element.
                DocumentWriter.WriteElementString(element.Prefix, Base64LocalName, MindManagerCoreNamespaceUri, Convert.ToBase64String(data));
            } else {
                document.WriteTo(DocumentWriter);
            }
        }

        #endregion

    }
}
