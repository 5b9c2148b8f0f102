/*
 * Copies an XML document node by node, stopping on each data element of the Denali core namespace
 * to rewrite it. Its Base64 text is decoded, swapped for the matching entry of Binaries when
 * GetBinaryFileName returns a name, and optionally passed through ConvertToPng. It is then encoded
 * again and stamped with a hash attribute. Every other node goes through ReadWriteXmlNode, and the
 * conversion flag is fixed at construction and read for each data element.
 */
using System;
using System.Collections.Generic;
using System.Xml;

namespace Elnerex.Denali.X5Support {

    /// <summary>
    /// Copies a Denali document and writes each binary data block with its hash: a block that
    /// names one of the binaries gets that binary back, and images are re-encoded as PNG if asked.
    /// </summary>
    internal class DenaliDocumentWriterFilter : DocumentFilter {

        #region Variables

        private readonly bool _convertToPng;

        #endregion

        #region Constructors

        public DenaliDocumentWriterFilter(XmlReader reader, XmlWriter writer, Dictionary<string, byte[]> binaries, bool convertToPng)
            : base(reader, writer, binaries) {
            _convertToPng = convertToPng;
        }

        #endregion

        #region Methods

        public override void Filter() {
            // The do/while handles the node the reader already stands on before the first Read is
            // made.
            do {
                if ((DocumentReader.NodeType == XmlNodeType.Element) &&
                    (DocumentReader.NamespaceURI == DenaliCoreNamespaceUri) &&
                    (DocumentReader.LocalName == DataLocalName)) {
                    ReadWriteDataElement();
                } else {
                    ReadWriteXmlNode(DocumentReader, DocumentWriter);
                }
            } while (DocumentReader.Read());
        }

        private void ReadWriteDataElement() {
            XmlDocument document = ReadElementIntoXmlDocument(DocumentReader);
            XmlElement element = document.DocumentElement;

            byte[] data = Convert.FromBase64String(element.InnerText);
            string fileName = GetBinaryFileName(data);
            if (fileName != null) {
                // The Dictionary indexer throws KeyNotFoundException if the returned name is not a
                // key of Binaries.
                data = Binaries[fileName];
            }

            if (_convertToPng) {
                data = ConvertToPng(data);
            }

            string dataText = Convert.ToBase64String(data);
            XmlAttribute hashAttribute = document.CreateAttribute(
                DenaliModelNamespacePrefix, HashLocalName, DenaliModelNamespaceUri
                );
            // The hash is taken over the UTF-8 bytes of the Base64 text, not over the raw data,
            // and after the PNG step, so it matches exactly the text written on the lines that
            // follow.
            hashAttribute.Value = HashUtilityExtensions.CalculateHash(System.Text.Encoding.UTF8.GetBytes(dataText));
            element.SetAttributeNode(hashAttribute);
            element.InnerText = dataText;

            document.WriteTo(DocumentWriter);
        }

        #endregion

    }
}
