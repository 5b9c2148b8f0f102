// Stand-in of the host's interop assembly: a topic of a map with its text, notes, task data,
// icons, text labels, colours, attributes and business data, all kept in memory.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace Elnerex.MindManager.Interop
{
    public class Topics : HostCollection<Topic> { }

    public class Topic : DocumentObject
    {
        internal readonly List<Topic> Children = new List<Topic>();
        internal readonly List<Icon> UserIconList = new List<Icon>();
        internal readonly List<string> Labels = new List<string>();
        internal readonly AttributeStore AttributeStore = new AttributeStore();
        private string imagePath;

        internal Topic(Document document, Topic parent, string text)
            : base(document, MmDocumentObjectType.mmObjectTopic)
        {
            ParentTopic = parent;
            Text = text ?? "";
            Task = new Task();
            Notes = new Notes();
            Title = new TopicTitle(this);
            BusinessTopic = new BusinessTopic();
            DataContainer = new DataContainer(this);
        }

        public string Text { get; set; }
        public string Guid { get; } = System.Guid.NewGuid().ToString("B").ToUpperInvariant();
        public Topic ParentTopic { get; }
        public Notes Notes { get; }
        public Task Task { get; }
        public TopicTitle Title { get; }
        public string TopicLabel { get; set; } = "";
        public Color TextColor { get; } = new ColorClass();
        public Color FillColor { get; } = new ColorClass();
        public TopicFont Font { get; } = new TopicFont();
        public Frame Frame { get; } = new Frame();
        public Hyperlink Hyperlink { get; } = new Hyperlink();
        public BusinessTopic BusinessTopic { get; }
        public DataContainer DataContainer { get; }
        public Attachments Attachments { get; } = new Attachments();
        public ReviewComments ReviewComments { get; } = new ReviewComments();
        public bool Collapsed { get; private set; }
        public bool Filtered { get; set; }
        public bool HasTopicBookmark { get; }
        public bool IsValid { get; } = true;
        public Boundary Boundary { get; }
        public Relationship ParentRelationship { get; }

        public int Level => ParentTopic == null ? 0 : ParentTopic.Level + 1;
        public bool IsCentralTopic => Document.CentralTopic == this;
        public bool IsMainTopic => ParentTopic != null && ParentTopic.IsCentralTopic;
        public bool IsSubTopic => Level >= 2;
        public bool IsFloatingTopic => ParentTopic == null && !IsCentralTopic;
        public bool IsCalloutTopic => false;
        public bool IsSummaryTopic => false;
        public bool HasHyperlink => Hyperlink.Address.Length > 0;
        public bool HasImage => imagePath != null;
        public bool HasBoundary => Boundary != null;
        public Boundary ParentBoundary => Boundary ?? ParentTopic?.ParentBoundary;

        public Topic AddSubTopic(string text = "")
        {
            var topic = new Topic(Document, this, text);
            Children.Add(topic);
            return topic;
        }

        public Topics SubTopics(bool includeAll = false)
        {
            var topics = new Topics();
            topics.Items.AddRange(Children);
            return topics;
        }

        /// <summary>Callout topics are not kept by this stand-in: there are none.</summary>
        public Topics CalloutTopics(bool includeAll = false) => new Topics();

        public Relationships Relationships(bool includeAll = false) => new Relationships();

        /// <summary>The topic's icons; with automatic ones, the task's priority and completion icons come first.</summary>
        public Icons Icons(bool includeAutomatic = true) => new Icons(this, includeAutomatic);
        public Icons UserIcons => Icons(false);
        public Icons AllIcons => Icons(true);

        public TextLabels TextLabels() => new TextLabels(this);

        public CustomAttributes Attributes(string ns) => AttributeStore.Get(ns);
        public bool HasAttributesNamespace(string Name) => AttributeStore.Contains(Name);
        public IDictionary<string, CustomAttributes> AttributeNamespaces => AttributeStore.Namespaces;

        /// <summary>There are no control strips here (the registry is empty): no topic has one.</summary>
        public bool ContainsControlStripType(string uri) => false;

        public void CreateImage(string path) => imagePath = path;
        public void SetLevelOfDetail(int level) => Collapsed = level == 0;

        public void SelectOnly()
        {
            Document.Selection.RemoveAll();
            Document.Selection.Add(this);
        }

        public void Focus() => SelectOnly();

        /// <summary>There is no view here: nothing to scroll.</summary>
        public void CenterInView() { }
        public void SnapIntoView() { }

        /// <summary>Replaces the topic with one given as XML: a Topic element with text, notes,
        /// priority and complete attributes, and its subtopics as Topic elements.</summary>
        public string Xml
        {
            set
            {
                var element = XElement.Parse(value);
                Children.Clear();
                FromXml(element);
            }
        }

        private void FromXml(XElement element)
        {
            Text = (string)element.Attribute("text") ?? "";
            Notes.Text = (string)element.Attribute("notes") ?? "";
            Task.Priority = (MmTaskPriority)((int?)element.Attribute("priority") ?? 0);
            Task.Complete = (int?)element.Attribute("complete") ?? -1;
            foreach (XElement child in element.Elements("Topic"))
                AddSubTopic().FromXml(child);
        }

        internal void AddTreeTo(List<Topic> list)
        {
            list.Add(this);
            foreach (Topic child in Children) child.AddTreeTo(list);
        }
    }

    public class Notes
    {
        public string Text { get; set; } = "";

        /// <summary>Text takes effect when set; nothing is left to commit.</summary>
        public void Commit() { }
    }

    public class TopicTitle
    {
        private readonly Topic topic;
        internal TopicTitle(Topic topic) { this.topic = topic; }
        public string GetDisplayText(int flags) => topic.Text;
    }

    public class Task
    {
        private const double HoursPerDay = 8, DaysPerWeek = 5, DaysPerMonth = 20;

        public MmTaskPriority Priority { get; set; } = MmTaskPriority.mmTaskPriorityNone;

        /// <summary>Percentage complete; -1 when the task has none.</summary>
        public int Complete { get; set; } = -1;
        /// <summary>An unset date is the host's null date, 1899-12-30.</summary>
        public DateTime StartDate { get; set; } = NullDate;
        public DateTime DueDate { get; set; } = NullDate;
        internal static readonly DateTime NullDate = new DateTime(1899, 12, 30);
        public double DurationInHours { get; set; }
        public MmDurationUnit DurationUnit { get; set; } = MmDurationUnit.mmDays;
        public string Resources { get; set; } = "";
        public string Categories { get; set; } = "";

        public bool Milestone { get; set; }
        public double EffortInHours { get; set; }
        public bool PriorityReadOnly { get; }
        public bool CompleteReadOnly { get; }
        public bool StartDateReadOnly { get; }
        public bool DueDateReadOnly { get; }
        public bool DurationReadOnly { get; }
        public bool ResourcesReadOnly { get; }

        public double GetDuration(MmDurationUnit unit)
        {
            switch (unit)
            {
                case MmDurationUnit.mmDays: return DurationInHours / HoursPerDay;
                case MmDurationUnit.mmWeeks: return DurationInHours / (HoursPerDay * DaysPerWeek);
                case MmDurationUnit.mmMonths: return DurationInHours / (HoursPerDay * DaysPerMonth);
                default: return DurationInHours;
            }
        }

        public bool IsEmpty => Priority == MmTaskPriority.mmTaskPriorityNone && Complete < 0
            && StartDate == NullDate && DueDate == NullDate && DurationInHours == 0
            && Resources.Length == 0 && Categories.Length == 0 && !Milestone && EffortInHours == 0;
    }

    public class Icon
    {
        internal static readonly int[] PercentSteps = { 0, 10, 25, 35, 50, 65, 75, 90, 100 };

        internal Icon(MmIconType type, string name, MmStockIcon stockIcon, string signature)
        {
            Type = type; Name = name; StockIcon = stockIcon; CustomIconSignature = signature;
        }

        public MmIconType Type { get; }
        public string Name { get; }
        public MmStockIcon StockIcon { get; }
        public string CustomIconSignature { get; }

        internal static Icon Stock(MmStockIcon icon) =>
            new Icon(MmIconType.mmIconStock, "StockIcon-" + (int)icon, icon, "");
        internal static Icon Custom(string signature) =>
            new Icon(MmIconType.mmIconCustom, "CustomIcon-" + signature, MmStockIcon.mmStockIconNone, signature);
        internal static Icon Priority(MmTaskPriority priority) =>
            new Icon(MmIconType.mmIconPriority, "TaskPriorityIcon-" + (int)priority, MmStockIcon.mmStockIconNone, "");

        /// <summary>The completion icon of the highest step not above the percentage.</summary>
        internal static Icon PercentComplete(int percent) =>
            new Icon(MmIconType.mmIconPercentComplete, "TaskCompleteIcon-" + Array.FindLastIndex(PercentSteps, s => s <= percent),
                MmStockIcon.mmStockIconNone, "");
    }

    /// <summary>A view of a topic's icons; changes go to the topic.</summary>
    public class Icons : HostCollection<Icon>
    {
        private readonly Topic topic;

        internal Icons(Topic topic, bool includeAutomatic)
        {
            this.topic = topic;
            Task task = topic.Task;
            if (includeAutomatic && task.Priority > MmTaskPriority.mmTaskPriorityNone) Items.Add(Icon.Priority(task.Priority));
            if (includeAutomatic && task.Complete >= 0) Items.Add(Icon.PercentComplete(task.Complete));
            Items.AddRange(topic.UserIconList);
        }

        public bool HasStockIcon(MmStockIcon icon) => topic.UserIconList.Exists(i => i.Type == MmIconType.mmIconStock && i.StockIcon == icon);
        public bool ContainsStockIcon(MmStockIcon icon) => HasStockIcon(icon);
        public bool HasCustomIcon(string signature) => topic.UserIconList.Exists(i => i.CustomIconSignature == signature);
        public bool ContainsCustomIcon(string signature) => HasCustomIcon(signature);

        public void AddStockIcon(MmStockIcon icon, bool atEnd = true)
        {
            if (!HasStockIcon(icon)) Add(Icon.Stock(icon), atEnd);
        }

        /// <summary>Adds the icon in the file; the map keeps its image under the file's signature.</summary>
        public void AddCustomIcon(string path, bool atEnd = true) =>
            AddCustomIconFromMap(topic.Document.MapMarkerGroups.StoreIconImage(path), atEnd);

        public void AddCustomIconFromMap(string signature, bool atEnd = true)
        {
            if (!HasCustomIcon(signature)) Add(Icon.Custom(signature), atEnd);
        }

        public void RemoveStockIcon(MmStockIcon icon) =>
            topic.UserIconList.RemoveAll(i => i.Type == MmIconType.mmIconStock && i.StockIcon == icon);
        public void RemoveCustomIcon(string signature) => topic.UserIconList.RemoveAll(i => i.CustomIconSignature == signature);

        public CustomIconImage GetCustomIcon(string signature) =>
            new CustomIconImage(topic.Document.MapMarkerGroups.IconImage(signature));

        private void Add(Icon icon, bool atEnd)
        {
            if (atEnd) topic.UserIconList.Add(icon); else topic.UserIconList.Insert(0, icon);
        }
    }

    /// <summary>The image of an icon, to be saved to a file.</summary>
    public class CustomIconImage
    {
        private readonly byte[] image;
        internal CustomIconImage(byte[] image) { this.image = image; }
        public void Save(string path, MmGraphicType type) => MapMarker.SaveImage(image, path, type);
    }

    public class TextLabel
    {
        internal TextLabel(string name) { Name = name; }
        public string Name { get; }
    }

    /// <summary>A view of a topic's text labels; changes go to the topic.</summary>
    public class TextLabels : HostCollection<TextLabel>
    {
        private readonly Topic topic;

        internal TextLabels(Topic topic)
        {
            this.topic = topic;
            Items.AddRange(topic.Labels.Select(l => new TextLabel(l)));
        }

        public bool ContainsTextLabel(string name) => topic.Labels.Contains(name);

        public void AddTextLabel(string name, bool atEnd = true)
        {
            if (ContainsTextLabel(name)) return;
            if (atEnd) topic.Labels.Add(name); else topic.Labels.Insert(0, name);
            Items.Clear();
            Items.AddRange(topic.Labels.Select(l => new TextLabel(l)));
        }

        public void RemoveTextLabel(string name) { topic.Labels.Remove(name); Items.RemoveAll(l => l.Name == name); }
        public void RemoveAll() { topic.Labels.Clear(); Items.Clear(); }
    }

    /// <summary>A colour: an ARGB value, or automatic (the map's default).</summary>
    public class Color
    {
        public bool IsAutomatic { get; private set; } = true;
        private int value;

        public int Value
        {
            get => value;
            set { this.value = value; IsAutomatic = false; }
        }

        public void SetAutomatic() { value = 0; IsAutomatic = true; }
        public void SetARGB(byte a, byte r, byte g, byte b) => Value = (a << 24) | (r << 16) | (g << 8) | b;

        public void GetARGB(ref byte a, ref byte r, ref byte g, ref byte b)
        {
            a = (byte)(value >> 24); r = (byte)(value >> 16); g = (byte)(value >> 8); b = (byte)value;
        }
    }

    /// <summary>A colour an add-in makes itself.</summary>
    public class ColorClass : Color { }

    /// <summary>A topic's font (named so as not to hide System.Drawing.Font from the add-ins). Nothing
    /// sets a font here: every attribute is automatic, the map's default.</summary>
    public class TopicFont
    {
        public bool Bold { get; }
        public bool Italic { get; }
        public bool Underline { get; }
        public bool Strikethrough { get; }
        public bool IsAttributeAutomatic(MmAttributeFlags flags) => true;
    }

    public class Frame
    {
        public bool IsValid { get; } = true;
        public bool Visible { get; }
    }

    public class Hyperlink
    {
        public string Address { get; } = "";
    }

    /// <summary>Attachments, review comments and relationships are not kept by this stand-in.</summary>
    public class Attachments : HostCollection<object> { }
    public class ReviewComments : HostCollection<object> { }
    public class Relationships : HostCollection<Relationship> { }

    /// <summary>Declared by an add-in through an alias it never uses.</summary>
    public class Note { }
    public class Datapoint { }
    public class Diagram { }
    public class MapFixedRange { }
}
