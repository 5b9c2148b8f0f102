// Stand-in of the host's interop assembly: a map document with its topic tree, selection,
// marker groups, attributes and transactions, all kept in memory.
using System.Collections.Generic;

namespace Elnerex.MindManager.Interop
{
    public class Document
    {
        private readonly AttributeStore attributes = new AttributeStore();

        internal Document(Application application, string name)
        {
            Application = application;
            Name = name;
            CentralTopic = new Topic(this, null, name);
            Selection = new Selection();
            MapMarkerGroups = new MapMarkerGroups(this);
        }

        internal Application Application { get; }
        public string Name { get; }
        public Topic CentralTopic { get; }
        public Topic VisibleCentralTopic => CentralTopic;
        public Selection Selection { get; }
        public MapMarkerGroups MapMarkerGroups { get; }
        public MmDocumentType Type { get; } = MmDocumentType.mmDocTypeStandard;
        public MmViewMode ActiveViewMode { get; } = MmViewMode.mm_ViewModeMap;
        public bool IsEditable { get; set; } = true;
        public bool IsValid { get; } = true;
        public ExternalDocument ExternalDocument { get; } = new ExternalDocument();
        public Window Window { get; } = new Window();

        /// <summary>The captions of the transactions done on the map, oldest first.</summary>
        public List<string> UndoCaptions { get; } = new List<string>();

        public Transaction NewTransaction(string caption) => new Transaction(this, caption);

        /// <summary>Every topic of the map, the central topic first, each before its subtopics.</summary>
        public Range Range(MmRange range = MmRange.mmRangeMap, bool includeHidden = true)
        {
            var all = new Range();
            CentralTopic.AddTreeTo(all.Items);
            return all;
        }

        public CustomAttributes GetAttributes(string ns) => attributes.Get(ns);
        public bool ContainsAttributesNamespace(string ns) => attributes.Contains(ns);
    }

    public class ExternalDocument
    {
        public bool IsExternal { get; }
        public bool IsLoading { get; }
    }

    /// <summary>The document's window; there is no view here, so it has no handle.</summary>
    public class Window
    {
        /// <summary>
        /// Always 0, the Win32 null handle, where a real host window reports its own handle; Win32
        /// calls that take an owner window read 0 as having no owner.
        /// </summary>
        public int hWnd => 0;
    }

    /// <summary>A topic, boundary or relationship of a map.</summary>
    public abstract class DocumentObject
    {
        protected DocumentObject(Document document, MmDocumentObjectType type) { Document = document; Type = type; }
        public Document Document { get; }
        public MmDocumentObjectType Type { get; }
    }

    public class Boundary : DocumentObject
    {
        public Boundary(Topic topic) : base(topic.Document, MmDocumentObjectType.mmObjectBoundary) { Topic = topic; }
        public Topic Topic { get; }
    }

    public class Relationship : DocumentObject
    {
        public Relationship(Document document, object connectedObject1, object connectedObject2)
            : base(document, MmDocumentObjectType.mmObjectRelationship)
        {
            ConnectedObject1 = connectedObject1; ConnectedObject2 = connectedObject2;
        }

        public object ConnectedObject1 { get; }
        public object ConnectedObject2 { get; }
    }

    public class Selection : HostCollection<DocumentObject>
    {
        public void Add(DocumentObject item) { if (!Items.Contains(item)) Items.Add(item); }
        public void RemoveAll() => Items.Clear();
        public bool IsEmpty => Items.Count == 0;
        public bool HasTopic => PrimaryTopic != null;
        public DocumentObject PrimaryObject => IsEmpty ? null : Items[0];
        public Topic PrimaryTopic => (Topic)Items.Find(o => o is Topic);
    }

    public class Range : Topics
    {
        public Topic FindByGuid(string guid) => Items.Find(t => t.Guid == guid);
    }

    public delegate void TransactionExecuteEventHandler(Document document);

    /// <summary>One undoable step: Start runs the add-in's Execute handler at once.</summary>
    public class Transaction
    {
        private readonly Document document;
        private readonly string caption;
        private bool committed;

        internal Transaction(Document document, string caption) { this.document = document; this.caption = caption; }

        public bool IsUndoable { get; set; } = true;
        public bool IsExecuting { get; private set; }
        public event TransactionExecuteEventHandler Execute;

        public void Start()
        {
            IsExecuting = true;
            try { Execute?.Invoke(document); }
            finally { IsExecuting = false; }
            if (Execute != null) Commit();
        }

        public void Commit()
        {
            if (committed) return;
            committed = true;
            if (IsUndoable) document.UndoCaptions.Add(caption);
        }
    }

    /// <summary>The named attributes of one namespace; a missing one reads as "".</summary>
    public class CustomAttributes
    {
        public IDictionary<string, string> Values { get; } = new SortedDictionary<string, string>();
        public bool HasAttribute(string strName) => Values.ContainsKey(strName);
        public string GetAttributeValue(string strName) => Values.TryGetValue(strName, out string value) ? value : "";
        public void SetAttributeValue(string strName, string strValue) => Values[strName] = strValue ?? "";
        public void DeleteAttribute(string strName) => Values.Remove(strName);
        public void DeleteAll() => Values.Clear();
    }

    /// <summary>Attribute namespaces of a topic, document or marker group, made when first asked for.</summary>
    internal class AttributeStore
    {
        internal readonly SortedDictionary<string, CustomAttributes> Namespaces = new SortedDictionary<string, CustomAttributes>();

        public CustomAttributes Get(string ns)
        {
            if (!Namespaces.TryGetValue(ns, out CustomAttributes attributes))
                Namespaces[ns] = attributes = new CustomAttributes();
            return attributes;
        }

        public bool Contains(string ns) => Namespaces.TryGetValue(ns, out CustomAttributes a) && a.Values.Count > 0;
    }
}
