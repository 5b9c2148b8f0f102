// Stand-in of the host's interop assembly: a map's marker groups and their markers, and the
// images of the custom icons the map holds.
using System.Collections;
using System.Collections.Generic;
using System.IO;

namespace Elnerex.MindManager.Interop
{
    public class MapMarkerGroups : HostCollection<MapMarkerGroup>
    {
        private readonly Document document;
        private readonly Dictionary<string, byte[]> iconImages = new Dictionary<string, byte[]>();

        internal MapMarkerGroups(Document document) { this.document = document; }

        public MapMarkerGroup AddIconMarkerGroup(string name) => Add(name, MmMapMarkerGroupType.mgt_CustomIconGroup);
        public MapMarkerGroup AddTextLabelMarkerGroup(string name) => Add(name, MmMapMarkerGroupType.mgt_TextLabelGroup);

        /// <summary>The one group of a standard kind, made when first asked for.</summary>
        public MapMarkerGroup GetMandatoryMarkerGroup(MmMapMarkerGroupType type) =>
            Items.Find(g => g.Type == type) ?? Add(type.ToString(), type);

        internal MapMarkerGroup Add(string name, MmMapMarkerGroupType type)
        {
            var group = new MapMarkerGroup(this, name, type);
            Items.Add(group);
            return group;
        }

        /// <summary>Keeps the image in the file with the map; returns its signature.</summary>
        internal string StoreIconImage(string path)
        {
            string signature = document.Application.Utilities.GetCustomIconSignature(path);
            iconImages[signature] = File.ReadAllBytes(path);
            return signature;
        }

        internal byte[] IconImage(string signature) => iconImages.TryGetValue(signature, out byte[] image) ? image : null;
    }

    public interface IMapMarkerGroup : IEnumerable
    {
        string Name { get; }
    }

    public class MapMarkerGroup : HostCollection<MapMarker>, IMapMarkerGroup
    {
        private readonly AttributeStore attributes = new AttributeStore();

        internal MapMarkerGroup(MapMarkerGroups owner, string name, MmMapMarkerGroupType type)
        {
            Owner = owner; Name = name; Type = type;
        }

        internal MapMarkerGroups Owner { get; }
        public string Name { get; set; }
        public MmMapMarkerGroupType Type { get; }
        public bool MutuallyExclusive { get; set; }
        public bool ReadOnly { get; set; }
        public bool IsValid { get; private set; } = true;

        public void Delete()
        {
            Owner.Items.Remove(this);
            IsValid = false;
        }

        public CustomAttributes GetAttributes(string ns) => attributes.Get(ns);
        public bool ContainsAttributesNamespace(string ns) => attributes.Contains(ns);

        public MapMarker AddTextLabelMarker(string label) => Add(label, null, null);
        public MapMarker AddResourceMarker(string label) => Add(label, null, null);
        public MapMarker AddCategoryMarker(string label) => Add(label, null, null);
        public MapMarker AddStockIconMarker(string label, MmStockIcon icon) => Add(label, Icon.Stock(icon), null);
        public MapMarker AddPriorityMarker(string label, MmTaskPriority priority) => Add(label, Icon.Priority(priority), null);
        public MapMarker AddPercentageCompleteMarker(string label, int percent) => Add(label, Icon.PercentComplete(percent), null);
        public MapMarker AddCustomIconMarker(string label, string path) => Add(label, Icon.Custom(Owner.StoreIconImage(path)), null);
        public MapMarker AddFillColorMarker(string label, Color color) => Add(label, null, color);
        public MapMarker AddTextColorMarker(string label, Color color) => Add(label, null, color);

        private MapMarker Add(string label, Icon icon, Color color)
        {
            var copy = new ColorClass();
            if (color != null && !color.IsAutomatic) copy.Value = color.Value;
            var marker = new MapMarker(this, label, icon, copy);
            Items.Add(marker);
            return marker;
        }
    }

    public class MapMarker
    {
        private readonly MapMarkerGroup group;

        internal MapMarker(MapMarkerGroup group, string label, Icon icon, Color color)
        {
            this.group = group; Label = label; Icon = icon; Color = color;
        }

        public string Label { get; set; }
        public Icon Icon { get; }
        public Color Color { get; }
        public MmMapMarkerGroupType Type => group.Type;
        public bool IsValid { get; private set; } = true;

        public void Delete()
        {
            group.Items.Remove(this);
            IsValid = false;
        }

        /// <summary>Saves the marker's icon: a custom icon's own image, else a blank one.</summary>
        public void SaveIcon(string path, MmGraphicType type) =>
            SaveImage(Icon?.Type == MmIconType.mmIconCustom ? group.Owner.IconImage(Icon.CustomIconSignature) : null, path, type);

        internal static void SaveImage(byte[] image, string path, MmGraphicType type)
        {
            var format = type == MmGraphicType.mmGraphicTypeJPEG
                ? System.Drawing.Imaging.ImageFormat.Jpeg : System.Drawing.Imaging.ImageFormat.Png;
            using (var bitmap = image == null
                ? new System.Drawing.Bitmap(16, 16) : new System.Drawing.Bitmap(new MemoryStream(image)))
                bitmap.Save(path, format);
        }
    }
}
