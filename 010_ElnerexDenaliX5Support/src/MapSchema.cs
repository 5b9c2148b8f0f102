/*
 * Supplies four schema documents embedded in this assembly. Each is loaded on first request and
 * then kept in a static field shared by all instances. Loading reads the manifest resource named
 * from the namespace prefix plus the file name. The bytes then pass through MapSchemaWriterFilter,
 * so the cached copy has no schema documentation elements.
 */
using System;
using System.IO;
using System.Xml;

namespace Elnerex.Denali.X5Support {
    internal class MapSchema {

        #region Variables

        /// <summary>
        /// File names of the embedded schemas. Each is inserted into SchemaResourceNameFormat to
        /// form its manifest resource name.
        /// </summary>
        private static string MindManagerCoreSchema = "MindManagerCore.xml";
        private static string MindManagerDeltaSchema = "MindManagerDelta.xml";
        private static string MindManagerPrimitiveSchema = "MindManagerPrimitive.xml";
        private static string MindManagerApplicationSchema = "MindManagerApplication.xml";

        private static string SchemaResourceNameFormat = "Elnerex.Denali.X5Support.{0}";

        /// <summary>
        /// Static caches: after the first load, every instance returns the same array object.
        /// </summary>
        private static byte[] _mindManagerCoreSchemaBytes;
        private static byte[] _mindManagerDeltaSchemaBytes;
        private static byte[] _mindManagerPrimitiveSchemaBytes;
        private static byte[] _mindManagerApplicationSchemaBytes;

        #endregion

        #region Constructors

        public MapSchema() { }

        #endregion

        #region Properties

        public byte[] MindManagerCoreSchemaBytes {
            get {
                // Null means not yet loaded. The other three properties follow the same pattern.
                if (_mindManagerCoreSchemaBytes == null) {
                    _mindManagerCoreSchemaBytes = GetResourceBytes(MindManagerCoreSchema);
                }

                return _mindManagerCoreSchemaBytes;
            }
        }

        public byte[] MindManagerDeltaSchemaBytes {
            get {
                if (_mindManagerDeltaSchemaBytes == null) {
                    _mindManagerDeltaSchemaBytes = GetResourceBytes(MindManagerDeltaSchema);
                }

                return _mindManagerDeltaSchemaBytes;
            }
        }

        public byte[] MindManagerPrimitiveSchemaBytes {
            get {
                if (_mindManagerPrimitiveSchemaBytes == null) {
                    _mindManagerPrimitiveSchemaBytes = GetResourceBytes(MindManagerPrimitiveSchema);
                }

                return _mindManagerPrimitiveSchemaBytes;
            }
        }

        public byte[] MindManagerApplicationSchemaBytes {
            get {
                if (_mindManagerApplicationSchemaBytes == null) {
                    _mindManagerApplicationSchemaBytes = GetResourceBytes(MindManagerApplicationSchema);
                }

                return _mindManagerApplicationSchemaBytes;
            }
        }

        #endregion

        #region Methods

        private byte[] GetResourceBytes(string resourceName) {
            byte[] resourceBytes = null;
            using (Stream resourceStream = GetType().Assembly.GetManifestResourceStream(
                String.Format(SchemaResourceNameFormat, resourceName))) {
                resourceBytes = new byte[resourceStream.Length];
                resourceStream.Read(resourceBytes, 0, resourceBytes.Length);
            }

            // The caller gets the rewritten schema, not the raw resource bytes.
            return RemoveDocumentation(resourceBytes);
        }

        /// <summary>
        /// Copies a schema without its documentation, through MapSchemaWriterFilter.
        /// </summary>
        private static byte[] RemoveDocumentation(byte[] schemaBytes) {
            // ToArray sits outside the writer's using block because disposing the writer flushes
            // the rewritten schema into the stream. Read before that, the array could miss
            // buffered output.
            using (MemoryStream stream = new MemoryStream()) {
                using (XmlReader reader = XmlReader.Create(new MemoryStream(schemaBytes))) {
                    using (XmlWriter writer = XmlWriter.Create(stream)) {
                        MapSchemaWriterFilter filter = new MapSchemaWriterFilter(reader, writer);
                        filter.Filter();
                    }
                }

                return stream.ToArray();
            }
        }

        #endregion

    }
}
