// Stand-in of the host's interop assembly: the application object, its documents, commands,
// events, panes and registries, all kept in memory. A host program (or a test) creates an
// Application, opens documents with NewDocument and hands the Application to an add-in.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Security.Cryptography;

namespace Elnerex.MindManager.Interop
{
    /// <summary>A 1-based collection, as the host's collections are.</summary>
    public class HostCollection<T> : IEnumerable
    {
        internal readonly List<T> Items = new List<T>();
        public int Count => Items.Count;
        public T this[int index] => Items[index - 1];
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    public class Application
    {
        internal const string UriBase = "http://www.elnerex.com/MindManager/";
        private readonly Dictionary<MmDirectory, string> paths = new Dictionary<MmDirectory, string>();

        public Application(MmEdition edition)
        {
            Edition = edition;
            string appDir = AppDomain.CurrentDomain.BaseDirectory;
            string localData = System.IO.Path.Combine(
                Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "MmHost");
            SetPath(MmDirectory.mmDirLocalData, localData);
            SetPath(MmDirectory.mmDirApplication, appDir);
            SetPath(MmDirectory.mmAddInDirectory, appDir);
            SetPath(MmDirectory.mmDirUserMapSchema, System.IO.Path.Combine(localData, "Schemas"));
        }

        public MmEdition Edition { get; }
        public string Version { get; set; } = "10.1.162";
        public string ObjectModelVersion { get; } = "10.1.162";
        public string MindManagerLanguage { get; } = "en-US";

        /// <summary>The trial has expired unless a test says otherwise.</summary>
        public bool TrialExpired { get; set; } = true;
        public bool GetTrialExpired() => TrialExpired;

        public Document ActiveDocument { get; private set; }
        private readonly Documents documents = new Documents();
        public Documents Documents(bool visibleOnly = false) => documents;
        public Documents VisibleDocuments => documents;

        /// <summary>Opens a new map whose central topic has the given text, and activates it.</summary>
        public Document NewDocument(string name)
        {
            var document = new Document(this, name);
            documents.Items.Add(document);
            ActiveDocument = document;
            return document;
        }

        public Commands Commands { get; } = new Commands();
        public Events Events { get; } = new Events();
        public Ribbon Ribbon { get; } = new Ribbon();
        public TaskPanes TaskPanes { get; } = new TaskPanes();
        public OptionPanes OptionPanes { get; } = new OptionPanes();
        public Utilities Utilities { get; } = new Utilities();
        public BusinessTypeRegistry BusinessTypeRegistry { get; } = new BusinessTypeRegistry();
        public MapParts MapParts { get; } = new MapParts();
        public ControlStripTypeRegistry ControlStripTypeRegistry { get; } = new ControlStripTypeRegistry();
        public CustomMdiWindows CustomMdiWindows { get; } = new CustomMdiWindows();
        public ExportFilters ExportFilters { get; } = new ExportFilters();

        public void SetPath(MmDirectory directory, string path) => paths[directory] = path;
        public string GetPath(MmDirectory directory) => paths[directory];
        public string Path(MmDirectory directory) => GetPath(directory);

        /// <summary>There is no help viewer here: nothing to show.</summary>
        public void ShowHelp(int helpType) { }
    }

    public class Documents : HostCollection<Document> { }

    public class Commands : HostCollection<Command>
    {
        /// <summary>Adds a command; the same add-in and name give the same command back.</summary>
        public Command Add(string progId, string name)
        {
            foreach (Command command in Items)
                if (command.ProgId == progId && command.Name == name) return command;
            var added = new Command(progId, name);
            Items.Add(added);
            return added;
        }
    }

    public delegate void CommandEventHandler();
    public delegate void UpdateStateEventHandler(ref bool enabled, ref bool @checked);

    public class Command
    {
        internal Command(string progId, string name) { ProgId = progId; Name = name; }

        public string ProgId { get; }
        public string Name { get; }
        public string Caption { get; set; } = "";
        public string ToolTip { get; set; } = "";
        public string ImagePath { get; set; } = "";
        public string LargeImagePath { get; set; } = "";
        public bool Mutable { get; set; }
        public bool VisibleInDynamicMenu { get; set; }
        public bool IsUndoable { get; set; }

        /// <summary>There are no context menus here: nothing to show the command in.</summary>
        public void SetDynamicMenu(MmDynamicMenu menus, bool show) { }

        /// <summary>Raised on a click, under each name the add-ins handle it by.</summary>
        public event CommandEventHandler Click, Execute, Executed;
        public event UpdateStateEventHandler UpdateState;

