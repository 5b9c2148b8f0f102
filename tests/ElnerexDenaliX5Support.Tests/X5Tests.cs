/*
 * Tests the X5 conversion between map XML in the App and Cor namespaces and Denali XML in the C
 * and M namespaces. X5XmlReader reads map XML, optionally with linked binaries keyed by Uri, and
 * writes either Denali XML (WriteTo) or map XML again (WriteToMindManagerXml). X5XmlWriter turns
 * Denali XML, from a stream or an XPathDocument, back into map XML, and X5DenaliImageConverter
 * rewrites the Data blocks of Denali XML. The helpers build a sample map, run any WriteTo-style
 * method into an in-memory XDocument, and check that each Data block holds PNG bytes, or not, and
 * carries a SHA-256 hash of its Base64 text.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Xml;
using System.Xml.Linq;
using System.Xml.XPath;
using Elnerex.Denali.X5Support;
using Xunit;

namespace ElnerexDenaliX5Support.Tests
{
    public class X5Tests
    {
        /// <summary>
        /// Map XML uses App for elements and Cor for image payloads. Denali XML uses C for elements
        /// and M for attributes such as Text, Hash, Name and Id.
        /// </summary>
        const string App = "http://schemas.elnerex.com/MindManager/Application/2003";
        const string Cor = "http://schemas.elnerex.com/MindManager/Core/2003";
        const string C = "http://schemas.elnerex.com/Denali/Core/2005";
        const string M = "http://schemas.elnerex.com/Denali/Model/2005";
        // 4x4 GIFs, red and blue.
        const string RedGif = "R0lGODdhBAAEAIAAAPgAAAAAACwAAAAABAAEAID4AAAAAAACBISPCQUAOw==";
        /// <summary>
        /// Used only as the bytes of the linked logo.gif, so it can reach the output only through
        /// the binaries dictionary.
        /// </summary>
        const string BlueGif = "R0lGODdhBAAEAIAAAAAA+AAAACwAAAAABAAEAIAAAPgAAAACBISPCQUAOw==";
        /// <summary>
        /// The map's Id attribute holds this Guid's bytes as Base64, and GetMapId must turn them
        /// back into the same Guid.
        /// </summary>
        static readonly Guid MapId = new Guid("3f2504e0-4f89-41d3-9a0c-0305e82c3301");
        /// <summary>
        /// Compared with the first four decoded bytes of a Data or Base64 element to tell whether a
        /// converter wrote a PNG.
        /// </summary>
        static readonly byte[] PngSignature = { 0x89, 0x50, 0x4E, 0x47 };

        /// <summary>
        /// Builds the sample map. id is spliced raw into the root start tag, so it must be empty or
        /// start with a space, as in " Id='...'". The map has one inline image (Plan), one link a
        /// binaries dictionary can supply (logo.gif) and one no dictionary here supplies
        /// (missing.gif). It also has an attribute and an element in a foreign namespace, which the
        /// round trip must keep.
        /// </summary>
        static string Map(string id)
        {
            return "<app:Map xmlns:app='" + App + "' xmlns:cor='" + Cor + "' xmlns:x='urn:other'" + id + @">
  <app:Topic Text='Plan' x:note='kept'>
    <app:Image><cor:Base64>" + RedGif + @"</cor:Base64></app:Image>
    <x:Extra>text</x:Extra>
    <app:Topic Text='Logo'><app:Image><cor:Uri>logo.gif</cor:Uri></app:Image></app:Topic>
    <app:Topic Text='Lost'><app:Image><cor:Uri>missing.gif</cor:Uri></app:Image></app:Topic>
  </app:Topic>
</app:Map>";
        }

        static Stream Utf8(string text)
        {
            return new MemoryStream(Encoding.UTF8.GetBytes(text));
        }

        /// <summary>
        /// Disposing the XmlWriter before rewinding flushes its buffered output into the stream,
        /// which is then parsed from its start.
        /// </summary>
        static XDocument Write(Action<XmlWriter> write)
        {
            var stream = new MemoryStream();
            using (var writer = XmlWriter.Create(stream))
            {
                write(writer);
            }
            stream.Position = 0;
            return XDocument.Load(stream);
        }

        /// <summary>
        /// Returned in document order, which the callers rely on: the Plan image comes first and
        /// the logo second.
        /// </summary>
        static List<XElement> Data(XDocument document)
        {
            return document.Descendants(XName.Get("Data", C)).ToList();
        }

        // A Data block is a PNG image (or other data) with the hash of its text.
        static void AssertHashed(XElement data, bool isPng)
        {
            Assert.Equal(isPng, Convert.FromBase64String(data.Value).Take(4).SequenceEqual(PngSignature));
            using (var sha = SHA256.Create())
            {
                // The hash covers the UTF-8 bytes of the Base64 text itself, not the decoded
                // image. It is compared, as Base64, with the M-namespace Hash attribute.
                Assert.Equal(Convert.ToBase64String(sha.ComputeHash(Encoding.UTF8.GetBytes(data.Value))), (string)data.Attribute(XName.Get("Hash", M)));
            }
        }

        /// <summary>
        /// Strips xmlns attributes in place from the element and all its descendants.
        /// XNode.DeepEquals then compares names and content regardless of where, or under which
        /// prefixes, namespaces were declared.
        /// </summary>
        static XElement WithoutNamespaceDeclarations(XElement element)
        {
            element.DescendantsAndSelf().Attributes().Where(a => a.IsNamespaceDeclaration).Remove();
            return element;
        }

        [Fact]
        public void MapRoundTripsThroughDenaliXmlWithItsImagesAsPng()
        {
            var binaries = new Dictionary<string, byte[]> { { "logo.gif", Convert.FromBase64String(BlueGif) } };
            XDocument denali;
            // logo.gif can be resolved from the dictionary, so after this read only missing.gif
            // remains a link.
            using (var reader = new X5XmlReader(Utf8(Map(" Id='" + Convert.ToBase64String(MapId.ToByteArray()) + "'")), binaries, true))
            {
                Assert.Equal(MapId, reader.GetMapId());
                denali = Write(reader.WriteTo);
            }

            Assert.Equal(XName.Get("Map", C), denali.Root.Name);
            Assert.Equal("Plan", (string)denali.Root.Element(XName.Get("Topic", C)).Attribute(XName.Get("Text", M)));
            // The linked logo became the second Data block, so two Data blocks are expected, both
            // PNG with a matching hash.
            Assert.Equal("missing.gif", (string)denali.Descendants(XName.Get("Uri", C)).Single());
            List<XElement> data = Data(denali);
            Assert.Equal(2, data.Count);
            data.ForEach(d => AssertHashed(d, true));

            XDocument map;
            using (var writer = new X5XmlWriter(Utf8(denali.ToString()), true))
            {
                map = Write(writer.WriteTo);
            }
            // The same map, with the linked binary inline and both images as PNG.
            string expected = Map(" Id='" + Convert.ToBase64String(MapId.ToByteArray()) + "'")
                .Replace(RedGif, data[0].Value)
                .Replace("<cor:Uri>logo.gif</cor:Uri>", "<cor:Base64>" + data[1].Value + "</cor:Base64>");
            // The expected map is the sample with both image payloads replaced by the Data values
            // the reader produced. The writer must therefore copy Data text unchanged into Base64.
            // On failure the actual map is shown as the message.
            Assert.True(XNode.DeepEquals(WithoutNamespaceDeclarations(XElement.Parse(expected)), WithoutNamespaceDeclarations(map.Root)), map.ToString());
        }

        [Fact]
        public void MapWithoutIdHasNoMapId()
        {
            // Map("") gives a root with no Id attribute.
            using (var reader = new X5XmlReader(Utf8(Map(""))))
            {
                // Read after the map XML, the map is read again from its start.
                Write(reader.WriteToMindManagerXml);
                // An absent Id is reported as InvalidDataException even after a full write has
                // consumed the input.
                var error = Assert.Throws<InvalidDataException>(() => reader.GetMapId());
                Assert.Equal("Map ID not found.", error.Message);
            }
        }

        [Fact]
        public void MapXmlComesBackWithInlineImagesAsPng()
        {
            using (var reader = new X5XmlReader(Utf8(Map(""))))
            {
                // Written after the Denali XML, the map XML is read again from the map's start.
                Write(reader.WriteTo);
                XDocument map = Write(reader.WriteToMindManagerXml);
                // No binaries were given here, so only the Plan image is inline, and it comes back
                // as PNG. Both links, logo.gif included, stay Uri elements in their original
                // order.
                Assert.True(Convert.FromBase64String((string)map.Descendants(XName.Get("Base64", Cor)).Single()).Take(4).SequenceEqual(PngSignature));
                Assert.Equal(new[] { "logo.gif", "missing.gif" }, map.Descendants(XName.Get("Uri", Cor)).Select(u => u.Value));
            }
        }

        [Fact]
        public void ImageConverterReencodesImagesAsPngAndKeepsOtherData()
        {
            string other = Convert.ToBase64String(Encoding.UTF8.GetBytes("not an image"));
            // Two Data blocks: a GIF that must be re-encoded as PNG, and Base64 of plain text that
            // is not an image. Both must get a hash.
            string denali = "<c:Map xmlns:c='" + C + "'><c:Data>" + RedGif + "</c:Data><c:Data>" + other + "</c:Data></c:Map>";
            var output = new MemoryStream();
            new X5DenaliImageConverter(Utf8(denali)).WriteTo(output);
            output.Position = 0;

            List<XElement> data = Data(XDocument.Load(output));
            AssertHashed(data[0], true);
            AssertHashed(data[1], false);
            // Non-image data must be kept byte for byte, not merely left as something other than
            // PNG.
            Assert.Equal(other, data[1].Value);
        }

        [Fact]
        public void DenaliOnlyPropertiesAreStrippedOnlyWhenAsked()
        {
            string denali = "<c:Map xmlns:c='" + C + "' xmlns:m='" + M + "' m:Id='AAAAAAAAAAAAAAAAAAAAAA=='>"
                + "<c:Image m:Name='red'><c:Data m:Hash='h'>" + RedGif + "</c:Data></c:Image></c:Map>";
            // Both runs turn the Data text into a Cor Base64 element and the Image's M-namespace
            // Name into an unqualified Name attribute. The M-namespace Hash survives only when
            // strip is false.
            foreach (bool strip in new[] { true, false })
            {
                XDocument map;
                using (var writer = new X5XmlWriter(new XPathDocument(new StringReader(denali)), strip))
                {
                    map = Write(writer.WriteTo);
                }
                XElement base64 = map.Descendants(XName.Get("Base64", Cor)).Single();
                Assert.Equal(RedGif, base64.Value);
                Assert.Equal("red", (string)base64.Parent.Attribute("Name"));
                Assert.Equal(strip ? null : "h", (string)base64.Attribute(XName.Get("Hash", M)));
            }
        }
    }
}
