/*
 * Reads MAP.xml through X5XmlReader together with the files its Uri elements name, writes the
 * reader's Denali output to OUT.xml, then reopens OUT.xml, feeds it to X5XmlWriter and writes the
 * result to the console as indented XML.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using System.Xml.XPath;
using Elnerex.Denali.X5Support;

namespace Examples
{
    // x5 MAP.xml OUT.xml: prints the map id, writes the Denali XML to OUT.xml, converts it back and prints the map XML.
    static class X5Example
    {
        /// <summary>
        /// LinkedBinaries binds this namespace to the prefix cor for its XPath query.
        /// </summary>
        const string CoreNamespaceUri = "http://schemas.elnerex.com/MindManager/Core/2003";

        public static int Run(string[] args)
        {
            if (args.Length != 2)
            {
                Console.Error.WriteLine("usage: x5 MAP.xml OUT.xml");
                return 2;
            }
            using (var map = File.OpenRead(args[0]))
            using (var reader = new X5XmlReader(map, LinkedBinaries(args[0]), true))
            {
                Console.WriteLine("map id: {0}", reader.GetMapId());
                // Disposing this writer at the end of its block flushes OUT.xml before the file is
                // reopened below.
                using (var denali = XmlWriter.Create(args[1], new XmlWriterSettings { Indent = true }))
                {
                    reader.WriteTo(denali);
                }
            }
            Console.WriteLine("Denali XML written to {0}; back as map XML:", args[1]);
            using (var denali = File.OpenRead(args[1]))
            using (var writer = new X5XmlWriter(denali, true))
            using (var output = XmlWriter.Create(Console.Out, new XmlWriterSettings { Indent = true }))
            {
                writer.WriteTo(output);
            }
            Console.WriteLine();
            return 0;
        }

        // The linked binaries: each Uri of the map that names a file beside it, under that name.
        static Dictionary<string, byte[]> LinkedBinaries(string mapPath)
        {
            var binaries = new Dictionary<string, byte[]>();
            var namespaces = new XmlNamespaceManager(new NameTable());
            namespaces.AddNamespace("cor", CoreNamespaceUri);
            foreach (XPathNavigator uri in new XPathDocument(mapPath).CreateNavigator().Select("//cor:Uri", namespaces))
            {
                // Uri text is taken relative to the map's folder; a rooted value replaces the
                // folder, as Path.Combine returns the second path when it is rooted.
                string path = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(mapPath)), uri.Value);
                if (File.Exists(path))
                {
                    // Keyed by the Uri text as written; Uris without a file beside the map are
                    // left out, and a repeated Uri just overwrites its entry.
                    binaries[uri.Value] = File.ReadAllBytes(path);
                }
            }
            return binaries;
        }
    }
}