        /// <summary>Asks the add-in for the command's state; enabled and unchecked unless it says otherwise.</summary>
        public void QueryState(out bool enabled, out bool @checked)
        {
            enabled = true;
            @checked = false;
            UpdateState?.Invoke(ref enabled, ref @checked);
        }

        /// <summary>Clicks the command if it is enabled; returns whether it was.</summary>
        public bool PerformClick()
        {
            QueryState(out bool enabled, out bool _);
            if (!enabled) return false;
            Click?.Invoke();
            Execute?.Invoke();
            Executed?.Invoke();
            return true;
        }
    }

    public class Events : HostCollection<Event>
    {
        public Event AddDocumentEvent(int mask, bool before, bool after, object filter = null) =>
            Add(new Event(true, mask, before, after));

        public Event AddUserInterfaceEvent(int mask, bool before, bool after) =>
            Add(new Event(false, mask, before, after));

        private Event Add(Event added) { Items.Add(added); return added; }

        /// <summary>Fires a document event to every enabled event registered for the flag and the time.</summary>
        public void FireDocumentEvent(int flag, MmEventTime time, object source, object extra = null) =>
            FireAll(true, flag, time, source, extra);

        public void FireUserInterfaceEvent(int flag, MmEventTime time, object source, object extra = null) =>
            FireAll(false, flag, time, source, extra);

        private void FireAll(bool document, int flag, MmEventTime time, object source, object extra)
        {
            foreach (Event e in Items.ToArray())
                if (e.IsDocumentEvent == document && (e.Mask & flag) != 0 && e.Enabled
                    && (time == MmEventTime.mmEventTimeBefore ? e.Before : e.After))
                    e.RaiseFire(flag, time, source, ref extra);
        }
    }

    public delegate void FireEventHandler(int flag, MmEventTime time, object source, ref object extra);

    public class Event
    {
        internal Event(bool isDocumentEvent, int mask, bool before, bool after)
        {
            IsDocumentEvent = isDocumentEvent; Mask = mask; Before = before; After = after;
        }

        internal bool IsDocumentEvent { get; }
        internal int Mask { get; }
        internal bool Before { get; }
        internal bool After { get; }
        public bool Enabled { get; set; } = true;

        /// <summary>Raised when the host fires the event, under both names the add-ins handle it by.</summary>
        public event FireEventHandler Fire, Fired;

        internal void RaiseFire(int flag, MmEventTime time, object source, ref object extra)
        {
            Fire?.Invoke(flag, time, source, ref extra);
            Fired?.Invoke(flag, time, source, ref extra);
        }
    }

    public class Utilities
    {
        /// <summary>The signature of an icon file: the Base64 of the MD5 of its bytes.</summary>
        public string GetCustomIconSignature(string path)
        {
            using (var md5 = MD5.Create())
                return Convert.ToBase64String(md5.ComputeHash(File.ReadAllBytes(path)));
        }

        public void Base64ToBinary(ref byte[] bytes, ref int length, string base64)
        {
            byte[] decoded = Convert.FromBase64String(base64);
            if (bytes == null || bytes.Length < decoded.Length) bytes = new byte[decoded.Length];
            Array.Copy(decoded, bytes, decoded.Length);
            length = decoded.Length;
        }
    }

    public class TaskPanes : HostCollection<TaskPane>
    {
        public TaskPane Add(int hWnd, string iconPath, string caption, string tabCaption)
        {
            var pane = new TaskPane(this, hWnd, caption, tabCaption);
            Items.Add(pane);
            return pane;
        }
    }

    /// <summary>A task pane: a window that holds the add-in's control, found by its handle.</summary>
    public class TaskPane
    {
        private readonly TaskPanes owner;
        private readonly PaneWindow window;

        internal TaskPane(TaskPanes owner, int hWnd, string caption, string tabCaption)
        {
            this.owner = owner;
            Caption = caption; TabCaption = tabCaption;
            window = new PaneWindow(caption, hWnd);
        }

        public string Caption { get; }
        public string TabCaption { get; }
        public bool TabVisible { get; set; }
        public bool IsValid { get; private set; } = true;
        public bool IsActivated { get; private set; }

        public int hWnd { get => window.Content; set => window.Content = value; }
        public int Width { get => window.Width; set => window.Width = value; }
        public bool Visible { get => window.Visible; set => window.Visible = value; }

        public void Activate()
        {
            Visible = true;
            IsActivated = true;
        }

        public void Delete()
        {
            window.Close();
            owner.Items.Remove(this);
            IsValid = false;
            IsActivated = false;
        }
    }

    public class OptionPanes : HostCollection<OptionPane>
    {
        public OptionPane Add(int hWnd, string title)
        {
            var pane = new OptionPane(this, hWnd, title);
            Items.Add(pane);
            return pane;
        }
    }

