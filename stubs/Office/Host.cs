// Stand-in host parts shared by the Word, Excel and PowerPoint stand-ins: the application with its
// COM add-in list, save-as filters and plain host window, documents kept in the stand-in's own XML
// format, and the task panes add-ins create. No Office file format is read or written.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Xml.Linq;
using Extensibility;

namespace Microsoft.Office.Core
{
    public abstract class HostApplication
    {
        HostWindow _window;

        protected HostApplication(string name)
        {
            Name = name;
            COMAddIns = new AddInList(this);
            TaskPaneFactory = new TaskPaneFactory(this);
        }

        public string Name { get; }
        public COMAddIns COMAddIns { get; }
        internal TaskPaneFactory TaskPaneFactory { get; }
        internal List<CustomTaskPane> TaskPanes { get; } = new List<CustomTaskPane>();

        /// <summary>The Save As filters of this application, as Description and Extensions pairs.</summary>
        protected abstract string[][] SaveAsFilters { get; }
        /// <summary>The open documents.</summary>
        internal abstract IEnumerable<HostDocument> OpenDocuments { get; }
        internal HostDocument ActiveHostDocument => OpenDocuments.LastOrDefault();

        [IndexerName("FileDialog")]
        public FileDialog this[MsoFileDialogType Type]
        {
            get
            {
                var dialog = new FileDialog(Type);
                foreach (var f in SaveAsFilters) dialog.Filters.Add(f[0], f[1]);
                return dialog;
            }
        }

        public bool Visible
        {
            get => _window != null && _window.Visible;
            set
            {
                if (value) Window.Show();
                else _window?.Hide();
            }
        }

        internal HostWindow Window => _window == null || _window.IsDisposed ? _window = new HostWindow(this) : _window;
        public HostWindow ActiveWindow => Window;

        internal void Refresh() => _window?.RefreshView();

        /// <summary>Closes the documents without saving (each after its BeforeClose event), disconnects the add-ins and closes the window.</summary>
        /// <summary>
        /// Closes the documents, disconnects the add-ins and the window. Called by a program's
        /// Quit, the caller then waits, pumping its messages, while the host process would end
        /// (as a call into another process does), so what the add-ins wrote on the way out is seen.
        /// </summary>
        internal void QuitHost(bool called = false)
        {
            foreach (var d in OpenDocuments.ToList())
            {
                BeforeClose(d);
                d.CloseDocument();
            }
            ((AddInList)COMAddIns).DisconnectAll(ext_DisconnectMode.ext_dm_HostShutdown);
            var window = _window;
            _window = null;
            if (window != null && !window.IsDisposed) window.Close();
            for (var until = DateTime.Now.AddMilliseconds(300); called && DateTime.Now < until; System.Threading.Thread.Sleep(10))
            {
                Application.DoEvents();
            }
        }

        /// <summary>The user closed the window: the application quits.</summary>
        internal void WindowClosed(HostWindow window)
        {
            if (_window == window) QuitHost();
        }

        /// <summary>The control that shows the active document in the host window, if the application has one.</summary>
        internal virtual Control CreateView() => null;

        /// <summary>Runs the application's BeforeSave event; false when a handler cancelled.</summary>
        internal abstract bool BeforeSave(HostDocument document, bool saveAsUI);
        /// <summary>Runs the application's BeforeClose event; false when a handler cancelled.</summary>
        internal abstract bool BeforeClose(HostDocument document);
    }

    /// <summary>A document in the stand-in's format: an XML root whose content the application's own classes fill.</summary>
    public abstract class HostDocument
    {
        protected HostDocument(HostApplication app, string fullName, XElement content)
        {
            HostApp = app;
            FullName = fullName;
            Content = content ?? new XElement("document");
        }

        internal HostApplication HostApp { get; }
        internal XElement Content { get; }
        public string FullName { get; private set; }
        public string Name => System.IO.Path.GetFileName(FullName);
        public string Path => System.IO.Path.GetDirectoryName(FullName) ?? "";
        internal bool IsSaved { get; set; } = true;
        internal bool IsClosed { get; private set; }

        /// <summary>Reads a document file; a file that is not the stand-in's XML opens empty.</summary>
        internal static XElement Read(string file)
        {
            if (!File.Exists(file)) throw new COMException("Sorry, we couldn't find your file. " + file);
            try { return XElement.Load(file); }
            catch (System.Xml.XmlException) { return null; }
        }

        /// <summary>Saving runs the application's BeforeSave event first; a cancel stops it.</summary>
        public void Save() => SaveTo(FullName);

