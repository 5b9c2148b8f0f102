/*
 * Supplies the streaming copy machinery the document filters build on: a reader and writer pair,
 * an optional dictionary of extracted binaries, and helpers that copy, buffer or skip XML nodes.
 * Subclasses such as MapSchemaWriterFilter implement Filter as a loop over the reader. That loop
 * hands most nodes to ReadWriteXmlNode and diverts chosen elements to ReadElementIntoXmlDocument
 * or SkipElement. ReadWriteXmlNode keeps a stack of the currently open elements, which
 * PeekElements reads. ConvertToPng and GetBinaryFileName are standalone helpers for binary
 * payloads.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Text;
using System.Xml;

namespace Elnerex.Denali.X5Support {

    internal abstract class DocumentFilter {
        #region Constants

        /// <summary>
        /// Number of characters pulled per ReadValueChunk call when copying text nodes.
        /// </summary>
        private const int ChunkBufferSize = 1024;

        #endregion

        #region Variables

        private readonly XmlReader _documentReader;
        private readonly XmlWriter _documentWriter;
        private readonly Dictionary<string, byte[]> _binaries;

        /// <summary>
        /// Names of the elements open at the reader's position, with the innermost on top. Pushed
        /// on start tags and popped on empty elements and end tags, it is shared by every copy on
        /// this instance, including those made through ReadWriteElement.
        /// </summary>
        private readonly Stack<X5XmlElement> _elements = new Stack<X5XmlElement>();

        #endregion

        #region Constructors

        public DocumentFilter(XmlReader reader, XmlWriter writer, Dictionary<string, byte[]> binaries) {
            _documentReader = reader;
            _documentWriter = writer;
            _binaries = binaries;
        }

        #endregion

        #region Methods

        /// <summary>
        /// Implementations drive DocumentReader from its current node onward, writing to
        /// DocumentWriter.
        /// </summary>
        public abstract void Filter();

        /// <summary>
        /// Reads the current element and output it into XmlDocument.
        /// </summary>
        /// <param name="reader">
        /// The XmlReader that stated on the element to read.
        /// </param>
        /// <returns>
        /// XmlDocument.
        /// </returns>
        /// <remarks>
        /// Initial intent of this method is to read IIM (Inline Image) into
        /// XmlDocument.
        /// 
        /// The behavior of this method is to read and write the specified
        /// XmlReader's current element, and its descendants, if any, into
        /// the XmlDocument.
        /// </remarks>
        protected XmlDocument ReadElementIntoXmlDocument(XmlReader reader) {
            // The subtree is first serialized to a UTF-8 buffer and then parsed. Fragment
            // conformance lets the writer take a lone element without starting a document. When
            // the reader starts on an element, the buffer holds a single root and Load can read
            // it.
            XmlDocument document = new XmlDocument();
            using (MemoryStream stream = new MemoryStream()) {
                XmlWriterSettings settings = new XmlWriterSettings();
                settings.ConformanceLevel = ConformanceLevel.Fragment;
                settings.Encoding = System.Text.Encoding.UTF8;
                using (XmlWriter writer = XmlWriter.Create(stream, settings)) {
                    ReadWriteElement(reader, writer);
                }

                // The writer's using block has ended by now, which flushes its buffered output
                // into the stream. Seeking back to zero lets Load read from the start.
                stream.Seek(0, SeekOrigin.Begin);
                document.Load(stream);
            }

            return document;
        }

        protected void ReadWriteXmlNode(XmlReader reader, XmlWriter writer) {
            if (reader.NodeType == XmlNodeType.Element) {
                // The push happens before the empty-element check below, so an empty element is
                // pushed and popped in the same call.
                _elements.Push(new X5XmlElement(reader.NamespaceURI, reader.LocalName));
                writer.WriteStartElement(reader.Prefix, reader.LocalName, reader.NamespaceURI);

                // Writes the attributes.
                if (reader.MoveToFirstAttribute()) {
                    do {
                        // Attribute values are copied piece by piece through ReadAttributeValue,
                        // so entity references inside a value stay references instead of being
                        // expanded.
                        writer.WriteStartAttribute(reader.Prefix, reader.LocalName, reader.NamespaceURI);

                        while (reader.ReadAttributeValue()) {
                            if (reader.NodeType == XmlNodeType.EntityReference) {
                                writer.WriteEntityRef(reader.Name);
                            }
                            else {
                                writer.WriteString(reader.Value);
                            }
                        }

                        writer.WriteEndAttribute();
                    } while (reader.MoveToNextAttribute());
                }

                // Move back to the element.
                reader.MoveToElement();

                // Close the empty element.
                if (reader.IsEmptyElement) {
                    // MoveToElement above returns the reader from its last attribute to the
                    // element, which IsEmptyElement and the caller's next Read need. An empty
                    // element has no end tag, so it is closed and popped here.
                    _elements.Pop();
                    writer.WriteEndElement();
                }
            }
            else if (reader.NodeType == XmlNodeType.Text) {
                // Read the chunk.
                if (!reader.CanReadValueChunk) {
                    // A reader that cannot return value chunks gives the whole text as one string.
                    // Otherwise the text is streamed in 1024-character pieces, so 2500 characters
                    // arrive as chunks of 1024, 1024 and 452.
                    writer.WriteString(reader.Value);
                }
                else {
                    int charsRead;
                    char[] buffer = new char[ChunkBufferSize];
                    while ((charsRead = reader.ReadValueChunk(buffer, 0, ChunkBufferSize)) > 0) {
                        writer.WriteChars(buffer, 0, charsRead);
                    }
                }
            }
            else if (reader.NodeType == XmlNodeType.CDATA) {
                writer.WriteCData(reader.Value);
            }
            else if (reader.NodeType == XmlNodeType.EntityReference) {
                writer.WriteEntityRef(reader.Name);
            }
            else if (reader.NodeType == XmlNodeType.ProcessingInstruction ||
                     reader.NodeType == XmlNodeType.XmlDeclaration) {
                // An XML declaration is also passed through WriteProcessingInstruction under its
                // name and value.
                writer.WriteProcessingInstruction(reader.Name, reader.Value);
            }
            else if (reader.NodeType == XmlNodeType.Comment) {
                writer.WriteComment(reader.Value);
            }
            else if (reader.NodeType == XmlNodeType.Whitespace ||
                     reader.NodeType == XmlNodeType.SignificantWhitespace) {
                writer.WriteWhitespace(reader.Value);
            }
            else if (reader.NodeType == XmlNodeType.EndElement) {
                // Closes the element pushed by its start tag. A node type matched by none of these
                // branches, such as a document type or the None state of a fresh reader, writes
                // nothing.
                _elements.Pop();
                writer.WriteEndElement();
            }
        }

        /// <summary>
        /// Writes the reader's Element, and its child elements to the writer.
        /// </summary>
        /// <param name="reader">
        /// An XmlReader.
        /// </param>
        /// <param name="writer">
        /// An XmlWriter.
        /// </param>
        protected void ReadWriteElement(XmlReader reader, XmlWriter writer) {
            // Tracks nesting: the bottom false entry means stop, and each open element above it is
            // a true entry. For <a><b/></a>, at <a> the stack is false,true and reading continues;
            // <b/> pushes and pops; at </a> the pop exposes false and the loop ends.
            Stack<bool> stackReads = new Stack<bool>();
            stackReads.Push(false);

            bool notEOF;
            do {
                // Write the node.
                ReadWriteXmlNode(reader, writer);

                if (reader.NodeType == XmlNodeType.Element) {
                    stackReads.Push(true);
                }

                if ((reader.NodeType == XmlNodeType.Element && reader.IsEmptyElement) ||
                    (reader.NodeType == XmlNodeType.EndElement)) {
                    stackReads.Pop();
                }

                // Read is skipped once false is exposed, so the reader stays on the end tag, or on
                // the element itself when it is empty, and a caller loop's Read moves past it.
                // Started on a non-element node, only that node is copied.
                notEOF = stackReads.Peek() && reader.Read();
            } while (notEOF);
        }

        /// <summary>
        /// Skips the reader's Element, and its child elements.
        /// </summary>
        protected void SkipElement(XmlReader reader) {
            // The subtree is copied into a throwaway buffer only to advance the reader past it.
            // Going through ReadWriteXmlNode also keeps the open-element stack balanced.
            using (MemoryStream stream = new MemoryStream()) {
                XmlWriterSettings settings = new XmlWriterSettings();
                settings.ConformanceLevel = ConformanceLevel.Fragment;
                using (XmlWriter writer = XmlWriter.Create(stream, settings)) {
                    ReadWriteElement(reader, writer);
                }
            }
        }

        /// <summary>
        /// Gets the element based on current position of the reader, which includes ancestors and self.
        /// </summary>
        /// <returns>
        /// The XML elements.
        /// </returns>
        protected X5XmlElement[] PeekElements(int depth) {
            // Index 0 holds the innermost open element. With a stack of c over b over a, depth 2
            // returns c, b and depth 4 returns c, b, a, null. A depth of zero or less returns
            // null.
            X5XmlElement[] elements = null;

            if (depth > 0) {
                // Read all elements. Copy the poped element.
                elements = new X5XmlElement[depth];
                for (int index = 0; index < depth; index++) {
                    if (_elements.Count > 0) {
                        elements[index] = _elements.Pop();
                    }
                    else {
                        elements[index] = null;
                    }
                }

                // Push back all elements.
                for (int index = depth - 1; index >= 0; index--) {
                    // Pushing back from the deepest index restores the original order. The stack
                    // receives the Clone results, while the returned array keeps the popped
                    // instances.
                    if (elements[index] != null) {
                        _elements.Push(elements[index].Clone());
                    }
                }
            }

            return elements;
        }

        /// <summary>
        /// Gets the name of the binary that the data names, if the binaries hold one by that name.
        /// </summary>
        protected string GetBinaryFileName(byte[] data) {
            if (Binaries != null) {
                // The bytes are read as a UTF-8 name and matched exactly against the dictionary
                // keys. Null is returned when no dictionary was supplied or the name is absent.
                string fileName = Encoding.UTF8.GetString(data);
                if (Binaries.ContainsKey(fileName)) {
                    return fileName;
                }
            }

            return null;
        }

        /// <summary>
        /// Re-encodes an image as PNG. Data that is no image, or a PNG already, stays as it is.
        /// </summary>
        protected static byte[] ConvertToPng(byte[] data) {
            try {
                // The source stream stays open for the whole life of the Image, as GDI+ requires
                // while an image is in use.
                using (MemoryStream imageStream = new MemoryStream(data)) {
                    using (Image image = Image.FromStream(imageStream)) {
                        // A PNG input is returned as the same array, not a copy.
                        if (image.RawFormat.Equals(ImageFormat.Png)) {
                            return data;
                        }

                        using (MemoryStream pngStream = new MemoryStream()) {
                            image.Save(pngStream, ImageFormat.Png);
                            return pngStream.ToArray();
                        }
                    }
                }
            }
            catch (ArgumentException) {
                // Image.FromStream throws ArgumentException for data it cannot read as an image,
                // which lands here and returns the input unchanged.
                return data;
            }
        }

        #endregion

        #region Properties

        protected XmlReader DocumentReader {
            get { return _documentReader; }
        }

        protected XmlWriter DocumentWriter {
            get { return _documentWriter; }
        }

        protected Dictionary<string, byte[]> Binaries {
            get { return _binaries; }
        }

        #endregion

        protected static string DataLocalName = "Data";
        protected static string HashLocalName = "Hash";

        protected static string DenaliCoreNamespacePrefix = "c";
        /// <summary>
        /// Namespace URIs are compared with reader.NamespaceURI by ordinal string equality, so they
        /// must match the documents exactly.
        /// </summary>
        protected static string DenaliCoreNamespaceUri = "http://schemas.elnerex.com/Denali/Core/2005";

        protected static string DenaliModelNamespacePrefix = "m";
        protected static string DenaliModelNamespaceUri = "http://schemas.elnerex.com/Denali/Model/2005";

        protected static string UriLocalName = "Uri";
        protected static string NilLocalName = "nil";
        protected static string Base64LocalName = "Base64";

        protected static string MindManagerCoreNamespacePrefix = "cor";
        protected static string MindManagerCoreNamespaceUri = "http://schemas.elnerex.com/MindManager/Core/2003";
        protected static string XsiNamespacePrefix = "xsi";
        protected static string XsiNamespaceUri = "http://www.w3.org/2001/XMLSchema-instance";
    }
}
