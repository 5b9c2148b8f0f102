// Stand-in of the host's interop assembly: business types an add-in registers, with the custom
// properties they define, and the business data a topic of such a type holds.
using System.Collections.Generic;

namespace Elnerex.MindManager.Interop
{
    public class BusinessTypeRegistry : HostCollection<BusinessType>
    {
        public BusinessType RegisterBusinessType(string uri, string imagePath)
        {
            UnRegisterBusinessType(uri);
            var type = new BusinessType(uri);
            Items.Add(type);
            return type;
        }

        public void UnRegisterBusinessType(string uri) => Items.RemoveAll(t => t.Uri == uri);
        internal BusinessType Find(string uri) => Items.Find(t => t.Uri == uri);
    }

    public delegate void BusinessTypeReloadEventHandler(Document document, Topic topic);

    public class BusinessType
    {
        internal BusinessType(string uri) { Uri = uri; }

        internal string Uri { get; }
        public string ToolTip { get; set; } = "";
        public Command Command { get; set; }
        public MmDataContainerType DataContainerType { get; set; }
        public DataContainerDefinition DataContainerDefinition { get; } = new DataContainerDefinition();

        /// <summary>There are no context menus here: nothing to show the texts in.</summary>
        public void SetUiText(MmBusinessTypeUi ui, string text) { }

        /// <summary>Raised by the host's menu entry for the type, which is not here.</summary>
        public event BusinessTypeReloadEventHandler Reload;
    }

    public class DataContainerDefinition
    {
        public CustomPropertiesDefinition CustomPropertiesDefinition { get; } = new CustomPropertiesDefinition();
    }

    public delegate void CustomPropertiesQueryEventHandler(ref bool answer);

    public class CustomPropertiesDefinition
    {
        public bool ShortForm { get; set; }
        public CustomPropertyDefinitionCollection CustomPropertyDefinitionCollection { get; } = new CustomPropertyDefinitionCollection();

        /// <summary>Asked by the host's property views, which are not here.</summary>
        public event CustomPropertiesQueryEventHandler CanDefineProperties, CanShowBasicOrAllProperties;
    }

    public class CustomPropertyDefinitionCollection : HostCollection<CustomPropertyDefinition>
    {
        public CustomPropertyDefinition AddCustomPropertyDefinition(string uri, string caption)
        {
            var definition = new CustomPropertyDefinition(uri);
            Items.Add(definition);
            return definition;
        }
    }

    public class CustomPropertyDefinition
    {
        internal CustomPropertyDefinition(string uri) { Uri = uri; }
        internal string Uri { get; }
        public bool Basic { get; set; }
        public bool ReadOnly { get; set; }
        public CustomPropertyFormat Format { get; } = new CustomPropertyFormat();
    }

    public class CustomPropertyFormat
    {
        private readonly List<string> listOptions = new List<string>();
        public MmCustomPropertyFormatType FormatType { get; set; }
        public int MinimumIntegerLimit { get; set; }
        public int MaximumIntegerLimit { get; set; }
        public void AddListOption(string option) => listOptions.Add(option);
        public int GetListOptionCount => listOptions.Count;
        public string GetListOption(int index) => listOptions[index - 1];
    }

    /// <summary>The business type a topic is of, by its URI ("" for none).</summary>
    public class BusinessTopic
    {
        public string BusinessTypeUri { get; set; } = "";
    }

    public class DataContainer
    {
        internal DataContainer(Topic topic) { CustomProperties = new CustomProperties(topic); }
        public CustomProperties CustomProperties { get; }
        public bool Resizable { get; set; }
        public bool Visible { get; set; }
    }

    /// <summary>A topic's values of the properties its business type defines.</summary>
    public class CustomProperties
    {
        private readonly Topic topic;
        private readonly Dictionary<string, CustomProperty> properties = new Dictionary<string, CustomProperty>();

        internal CustomProperties(Topic topic) { this.topic = topic; }

        public MmCustomPropertiesViewMode CustomPropertiesViewMode { get; set; }

        public CustomPropertyCollection CustomPropertyCollection
        {
            get
            {
                var collection = new CustomPropertyCollection();
                BusinessType type = topic.Document.Application.BusinessTypeRegistry.Find(topic.BusinessTopic.BusinessTypeUri);
                if (type == null) return collection;
                foreach (CustomPropertyDefinition definition in type.DataContainerDefinition.CustomPropertiesDefinition.CustomPropertyDefinitionCollection)
                {
                    if (!properties.TryGetValue(definition.Uri, out CustomProperty property))
                        properties[definition.Uri] = property = new CustomProperty(definition);
                    collection.Items.Add(property);
                }
                return collection;
            }
        }
    }

    public class CustomPropertyCollection : HostCollection<CustomProperty> { }

    public class CustomProperty
    {
        private readonly CustomPropertyDefinition definition;
        internal CustomProperty(CustomPropertyDefinition definition) { this.definition = definition; }
        public string Uri => definition.Uri;
        public CustomPropertyFormat CustomPropertyFormat => definition.Format;
        public object Value { get; set; }
        public string DisplayValue => System.Convert.ToString(Value) ?? "";
    }
}
