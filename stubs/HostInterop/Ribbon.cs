// Stand-in of the host's interop assembly: the ribbon, its tabs, groups and controls. A new
// Application's ribbon holds a Home tab (first) with a Tools group, and an Analyze tab.
namespace Elnerex.MindManager.Interop
{
    public class Ribbon
    {
        public Ribbon()
        {
            Tabs.Add(1, Application.UriBase + "Ribbon/2007/HomeTab", (int)MmRibbonTab.mmRibbonTabHome)
                .Groups.Add(0, "Tools", Application.UriBase + "Ribbon/2007/ToolsGroup", "");
            Tabs.Add(2, Application.UriBase + "Ribbon/2007/AnalyzeTab", (int)MmRibbonTabType.mmTabAnalyze);
        }

        public RibbonTabs Tabs { get; } = new RibbonTabs();
        public ApplicationMenu ApplicationMenu { get; } = new ApplicationMenu();
    }

    public class ApplicationMenu
    {
        public MenuControls MenuControls { get; } = new MenuControls();
    }

    public class MenuControls : HostCollection<Control> { }

    /// <summary>Declared by an add-in for a field it never sets.</summary>
    public class CommandBar { }

    public class RibbonTabs : HostCollection<RibbonTab>
    {
        public RibbonTab this[MmRibbonTabType type] => FindByKind((int)type);
        public RibbonTab FindRibbonTab(MmRibbonTab tab) => FindByKind((int)tab);

        public RibbonTab FindRibbonTabByUri(string uri) => Items.Find(t => t.Uri == uri);

        /// <summary>Adds a tab at a 1-based position (at the end when out of range).</summary>
        public RibbonTab Add(int index, string caption, string uri) => Add(index, uri, 0);

        internal RibbonTab Add(int index, string uri, int kind)
        {
            var tab = new RibbonTab(uri, kind);
            Items.Insert(index >= 1 && index <= Items.Count ? index - 1 : Items.Count, tab);
            return tab;
        }

        private RibbonTab FindByKind(int kind) => Items.Find(t => t.Kind == kind);
    }

    public class RibbonTab
    {
        internal RibbonTab(string uri, int kind) { Uri = uri; Kind = kind; }
        public string Uri { get; }
        internal int Kind { get; }
        public RibbonGroups Groups { get; } = new RibbonGroups();
    }

    public class RibbonGroups : HostCollection<RibbonGroup>
    {
        /// <summary>Adds a group at a 1-based position (at the end when out of range).</summary>
        public RibbonGroup Add(int index, string caption, string uri, string imagePath)
        {
            var group = new RibbonGroup(this, caption, uri);
            Items.Insert(index >= 1 && index <= Items.Count ? index - 1 : Items.Count, group);
            return group;
        }

        public RibbonGroup FindRibbonGroupByUri(string uri) => Items.Find(g => g.Uri == uri);
    }

    public class RibbonGroup
    {
        private readonly RibbonGroups owner;

        internal RibbonGroup(RibbonGroups owner, string caption, string uri)
        {
            this.owner = owner; DisplayName = caption; Uri = uri;
        }

        public string DisplayName { get; }
        internal string Uri { get; }
        public RibbonControls GroupControls { get; } = new RibbonControls();
        public void Delete() => owner.Items.Remove(this);
    }

    public class RibbonControls : HostCollection<Control>
    {
        public Control AddButton(Command command, int style) => Add(new Control(this, command, false));
        public Control AddTwoPartButton(Command command, int style) => Add(new Control(this, command, true));
        public Control AddSeparator(int style) => Add(new Control(this, null, false));

        /// <summary>The 1-based position of the control whose command has the name; 0 if none.</summary>
        public int FindByName(string name) => Items.FindIndex(c => c.Command?.Name == name) + 1;

        private Control Add(Control control) { Items.Add(control); return control; }
    }

    /// <summary>A ribbon button bound to a command (a separator has none).</summary>
    public class Control
    {
        private readonly HostCollection<Control> owner;

        internal Control(HostCollection<Control> owner, Command command, bool twoPart)
        {
            this.owner = owner; Command = command; IsTwoPart = twoPart;
        }

        public Command Command { get; }
        public bool IsTwoPart { get; }
        public string Caption => Command?.Caption ?? "";

        /// <summary>The menu of a two-part button.</summary>
        public RibbonControls Controls { get; } = new RibbonControls();
        public void Delete() => owner.Items.Remove(this);
    }
}
