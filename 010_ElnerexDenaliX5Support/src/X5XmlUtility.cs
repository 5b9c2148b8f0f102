/*
 * Serves as the base for the reader and writer classes. Each instance builds its own
 * DenaliApplication, registers the four schema byte arrays from MapSchema in a fixed order,
 * initializes them, and routes both conversion directions through it.
 */
using System.Xml;
using System.Xml.XPath;

using Elnerex.Denali.Client;

namespace Elnerex.Denali.X5Support {

    public abstract class X5XmlUtility {

        #region Variables

        private DenaliApplication _denaliApplication = new DenaliApplication();

        #endregion

        #region Constructors

        public X5XmlUtility() {
            MapSchema mapSchema = new MapSchema();
            _denaliApplication.AddSchema(mapSchema.MindManagerCoreSchemaBytes);
            _denaliApplication.AddSchema(mapSchema.MindManagerDeltaSchemaBytes);
            _denaliApplication.AddSchema(mapSchema.MindManagerPrimitiveSchemaBytes);
            _denaliApplication.AddSchema(mapSchema.MindManagerApplicationSchemaBytes);

            // Called once, after all four schemas have been added.
            _denaliApplication.InitializeSchemas();
        }

        #endregion

        #region Methods

        protected void GetDenaliXmlFromMindManagerXml(IXPathNavigable mindManagerXml, XmlWriter writer) {
            _denaliApplication.GetDenaliXmlFromMindManagerXml(mindManagerXml, writer);
        }

        protected void GetMindManagerXmlFromDenaliXml(IXPathNavigable denaliXml, XmlWriter writer, bool stripDenaliOnlyProperties) {
            _denaliApplication.GetMindManagerXmlFromDenaliXml(denaliXml, writer, stripDenaliOnlyProperties);
        }

        #endregion

    }

}
