/*
 * Copies a schema document through the base copier while dropping every documentation element in
 * the XML Schema namespace, along with its content.
 */
using System.Xml;

namespace Elnerex.Denali.X5Support {

    internal class MapSchemaWriterFilter : DocumentFilter {

        #region Variables

        private static string DocumentationLocalName = "documentation";
        private static string XmlSchemaNamespaceUri = "http://www.w3.org/2001/XMLSchema";

        #endregion

        #region Constructors

        public MapSchemaWriterFilter(XmlReader reader, XmlWriter writer)
            : base(reader, writer, null) {
        }

        #endregion

        #region Methods

        public override void Filter() {
            do {
                if ((DocumentReader.NodeType == XmlNodeType.Element) &&
                    (DocumentReader.NamespaceURI == XmlSchemaNamespaceUri) &&
                    (DocumentReader.LocalName == DocumentationLocalName)) {
                    // SkipElement leaves the reader on the element's end tag, so the loop's Read
                    // moves to the node after it.
                    SkipElement(DocumentReader);
                } else {
                    ReadWriteXmlNode(DocumentReader, DocumentWriter);
                }
            } while (DocumentReader.Read());
        }

        #endregion

    }
}
