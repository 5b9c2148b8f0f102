namespace Elnerex.Denali.X5Support {

    /// <summary>
    /// An element on the stack of open elements that DocumentFilter keeps.
    /// </summary>
    internal class X5XmlElement {

        #region Constructors

        public X5XmlElement(string namespaceUri, string localName) {
            NamespaceUri = namespaceUri;
            LocalName = localName;
        }

        #endregion

        #region Methods

        public X5XmlElement Clone() {
            return new X5XmlElement(NamespaceUri, LocalName);
        }

        #endregion

        #region Properties

        public string NamespaceUri { get; private set; }

        public string LocalName { get; private set; }

        #endregion

    }
}
