/*
 * Pulls Base64 payloads out of core-namespace Data elements while copying the rest of a document
 * node by node. Each such element is buffered into an XmlDocument. When a binaries dictionary is
 * supplied and the payload is not empty, the bytes are stored under a fresh GUID-based name, and
 * the element's text is replaced by that name plus a hash attribute. Every other node goes through
 * the base class copier unchanged.
 */
using System;
using System.Collections.Generic;
using System.Xml;

namespace Elnerex.Denali.X5Support {
    internal class DenaliDocumentReaderFilter : DocumentFilter {

        #region Variables

        private static string BinaryFileNameFormat = "{0}.bin";

        #endregion

        #region Constructors

        public DenaliDocumentReaderFilter(XmlReader reader, XmlWriter writer, Dictionary<string, byte[]> binaries) 
            : base(reader, writer, binaries) {
        }

        #endregion

        #region Methods

        /// <summary>
        /// The loop starts on the reader's current node, so a fresh reader in the None state writes
        /// nothing on the first pass. ReadWriteDataElement leaves the reader on the Data element's
        /// closing node, and the loop's Read then steps past it.
        /// </summary>
        public override void Filter() {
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
            if (Binaries != null) {
                // Throws FormatException if the text is not valid Base64. Empty text yields an
                // empty array, and the element is then written as read.
                byte[] data = Convert.FromBase64String(document.DocumentElement.InnerText);
                if ((data != null) && (data.Length > 0)) {
                    // Saves the data into memory. 
                    String fileName = String.Format(BinaryFileNameFormat, Guid.NewGuid());
                    Binaries[fileName] = data;

                    // Changes the inner text of the binary data block to
                    // the data file name.
                    string fileNameText = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(fileName));
                    byte[] fileNameData = System.Text.Encoding.UTF8.GetBytes(fileNameText);

                    XmlElement element = document.DocumentElement;

                    XmlAttribute hashAttribute = document.CreateAttribute(
                        DenaliModelNamespacePrefix, HashLocalName, DenaliModelNamespaceUri
                        );
                    // The hash covers the UTF-8 bytes of the Base64 text now in the element, not
                    // the stored binary.
                    hashAttribute.Value = HashUtilityExtensions.CalculateHash(fileNameData);
                    element.SetAttributeNode(hashAttribute);
                    element.InnerText = fileNameText;
                }
            }

            document.WriteTo(DocumentWriter);
        }

        #endregion

    }
}