        protected void SaveTo(string file)
        {
            if (HostApp.BeforeSave(this, false)) Write(file);
        }

        internal void Write(string file)
        {
            Directory.CreateDirectory(System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(file)));
            Content.Save(file);
            FullName = System.IO.Path.GetFullPath(file);
            IsSaved = true;
            HostApp.Refresh();
        }

        /// <summary>Close from the host window: BeforeClose, then close.</summary>
        internal bool CloseFromHost()
        {
            if (!HostApp.BeforeClose(this)) return false;
            CloseDocument();
            return true;
        }

        internal void CloseDocument()
        {
            IsClosed = true;
            HostApp.Refresh();
        }
    }

    /// <summary>An application's open documents (closed ones drop out), 1-based as in Office.</summary>
    public abstract class HostDocuments<T> : IEnumerable where T : HostDocument
    {
        readonly List<T> _items = new List<T>();
        int _added;
        protected HostDocuments(HostApplication app) => App = app;
        protected HostApplication App { get; }
        internal IEnumerable<T> Items => _items.Where(d => !d.IsClosed);

        public int Count => Items.Count();
        public IEnumerator GetEnumerator() => Items.ToList().GetEnumerator();

        /// <summary>The name of a new, unsaved document: Document1, Book2...</summary>
        protected string NextName(string prefix) => prefix + ++_added;

        protected T AddDocument(T document)
        {
            _items.Add(document);
            App.Refresh();
            return document;
        }
    }

    /// <summary>The add-ins of the application folder, found by their ProgId.</summary>
    public class AddInList : COMAddIns
    {
        static readonly Dictionary<string, Type> Classes = new Dictionary<string, Type>(StringComparer.OrdinalIgnoreCase);
        readonly HostApplication _app;
        readonly List<AddIn> _items = new List<AddIn>();
        internal AddInList(HostApplication app) => _app = app;

        public int Count => _items.Count;
        public IEnumerator GetEnumerator() => _items.GetEnumerator();

        public COMAddIn Item(ref object Index)
        {
            string progId = Convert.ToString(Index);
            var item = _items.FirstOrDefault(a => string.Equals(a.ProgId, progId, StringComparison.OrdinalIgnoreCase));
            if (item != null) return item;
            var type = FindClass(progId) ?? throw new COMException("The add-in " + progId + " is not installed.", unchecked((int)0x80004005));
            item = new AddIn(_app, progId, type);
            _items.Add(item);
            return item;
        }

        internal void DisconnectAll(ext_DisconnectMode mode)
        {
            foreach (var a in _items.Where(a => a.Connect)) a.Disconnect(mode);
        }

        /// <summary>The class with this ProgId in the DLLs beside the stand-in.</summary>
        internal static Type FindClass(string progId)
        {
            lock (Classes)
            {
                if (Classes.TryGetValue(progId, out Type found)) return found;
                string folder = System.IO.Path.GetDirectoryName(typeof(AddInList).Assembly.Location);
                foreach (string file in Directory.GetFiles(folder, "*.dll"))
                {
                    Type[] types;
                    try { types = Assembly.LoadFrom(file).GetTypes(); }
                    catch (ReflectionTypeLoadException e) { types = e.Types.Where(t => t != null).ToArray(); }
                    catch (Exception) { continue; }
                    found = types.FirstOrDefault(t => string.Equals(t.GetCustomAttribute<ProgIdAttribute>()?.Value, progId, StringComparison.OrdinalIgnoreCase));
                    if (found != null) break;
                }
                if (found != null) Classes[progId] = found;
                return found;
            }
        }
    }

    public class AddIn : COMAddIn
    {
        readonly HostApplication _app;
        readonly Type _class;
        object _instance;

        internal AddIn(HostApplication app, string progId, Type type)
        {
            _app = app;
            _class = type;
            ProgId = progId;
            Description = progId;
        }

        public string ProgId { get; }
        public string Description { get; set; }
        public object Object { get; set; }

        /// <summary>True creates the add-in and calls OnConnection (and CTPFactoryAvailable); false calls OnDisconnection.</summary>
        public bool Connect
        {
            get => _instance != null;
            set
            {
                if (value && _instance == null)
                {
                    _instance = Activator.CreateInstance(_class);
                    Array custom = new object[0];
                    ((IDTExtensibility2)_instance).OnConnection(_app, ext_ConnectMode.ext_cm_AfterStartup, this, ref custom);
                    (_instance as ICustomTaskPaneConsumer)?.CTPFactoryAvailable(_app.TaskPaneFactory);
                }
                else if (!value && _instance != null)
                {
                    Disconnect(ext_DisconnectMode.ext_dm_UserClosed);
                }
            }
        }

        internal void Disconnect(ext_DisconnectMode mode)
        {
            var instance = _instance;
            _instance = null;
            Array custom = new object[0];
            ((IDTExtensibility2)instance).OnDisconnection(mode, ref custom);
            Object = null;
        }
    }

    public class TaskPaneFactory : ICTPFactory
    {
        readonly HostApplication _app;
        internal TaskPaneFactory(HostApplication app) => _app = app;

        /// <summary>A pane whose content is the control class with that ProgId.</summary>
        public CustomTaskPane CreateCTP(string CTPAxID, string CTPTitle, object CTPParentWindow = null)
        {
            var type = AddInList.FindClass(CTPAxID) ?? throw new COMException("The control " + CTPAxID + " is not installed.");
            var pane = new CustomTaskPane(_app, CTPTitle, (Control)Activator.CreateInstance(type));
            _app.TaskPanes.Add(pane);
            _app.Refresh();
            return pane;
        }
    }

    /// <summary>A task pane docked in the host window.</summary>
    public class CustomTaskPane
    {
        readonly HostApplication _app;
        bool _visible;
        internal CustomTaskPane(HostApplication app, string title, Control content)
        {
            _app = app;
            Title = title;
            ContentControl = content;
        }

        public string Title { get; }
        public object ContentControl { get; }
        public object Window => _app.ActiveWindow;
        public MsoCTPDockPosition DockPosition { get; set; } = MsoCTPDockPosition.msoCTPDockPositionRight;
        public int Width { get; set; } = 250;
        public int Height { get; set; } = 400;
        public bool Visible
        {
            get => _visible;
            set { _visible = value; _app.Refresh(); }
        }

        public void Delete()
        {
            _app.TaskPanes.Remove(this);
            _app.Refresh();
        }
    }

    /// <summary>The host's plain window: the active document's name, its visible task panes, Save and Close.</summary>
    public class HostWindow : Form
    {
        readonly HostApplication _app;
        readonly Label _document = new Label { Dock = DockStyle.Top, Height = 24, TextAlign = ContentAlignment.MiddleLeft };
        readonly Panel _body = new Panel { Dock = DockStyle.Fill };
        readonly Panel _panes = new Panel { Dock = DockStyle.Right, Width = 0 };

        internal HostWindow(HostApplication app)
        {
            _app = app;
            Text = app.Name;
            Size = new Size(900, 600);
            var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 32, FlowDirection = FlowDirection.RightToLeft };
            var close = new Button { Text = "Close" };
            var save = new Button { Text = "Save" };
            close.Click += (s, e) => Close();
            save.Click += (s, e) => _app.ActiveHostDocument?.Save();
            buttons.Controls.AddRange(new Control[] { close, save });
            Controls.Add(_body);
            Controls.Add(_panes);
            Controls.Add(buttons);
            Controls.Add(_document);
            View = app.CreateView();
            if (View != null)
            {
                View.Dock = DockStyle.Fill;
                _body.Controls.Add(View);
            }
            RefreshView();
        }

        public int Hwnd => Handle.ToInt32();

        /// <summary>The application's view of the active document.</summary>
        internal Control View { get; }

        /// <summary>Closing closes each document (BeforeClose may cancel), then quits the application.</summary>
        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            foreach (var d in _app.OpenDocuments.ToList())
                if (!d.CloseFromHost()) { e.Cancel = true; return; }
            base.OnFormClosing(e);
        }

        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            base.OnFormClosed(e);
            _app.WindowClosed(this);
        }

        internal void RefreshView()
        {
            var doc = _app.ActiveHostDocument;
            _document.Text = doc == null ? "" : doc.FullName + (doc.IsSaved ? "" : " *");
            Text = doc == null ? _app.Name : doc.Name + " - " + _app.Name;
            View?.Refresh();
            _panes.Controls.Clear();
            var visible = _app.TaskPanes.Where(p => p.Visible).ToList();
            _panes.Width = visible.Sum(p => p.Width);
            foreach (var p in visible)
            {
                var box = new GroupBox { Text = p.Title, Dock = DockStyle.Right, Width = p.Width };
                var content = (Control)p.ContentControl;
                content.Dock = DockStyle.Fill;
                box.Controls.Add(content);
                _panes.Controls.Add(box);
            }
        }
    }
}