    public delegate void OptionPaneEventHandler(OptionPane pane);
    public delegate void OptionPaneValidateEventHandler(OptionPane pane, ref bool isValid);

    /// <summary>A page of the host's options dialog, holding the add-in's control.</summary>
    public class OptionPane
    {
        private readonly OptionPanes owner;
        private readonly PaneWindow window;

        internal OptionPane(OptionPanes owner, int hWnd, string title)
        {
            this.owner = owner;
            Title = title;
            window = new PaneWindow(title, hWnd);
        }

        public string Title { get; }
        public event OptionPaneEventHandler InitializeData, Submit;
        public event OptionPaneValidateEventHandler ValidateData;

        /// <summary>Opens the page: the add-in fills it in.</summary>
        public void Open()
        {
            InitializeData?.Invoke(this);
            window.Visible = true;
        }

        /// <summary>Presses OK: the add-in checks the page, and takes it if valid. Returns whether it was.</summary>
        public bool Apply()
        {
            bool isValid = true;
            ValidateData?.Invoke(this, ref isValid);
            if (!isValid) return false;
            Submit?.Invoke(this);
            window.Visible = false;
            return true;
        }

        public void Delete()
        {
            window.Close();
            owner.Items.Remove(this);
        }
    }

    /// <summary>A window that shows an add-in's control or form, given by its window handle.</summary>
    internal class PaneWindow
    {
        private readonly System.Windows.Forms.Form frame = new System.Windows.Forms.Form();
        private int content;

        public PaneWindow(string caption, int hWnd)
        {
            frame.Text = caption;
            frame.Width = 300;
            frame.Height = 500;
            Content = hWnd;
        }

        public int Content
        {
            get => content;
            set
            {
                content = value;
                frame.Controls.Clear();
                var control = System.Windows.Forms.Control.FromHandle(new IntPtr(value));
                if (control == null) return;
                if (control is System.Windows.Forms.Form form)
                {
                    form.TopLevel = false;
                    form.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
                }
                control.Dock = System.Windows.Forms.DockStyle.Fill;
                frame.Controls.Add(control);
                control.Visible = true;
                // Held in the frame, a form gets a new window; the pane reports that one.
                content = control.Handle.ToInt32();
            }
        }

        public int Width { get => frame.Width; set => frame.Width = value; }
        public bool Visible { get => frame.Visible; set => frame.Visible = value; }

        /// <summary>Closes the window; the add-in's control is taken out first, so it stays the add-in's.</summary>
        public void Close()
        {
            frame.Controls.Clear();
            frame.Close();
        }
    }

    public class MapParts : HostCollection<MapPart>
    {
        public MapPart Add(string uri)
        {
            var part = new MapPart();
            Items.Add(part);
            return part;
        }
    }

    public delegate void IsMapPartTopicEventHandler(Topic topic, ref bool isMapPartTopic, ref string name, ref string undoCaption);
    public delegate void MapPartRefreshEventHandler(Topic topic, bool isNew, ref bool success);

    /// <summary>A kind of topic an add-in keeps up to date itself; the host's views that raise its events are not here.</summary>
    public class MapPart
    {
        public event IsMapPartTopicEventHandler IsMapPartTopic;
        public event MapPartRefreshEventHandler Refresh;
    }

    /// <summary>The host's own topic control strips; this stand-in has none.</summary>
    public class ControlStripTypeRegistry : HostCollection<ControlStripType> { }

    public class ControlStripType
    {
        public string Uri { get; }
    }

    /// <summary>The host's own extra windows; this stand-in has none.</summary>
    public class CustomMdiWindows : HostCollection<object> { }

    public class ExportFilters : HostCollection<ExportFilter>
    {
        /// <summary>Adds a filter for files with the extension; the same add-in and extension give the same filter back.</summary>
        public ExportFilter Add(string progId, string extension, string description)
        {
            foreach (ExportFilter filter in Items)
                if (filter.ProgId == progId && filter.Extension == extension) return filter;
            var added = new ExportFilter(progId, extension);
            Items.Add(added);
            return added;
        }
    }

    public delegate void ExportEventHandler(Document document, string filePath, out bool isSucceeded);

    /// <summary>A file type the host can save a map as, written by an add-in.</summary>
    public class ExportFilter
    {
        internal ExportFilter(string progId, string extension) { ProgId = progId; Extension = extension; }

        internal string ProgId { get; }
        public string Extension { get; }
        public event ExportEventHandler Export;

        /// <summary>Has the add-in save the document to the file; returns whether it did.</summary>
        public bool Run(Document document, string filePath)
        {
            bool isSucceeded = false;
            Export?.Invoke(document, filePath, out isSucceeded);
            return isSucceeded;
        }
    }
}
