/*
 * Converts XML between the map form and the Denali form in one recursive walk. AddSchema collects
 * the map schemas, and InitializeSchemas must run after the last of them. Only then are the name
 * tables filled that WriteElement uses to decide which elements to rename; without that call every
 * element is copied unchanged. Both public conversions share one XPathNavigator, which the walk
 * moves in place and returns to each parent. The writer's output therefore follows the source
 * document's order.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using System.Xml.Schema;
using System.Xml.XPath;

namespace Elnerex.Denali.Client {

    /// <summary>
    /// Converts map XML to Denali XML and back. The map schemas name the map elements: each one
    /// becomes the Denali Core element of the same local name (the Core Base64 block becomes Data),
    /// and its unqualified attributes become Denali Model properties. All else is copied as it is.
    /// </summary>
    public class DenaliApplication {

        #region Variables

        /// <summary>
        /// Prefixes and namespaces the Denali side is written with.
        /// </summary>
        private static string DenaliCoreNamespacePrefix = "c";
        private static string DenaliCoreNamespaceUri = "http://schemas.elnerex.com/Denali/Core/2005";
        private static string DenaliModelNamespacePrefix = "m";
        private static string DenaliModelNamespaceUri = "http://schemas.elnerex.com/Denali/Model/2005";

        /// <summary>
        /// Only the Base64 element of this namespace gets the name Data; an element of that name in
        /// any other namespace keeps it.
        /// </summary>
        private static string MapCoreNamespaceUri = "http://schemas.elnerex.com/MindManager/Core/2003";
        private static string MapBinaryLocalName = "Base64";
        private static string DenaliBinaryLocalName = "Data";

        // The properties the Denali model keeps of its own; a map has none of them.
        private static string[] DenaliOnlyPropertyNames = { "Hash" };

        /// <summary>
        /// Collects schemas from AddSchema until InitializeSchemas compiles them.
        /// </summary>
        private readonly XmlSchemaSet _schemas = new XmlSchemaSet();

        /// <summary>
        /// Map element name to Denali local name; used when converting to Denali.
        /// </summary>
        private readonly Dictionary<XmlQualifiedName, string> _denaliNames = new Dictionary<XmlQualifiedName, string>();
        /// <summary>
        /// Keyed by local name alone: if two map namespaces define the same local name, the one
        /// read later overwrites the other.
        /// </summary>
        private readonly Dictionary<string, XmlQualifiedName> _mapNames = new Dictionary<string, XmlQualifiedName>();
        /// <summary>
        /// Map namespace to the prefix its schema declared for it; used to write converted elements
        /// back.
        /// </summary>
        private readonly Dictionary<string, string> _mapPrefixes = new Dictionary<string, string>();

        #endregion

        #region Methods

        /// <summary>
        /// Schema errors are not handled here, since no validation handler is passed.
        /// </summary>
        public void AddSchema(byte[] schema) {
            using (MemoryStream stream = new MemoryStream(schema)) {
                _schemas.Add(XmlSchema.Read(stream, null));
            }
        }

        /// <summary>
        /// Compiles the schemas and reads the map elements and their namespace prefixes from them.
        /// </summary>
        public void InitializeSchemas() {
            // Compiling first fills GlobalElements, which the second loop reads.
            _schemas.Compile();

            foreach (XmlSchema schema in _schemas.Schemas()) {
                foreach (XmlQualifiedName prefix in schema.Namespaces.ToArray()) {
                    if (prefix.Namespace == schema.TargetNamespace) {
                        // A namespace that several schemas declare keeps the prefix read last.
                        _mapPrefixes[prefix.Namespace] = prefix.Name;
                    }
                }
            }

            foreach (XmlSchemaElement element in _schemas.GlobalElements.Values) {
                XmlQualifiedName mapName = element.QualifiedName;
                // E.g. the Base64 element of the map core namespace becomes Data; an element named
                // X in any map namespace stays X.
                string denaliName = ((mapName.Namespace == MapCoreNamespaceUri) && (mapName.Name == MapBinaryLocalName))
                    ? DenaliBinaryLocalName : mapName.Name;
                _denaliNames[mapName] = denaliName;
                _mapNames[denaliName] = mapName;
            }
        }

        /// <summary>
        /// The strip flag has no effect in this direction, so false is passed.
        /// </summary>
        public void GetDenaliXmlFromMindManagerXml(IXPathNavigable mindManagerXml, XmlWriter writer) {
            WriteNode(mindManagerXml.CreateNavigator(), writer, true, false);
        }

        public void GetMindManagerXmlFromDenaliXml(IXPathNavigable denaliXml, XmlWriter writer, bool stripDenaliOnlyProperties) {
            WriteNode(denaliXml.CreateNavigator(), writer, false, stripDenaliOnlyProperties);
        }

        /// <summary>
        /// Text, whitespace and other node types fall to the default case and are written as
        /// escaped text. Attributes are not reached, since WriteChildren walks only child nodes.
        /// </summary>
        private void WriteNode(XPathNavigator node, XmlWriter writer, bool toDenali, bool stripDenaliOnlyProperties) {
            switch (node.NodeType) {
                case XPathNodeType.Root:
                    WriteChildren(node, writer, toDenali, stripDenaliOnlyProperties);
                    break;
                case XPathNodeType.Element:
                    WriteElement(node, writer, toDenali, stripDenaliOnlyProperties);
                    break;
                case XPathNodeType.Comment:
                    writer.WriteComment(node.Value);
                    break;
                case XPathNodeType.ProcessingInstruction:
                    writer.WriteProcessingInstruction(node.Name, node.Value);
                    break;
                default:
                    writer.WriteString(node.Value);
                    break;
            }
        }

        private void WriteChildren(XPathNavigator node, XmlWriter writer, bool toDenali, bool stripDenaliOnlyProperties) {
            if (node.MoveToFirstChild()) {
                do {
                    WriteNode(node, writer, toDenali, stripDenaliOnlyProperties);
                } while (node.MoveToNext());

                // Returns the navigator to the node, so the caller's MoveToNext continues among
                // its siblings.
                node.MoveToParent();
            }
        }

        private void WriteElement(XPathNavigator element, XmlWriter writer, bool toDenali, bool stripDenaliOnlyProperties) {
            string denaliName = null;
            XmlQualifiedName mapName = null;
            bool isConverted;

            if (toDenali) {
                isConverted = _denaliNames.TryGetValue(new XmlQualifiedName(element.LocalName, element.NamespaceURI), out denaliName);
            } else {
                // Back conversion renames only Denali Core elements whose local name came from a
                // schema.
                isConverted = (element.NamespaceURI == DenaliCoreNamespaceUri) && _mapNames.TryGetValue(element.LocalName, out mapName);
            }

            if (!isConverted) {
                writer.WriteStartElement(element.Prefix, element.LocalName, element.NamespaceURI);
            } else if (toDenali) {
                writer.WriteStartElement(DenaliCoreNamespacePrefix, denaliName, DenaliCoreNamespaceUri);
            } else {
                string prefix;
                // With no declared prefix, prefix stays null and the writer chooses one.
                _mapPrefixes.TryGetValue(mapName.Namespace, out prefix);
                writer.WriteStartElement(prefix, mapName.Name, mapName.Namespace);
            }

            // XPathNavigator does not count namespace declarations as attributes; the writer
            // declares what the written names need.
            if (element.MoveToFirstAttribute()) {
                do {
                    // A property: an unqualified map attribute, or a Denali Model one.
                    bool isProperty = isConverted && (element.NamespaceURI == (toDenali ? String.Empty : DenaliModelNamespaceUri));
                    // To Denali, each unqualified attribute of a converted element becomes a Model
                    // attribute, e.g. Text="a" becomes m:Text="a".
                    if (isProperty && toDenali) {
                        writer.WriteAttributeString(DenaliModelNamespacePrefix, element.LocalName, DenaliModelNamespaceUri, element.Value);
                    } else if (isProperty && (Array.IndexOf(DenaliOnlyPropertyNames, element.LocalName) < 0)) {
                        writer.WriteAttributeString(element.LocalName, element.Value);
                    } else if (!isProperty || !stripDenaliOnlyProperties) {
                        writer.WriteAttributeString(element.Prefix, element.LocalName, element.NamespaceURI, element.Value);
                    }
                } while (element.MoveToNextAttribute());

                // Moves back from the attributes to the element before its children are written.
                element.MoveToParent();
            }

            WriteChildren(element, writer, toDenali, stripDenaliOnlyProperties);
            writer.WriteEndElement();
        }

        #endregion

    }
}
