// Stand-in for Microsoft Access (Microsoft.Office.Interop.Access and its DAO): a database read from
// a plain XML file (tables with fields and rows, queries, forms with their controls), the VBA
// project of the database, DoCmd, Screen and Run. It executes no VBA: Run records the call of a
// known public procedure and returns what a test set for it, or Nothing.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Reflection.Emit;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Xml.Linq;
using Microsoft.Vbe.Interop;

namespace Microsoft.Office.Interop.Access
{
    public enum AcObjectType { acDefault = -1, acTable = 0, acQuery = 1, acForm = 2, acReport = 3, acMacro = 4, acModule = 5 }
    public enum AcSysCmdAction { acSysCmdRuntime = 6, acSysCmdGetObjectState = 10 }
    public enum AcCurrentView { acCurViewDesign = 0, acCurViewFormBrowse = 1, acCurViewDatasheet = 2 }
    public enum AcView { acViewNormal = 0, acViewDesign = 1, acViewPreview = 2 }
    public enum AcOpenDataMode { acAdd = 0, acEdit = 1, acReadOnly = 2 }
    public enum AcFormView { acNormal = 0, acDesign = 1, acFormDS = 3 }
    public enum AcWindowMode { acWindowNormal = 0, acHidden = 1, acIcon = 2, acDialog = 3 }
    public enum AcDefView { acDefViewSingle = 0, acDefViewContinuous = 1, acDefViewDatasheet = 2, acDefViewPivotTable = 3, acDefViewPivotChart = 4, acDefViewSplitForm = 5 }
    public enum AcControlType
    {
        acLabel = 100, acRectangle = 101, acLine = 102, acImage = 103, acCommandButton = 104, acOptionButton = 105,
        acCheckBox = 106, acOptionGroup = 107, acBoundObjectFrame = 108, acTextBox = 109, acListBox = 110,
        acComboBox = 111, acSubform = 112, acObjectFrame = 114, acPageBreak = 118, acPage = 124, acCustomControl = 119,
        acToggleButton = 122, acTabCtl = 123, acAttachment = 126, acWebBrowser = 128
    }

    /// <summary>A list of Access objects: Count, Item by 0-based index or by name (a missing name throws), For Each.</summary>
    public class AccessCollection<T> : IEnumerable where T : class
    {
        readonly List<T> _items;
        readonly Func<T, string> _name;
        public AccessCollection(IEnumerable<T> items, Func<T, string> name)
        {
            _items = items.ToList();
            _name = name;
        }
        public int Count => _items.Count;
        public T this[object index]
        {
            get
            {
                T item = index is string s ? _items.FirstOrDefault(x => string.Equals(_name(x), s, StringComparison.OrdinalIgnoreCase))
                    : Convert.ToInt32(index) >= 0 && Convert.ToInt32(index) < _items.Count ? _items[Convert.ToInt32(index)] : null;
                if (item == null) throw new COMException("The object '" + index + "' doesn't exist.", unchecked((int)0x800A09B6));
                return item;
            }
        }
        public IEnumerator GetEnumerator() => _items.GetEnumerator();
        internal void Add(T item) => _items.Add(item);
        internal void Remove(T item) => _items.Remove(item);
    }

    /// <summary>An entry of AllForms, AllTables or AllQueries.</summary>
    public class AccessObject
    {
        internal Application App;
        public string Name { get; internal set; }
        public AcObjectType Type { get; internal set; }
        public bool IsLoaded => App.IsOpen(Type, Name);
        public AcCurrentView CurrentView => App.ViewOf(Type, Name);
        public string FullName => Name;
    }

    public class CurrentProject
    {
        internal Application App;
        public string Name => System.IO.Path.GetFileName(FullName);
        public string Path => System.IO.Path.GetDirectoryName(FullName);
        /// <summary>Raises when no database is open, as Access does.</summary>
        public string FullName => App.DatabaseFile ?? throw App.NoDatabase;
        public bool IsTrusted => App.Trusted;
        public AccessCollection<AccessObject> AllForms => App.Objects(AcObjectType.acForm);
        public AccessCollection<AccessObject> AllReports => App.Objects(AcObjectType.acReport);
        public AccessCollection<AccessObject> AllMacros => App.Objects(AcObjectType.acMacro);
        public AccessCollection<AccessObject> AllModules => App.Objects(AcObjectType.acModule);
    }

    public class CurrentData
    {
        internal Application App;
        public AccessCollection<AccessObject> AllTables => App.Objects(AcObjectType.acTable);
        public AccessCollection<AccessObject> AllQueries => App.Objects(AcObjectType.acQuery);
    }

    /// <summary>A form control (or a datasheet column of a subform). One class serves every control type.</summary>
    public interface _Control
    {
        string Name { get; }
        int ControlType { get; }
    }
    public interface Control : _Control
    {
        object ControlSource { get; }
        Properties Properties { get; }
        object Parent { get; }
    }
    public interface Label : Control { string Caption { get; set; } }
    public interface ListBox : Control { int MultiSelect { get; } }
    public interface Attachment : Control
    {
        string FileType(object Index = null);
        int Width { get; }
        int Height { get; }
    }

    public class FormControl : Label, ListBox, Attachment
    {
        internal XElement Xml;
        public string Name { get; internal set; }
        public int ControlType { get; internal set; }
        public object ControlSource { get; internal set; } = "";
        public string Caption { get; set; }
        public object Parent { get; internal set; }
        public object Tag { get; internal set; } = "";
        public int TabIndex { get; internal set; }
        public int ColumnWidth { get; internal set; } = -1;
        public int ColumnOrder { get; internal set; }
        public int MultiSelect { get; internal set; }
        public int Width { get; internal set; }
        public int Height { get; internal set; }
        public string SourceObject { get; internal set; } = "";
        public Form Form { get; internal set; }
        public AccessCollection<FormControl> Controls { get; internal set; } = new AccessCollection<FormControl>(new FormControl[0], c => c.Name);
        public Properties Properties { get; internal set; }
        public string FileType(object Index = null) => (string)Xml.Attribute("fileType") ?? "";
    }

    public class Module
    {
        readonly CodeModule _code;
        internal Module(CodeModule code) => _code = code;
        public int CountOfLines => _code.CountOfLines;
        public int CountOfDeclarationLines => _code.CountOfDeclarationLines;
        public string get_Lines(int Line, int NumLines) => _code.Lines(Line, NumLines);
        public string Lines(int Line, int NumLines) => _code.Lines(Line, NumLines);
        public void InsertLines(int Line, string String) => _code.InsertLines(Line, String);
        public int ProcBodyLine(string ProcName, vbext_ProcKind ProcKind) => _code.ProcBodyLine(ProcName, ProcKind);
        public int CreateEventProc(string EventName, string ObjectName) => _code.CreateEventProc(EventName, ObjectName);
    }

    /// <summary>An open form or datasheet. Instances are made of a subclass named as Access names form classes
    /// ("Form_Orders", "T_Orders" for a table datasheet, "_Orders" for a query), since callers read the type name.</summary>
    public class Form
    {
        internal Application App;
        internal XElement Xml;
        public string Name { get; internal set; }
        public string Caption { get; set; }
        public string RecordSource { get; internal set; } = "";
        public int DefaultView { get; internal set; }
        public int CurrentView { get; internal set; } = 1;
        public AccessCollection<FormControl> Controls { get; internal set; } = new AccessCollection<FormControl>(new FormControl[0], c => c.Name);
        public int RequeryCount { get; private set; }
        /// <summary>
        /// Requery only counts its calls here and reloads no data, unlike Access.
        /// </summary>
        public void Requery() => RequeryCount++;
        public Dao.Recordset RecordsetClone => string.IsNullOrEmpty(RecordSource) ? null : App.CurrentDb().OpenRecordset(RecordSource);

        public bool HasModule
        {
            get => App.HasComponent("Form_" + Name);
            // Setting false is ignored here, whereas Access deletes the form's module when
            // HasModule is set to false.
            set { if (value && !HasModule) App.VBE.ActiveVBProject.VBComponents.AddComponent("Form_" + Name, vbext_ComponentType.vbext_ct_Document, "Option Compare Database"); }
        }
        public Module Module => new Module(App.VBE.ActiveVBProject.VBComponents.Item("Form_" + Name).CodeModule);

        static readonly ModuleBuilder Builder = AssemblyBuilder.DefineDynamicAssembly(new AssemblyName("AccessFormClasses"), AssemblyBuilderAccess.Run).DefineDynamicModule("AccessFormClasses");
        static readonly Dictionary<string, Type> Classes = new Dictionary<string, Type>();

        internal static Form Create(string className)
        {
            lock (Classes)
            {
                if (!Classes.TryGetValue(className, out Type t))
                {
                    var tb = Builder.DefineType(className, TypeAttributes.Public | TypeAttributes.Class, typeof(Form));
                    tb.DefineDefaultConstructor(MethodAttributes.Public);
                    Classes[className] = t = tb.CreateType();
                }
                return (Form)Activator.CreateInstance(t);
            }
        }
    }

    public class Property
    {
        public string Name { get; internal set; }
        public object Value { get; set; }
    }

    /// <summary>Item by name or 0-based index; a missing property throws ("Property not found").</summary>
    public class Properties : IEnumerable
    {
        readonly List<Property> _items = new List<Property>();
        public int Count => _items.Count;
        public Property this[object index]
        {
            get
            {
                Property p = index is string s ? _items.FirstOrDefault(x => string.Equals(x.Name, s, StringComparison.OrdinalIgnoreCase))
                    : Convert.ToInt32(index) < _items.Count ? _items[Convert.ToInt32(index)] : null;
                if (p == null) throw new COMException("Property not found.", unchecked((int)0x800A0CC6));
                return p;
            }
        }
        public IEnumerator GetEnumerator() => _items.GetEnumerator();
        internal Properties Set(string name, object value)
        {
            if (value != null) _items.Add(new Property { Name = name, Value = value });
            return this;
        }
    }

    public class DoCmd
    {
        internal Application App;
        /// <summary>
        /// DataMode is ignored in this stub.
        /// </summary>
        public void OpenTable(string TableName, AcView View = AcView.acViewNormal, AcOpenDataMode DataMode = AcOpenDataMode.acEdit) => App.Open(AcObjectType.acTable, TableName, View == AcView.acViewDesign ? AcCurrentView.acCurViewDesign : AcCurrentView.acCurViewDatasheet);
        public void OpenQuery(string QueryName, AcView View = AcView.acViewNormal, AcOpenDataMode DataMode = AcOpenDataMode.acEdit) => App.Open(AcObjectType.acQuery, QueryName, AcCurrentView.acCurViewDatasheet);
        /// <summary>Late-bound callers pass the view as any number, as to Access's Variant.</summary>
        public void OpenForm(string FormName, object View = null, object FilterName = null, object WhereCondition = null, object DataMode = null, object WindowMode = null, object OpenArgs = null)
        {
            // FilterName, WhereCondition, DataMode, WindowMode and OpenArgs are ignored here.
            // Access applies them.
            var view = (AcFormView)Convert.ToInt32(View ?? 0);
            App.Open(AcObjectType.acForm, FormName, view == AcFormView.acDesign ? AcCurrentView.acCurViewDesign : view == AcFormView.acFormDS ? AcCurrentView.acCurViewDatasheet : AcCurrentView.acCurViewFormBrowse);
        }
        /// <summary>
        /// Save is ignored. Called without arguments, Access closes the active window. Here the key
        /// becomes "acDefault:", which matches nothing that is open, so nothing closes, though
        /// ObjectsChanged is still raised.
        /// </summary>
        public void Close(object ObjectType = null, string ObjectName = "", object Save = null) => App.CloseObject((AcObjectType)Convert.ToInt32(ObjectType ?? -1), ObjectName);
        /// <summary>Saving a module writes its text beside the database file.</summary>
        public void Save(AcObjectType ObjectType = AcObjectType.acDefault, string ObjectName = "") => App.SaveObject(ObjectType, ObjectName);
    }

    /// <summary>Only the open datasheet of the current object is active here; Screen.ActiveForm and ActiveControl
    /// raise Access's "no active form" error, so callers fall back to CurrentObjectName and CurrentObjectType.</summary>
    public class Screen
    {
        internal Application App;
        /// <summary>
        /// Always throws in this stub, even while a form is open. Access returns the form that has
        /// the focus.
        /// </summary>
        public Form ActiveForm => throw new COMException("The expression you entered requires the control to be in the active window.", unchecked((int)0x800A09BB));
        /// <summary>
        /// Always throws here. Access returns the control that has the focus.
        /// </summary>
        public object ActiveControl => throw new COMException("The expression you entered requires the control to be in the active window.", unchecked((int)0x800A09BB));
        public Form ActiveDatasheet => App.ActiveDatasheet ?? throw new COMException("There is no active datasheet.", unchecked((int)0x800A09BB));
    }

    public class Application
    {
        XDocument _db;
        readonly Dictionary<string, AcCurrentView> _open = new Dictionary<string, AcCurrentView>(StringComparer.OrdinalIgnoreCase);
        Form _mainWindow;

        public Application()
        {
            CurrentProject = new CurrentProject { App = this };
            CurrentData = new CurrentData { App = this };
            DoCmd = new DoCmd { App = this };
            Screen = new Screen { App = this };
        }

        public string Name => "Microsoft Access";
        /// <summary>
        /// A fixed value here, whereas Access reports the version that is installed.
        /// </summary>
        public string Version => "16.0";
        /// <summary>Character 20 is "1" for a 64-bit Office.</summary>
        public string ProductCode => "{90160000-001C-0000-1000-0000000FF1CE}";
        public VBE VBE { get; } = new VBE();
        public CurrentProject CurrentProject { get; }
        public CurrentData CurrentData { get; }
        public DoCmd DoCmd { get; }
        public Screen Screen { get; }
        public bool Visible { get; set; }
        public bool IsRuntime { get; set; }

        
        /// <summary>The host window; the host sets it, else a hidden window is made.</summary>
        public System.Windows.Forms.Form HostWindow { get; set; }
        public int hWndAccessApp
        {
            get
            {
                if (HostWindow == null) HostWindow = new System.Windows.Forms.Form { Text = Name, ShowInTaskbar = false };
                // Without a host, the handle belongs to a hidden WinForms window made on first
                // read, not to an Access main window.
                return HostWindow.Handle.ToInt32();
            }
        }

        internal string DatabaseFile { get; private set; }
        internal bool Trusted => (string)_db?.Root.Attribute("trusted") != "false";
        /// <summary>Calls of Run, and the answers a test set per procedure name.</summary>
        public List<object[]> RunCalls { get; } = new List<object[]>();
        public Dictionary<string, Func<object[], object>> RunAnswers { get; } = new Dictionary<string, Func<object[], object>>(StringComparer.OrdinalIgnoreCase);
        /// <summary>Raised when a table, query or form is opened or closed, or the current object changes.</summary>
        public event EventHandler ObjectsChanged;

        /// <summary>The object chosen in the navigation pane or opened last.</summary>
        public string CurrentObjectName { get; set; } = "";
        public AcObjectType CurrentObjectType { get; set; } = AcObjectType.acDefault;

        internal Form ActiveDatasheet { get; private set; }

        /// <summary>Opens a database described in the stand-in's XML: tables, queries, forms; its modules are read
        /// from the .modules folder beside it.</summary>
        public void OpenCurrentDatabase(string filepath, bool Exclusive = false, string bstrPassword = "")
        {
            DatabaseFile = Path.GetFullPath(filepath);
            _db = XDocument.Load(DatabaseFile);
            var project = new VBProject(VBE, Path.GetFileNameWithoutExtension(DatabaseFile));
            if (Directory.Exists(ModulesFolder))
                foreach (string file in Directory.GetFiles(ModulesFolder).OrderBy(f => f))
                    project.VBComponents.Import(file).Saved = true;
            project.VBComponents.Removed = DropRemovedModules;
            VBE.VBProjects.Add(project);
            ObjectsChanged?.Invoke(this, EventArgs.Empty);
        }

        public void CloseCurrentDatabase()
        {
            if (VBE.ActiveVBProject != null) VBE.VBProjects.Remove(VBE.ActiveVBProject);
            _db = null;
            DatabaseFile = null;
            _open.Clear();
            ActiveDatasheet = null;
            CurrentObjectName = "";
            CurrentObjectType = AcObjectType.acDefault;
            ObjectsChanged?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>
        /// Option is ignored and only the database is closed. The application object stays usable,
        /// unlike Access, which exits.
        /// </summary>
        public void Quit(object Option = null) => CloseCurrentDatabase();

        string ModulesFolder => Path.ChangeExtension(DatabaseFile, ".modules");

        XElement Root => _db?.Root ?? throw NoDatabase;
        internal COMException NoDatabase => new COMException("No database is open.", unchecked((int)0x800A09D5));

        static string Tag(AcObjectType type) => type == AcObjectType.acTable ? "table" : type == AcObjectType.acQuery ? "query" : type == AcObjectType.acForm ? "form" : type == AcObjectType.acReport ? "report" : "macro";

        internal AccessCollection<AccessObject> Objects(AcObjectType type)
        {
            IEnumerable<string> names = type == AcObjectType.acModule
                ? VBE.ActiveVBProject.VBComponents.Cast<VBComponent>().Where(c => c.Type != vbext_ComponentType.vbext_ct_Document).Select(c => c.Name)
                : Root.Elements(Tag(type)).Select(e => (string)e.Attribute("name"));
            return new AccessCollection<AccessObject>(names.Select(n => new AccessObject { App = this, Name = n, Type = type }), o => o.Name);
        }

        internal XElement Element(AcObjectType type, string name)
            => Root.Elements(Tag(type)).FirstOrDefault(e => string.Equals((string)e.Attribute("name"), name, StringComparison.OrdinalIgnoreCase))
               ?? throw new COMException("The object '" + name + "' doesn't exist.", unchecked((int)0x800A09B6));

        internal bool IsOpen(AcObjectType type, string name) => _open.ContainsKey(type + ":" + name);
        internal AcCurrentView ViewOf(AcObjectType type, string name) => _open.TryGetValue(type + ":" + name, out var v) ? v : AcCurrentView.acCurViewDesign;
        internal bool HasComponent(string name) => VBE.ActiveVBProject.VBComponents.Cast<VBComponent>().Any(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase));

        internal void Open(AcObjectType type, string name, AcCurrentView view)
        {
            string realName = (string)Element(type, name).Attribute("name");
            _open[type + ":" + realName] = view;
            CurrentObjectName = realName;
            CurrentObjectType = type;
            if (type != AcObjectType.acForm)
            {
                ActiveDatasheet = Form.Create((type == AcObjectType.acTable ? "T_" : "_") + realName);
                ActiveDatasheet.App = this;
                ActiveDatasheet.Name = realName;
                ActiveDatasheet.RecordSource = realName;
                ActiveDatasheet.CurrentView = 2;
            }
            ObjectsChanged?.Invoke(this, EventArgs.Empty);
        }

        internal void CloseObject(AcObjectType type, string name)
        {
            _open.Remove(type + ":" + name);
            if (ActiveDatasheet != null && ActiveDatasheet.Name == name) ActiveDatasheet = null;
            ObjectsChanged?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>Access keeps the VBA project as one unit: saving a module writes every changed module.</summary>
        internal void SaveObject(AcObjectType type, string name)
        {
            if (type != AcObjectType.acModule) return;
            VBE.ActiveVBProject.VBComponents.Item(name).Saved = false;
            Directory.CreateDirectory(ModulesFolder);
            DropRemovedModules();
            foreach (var component in KeptModules.Where(c => !c.Saved))
            {
                string ext = component.Type == vbext_ComponentType.vbext_ct_ClassModule ? ".cls" : component.Type == vbext_ComponentType.vbext_ct_MSForm ? ".frm" : ".bas";
                File.WriteAllText(Path.Combine(ModulesFolder, component.Name + ext), "Attribute VB_Name = \"" + component.Name + "\"\r\n" + component.CodeModule);
                component.Saved = true;
            }
        }

        /// <summary>A module that is no longer in the project loses its saved file.</summary>
        void DropRemovedModules()
        {
            if (!Directory.Exists(ModulesFolder)) return;
            foreach (string file in Directory.GetFiles(ModulesFolder))
                if (!KeptModules.Any(c => string.Equals(c.Name, Path.GetFileNameWithoutExtension(file), StringComparison.OrdinalIgnoreCase))) File.Delete(file);
        }

        /// <summary>The modules kept beside the database; form modules are not kept.</summary>
        IEnumerable<VBComponent> KeptModules => VBE.ActiveVBProject.VBComponents.Cast<VBComponent>().Where(c => c.Type != vbext_ComponentType.vbext_ct_Document);

        /// <summary>The open forms (late bound as "Forms").</summary>
        public AccessCollection<Form> Forms => new AccessCollection<Form>(
            Root.Elements("form").Where(e => IsOpen(AcObjectType.acForm, (string)e.Attribute("name"))).Select(e => LoadForm(e, ViewOf(AcObjectType.acForm, (string)e.Attribute("name")))), f => f.Name);

        internal Form LoadForm(XElement e, AcCurrentView view)
        {
            string name = (string)e.Attribute("name");
            var form = Form.Create("Form_" + name);
            form.App = this;
            form.Xml = e;
            form.Name = name;
            form.Caption = (string)e.Attribute("caption") ?? name;
            form.RecordSource = (string)e.Attribute("recordSource") ?? "";
            form.DefaultView = (int?)e.Attribute("defaultView") ?? 0;
            form.CurrentView = (int)view;
            form.Controls = LoadControls(e, form);
            return form;
        }

        AccessCollection<FormControl> LoadControls(XElement parentXml, object parent)
        {
            var controls = new List<FormControl>();
            int tab = 0;
            foreach (var c in parentXml.Elements("control"))
            {
                var ctl = new FormControl
                {
                    Xml = c,
                    Name = (string)c.Attribute("name"),
                    ControlType = (int?)c.Attribute("type") ?? (int)AcControlType.acTextBox,
                    ControlSource = (string)c.Attribute("source") ?? "",
                    Caption = (string)c.Attribute("caption"),
                    Tag = (string)c.Attribute("tag") ?? "",
                    TabIndex = (int?)c.Attribute("tabIndex") ?? tab++,
                    ColumnWidth = (int?)c.Attribute("columnWidth") ?? -1,
                    ColumnOrder = (int?)c.Attribute("columnOrder") ?? 0,
                    MultiSelect = (int?)c.Attribute("multiSelect") ?? 0,
                    Width = (int?)c.Attribute("width") ?? 1440,
                    Height = (int?)c.Attribute("height") ?? 300,
                    SourceObject = (string)c.Attribute("sourceObject") ?? "",
                    Parent = parent,
                };
                ctl.Properties = new Properties().Set("LabelName", (string)c.Attribute("label")).Set("Caption", ctl.Caption).Set("ControlSource", ctl.ControlSource);
                ctl.Controls = LoadControls(c, ctl);
                if (ctl.SourceObject.Length > 0) ctl.Form = LoadForm(Element(AcObjectType.acForm, ctl.SourceObject), AcCurrentView.acCurViewFormBrowse);
                controls.Add(ctl);
            }
            // A label names its control as parent, so Access's attached-label lookups work.
            foreach (var label in controls.Where(c => c.Xml.Attribute("for") != null))
                label.Parent = controls.FirstOrDefault(c => c.Name == (string)label.Xml.Attribute("for")) ?? parent;
            return new AccessCollection<FormControl>(controls, c => c.Name);
        }

        public Dao.Database CurrentDb() => new Dao.Database(this, Root);

        /// <summary>acSysCmdRuntime: whether this is the runtime; acSysCmdGetObjectState: 1 when open, else 0.</summary>
        public object SysCmd(AcSysCmdAction Action, object Argument2 = null, object Argument3 = null)
        {
            if (Action == AcSysCmdAction.acSysCmdRuntime) return IsRuntime;
            // Returns only 1 or 0 here. Access returns a bit mask that can also flag changed and
            // new objects.
            return IsOpen((AcObjectType)Convert.ToInt32(Argument2), Convert.ToString(Argument3)) ? 1 : 0;
        }

        /// <summary>Counts the rows of a table or query.</summary>
        public object DCount(string Expr, string Domain, object Criteria = null) => CurrentDb().OpenRecordset(Domain).RecordCount;

        /// <summary>Runs a public procedure of a standard module. Access raises error 2517 for one it can't find.</summary>
        public object Run(string Procedure, params object[] args)
        {
            bool known = VBE.ActiveVBProject != null && VBE.ActiveVBProject.VBComponents.Cast<VBComponent>()
                .Where(c => c.Type == vbext_ComponentType.vbext_ct_StdModule)
                .Any(c => c.CodeModule.ToString().Split('\n').Any(l => System.Text.RegularExpressions.Regex.IsMatch(l, @"^\s*(Public\s+)?(Function|Sub)\s+" + System.Text.RegularExpressions.Regex.Escape(Procedure) + @"\b", System.Text.RegularExpressions.RegexOptions.IgnoreCase)));
            if (!known && !RunAnswers.ContainsKey(Procedure))
                throw new COMException(Name + " cannot find the procedure '" + Procedure + ".'", unchecked((int)0x800A09D5));
            RunCalls.Add(new object[] { Procedure }.Concat(args).ToArray());
            return RunAnswers.TryGetValue(Procedure, out var answer) ? answer(args) : null;
        }

        /// <summary>Imports a form or macro saved as text.</summary>
        public void LoadFromText(AcObjectType ObjectType, string ObjectName, string FileName)
        {
            string text = File.ReadAllText(FileName);
            Root.Elements(Tag(ObjectType)).Where(e => (string)e.Attribute("name") == ObjectName).Remove();
            Root.Add(new XElement(Tag(ObjectType), new XAttribute("name", ObjectName), new XElement("text", text)));
            // The text is stored as is in the XML and is not parsed into a form or macro, as
            // Access would do.
            _db.Save(DatabaseFile);
        }
    }
}

namespace Microsoft.Office.Interop.Access.Dao
{
    public enum DataTypeEnum
    {
        dbBoolean = 1, dbByte = 2, dbInteger = 3, dbLong = 4, dbCurrency = 5, dbSingle = 6, dbDouble = 7, dbDate = 8,
        dbBinary = 9, dbText = 10, dbLongBinary = 11, dbMemo = 12, dbGUID = 15, dbAttachment = 101
    }

    public class Database
    {
        readonly Application _app;
        readonly XElement _root;
        internal Database(Application app, XElement root)
        {
            _app = app;
            _root = root;
        }

        public string Name => _app.CurrentProject.FullName;
        /// <summary>MDE is "T" in a compiled database; AppTitle is set when the XML gives a title.</summary>
        public Properties Properties => new Properties().Set("MDE", (string)_root.Attribute("mde")).Set("AppTitle", (string)_root.Attribute("title"));

        public AccessCollection<QueryDef> QueryDefs => new AccessCollection<QueryDef>(
            _root.Elements("query").Select(q => new QueryDef { Name = (string)q.Attribute("name"), Type = (int?)q.Attribute("type") ?? 0, SQL = (string)q.Attribute("sql") ?? "" }), q => q.Name);

        /// <summary>A table's rows, or a query's source table rows; any other name throws.</summary>
        public Recordset OpenRecordset(object Name, object Type = null, object Options = null, object LockEdit = null)
        {
            string name = Convert.ToString(Name);
            var query = _root.Elements("query").FirstOrDefault(q => string.Equals((string)q.Attribute("name"), name, StringComparison.OrdinalIgnoreCase));
            if (query != null) name = (string)query.Attribute("source");
            return new Recordset(_app.Element(AcObjectType.acTable, name));
        }

        /// <summary>
        /// Does nothing in this stub.
        /// </summary>
        public void Close() { }
    }

    public class QueryDef
    {
        public string Name { get; internal set; }
        public int Type { get; internal set; }
        public string SQL { get; internal set; }
    }

    public class Field
    {
        public string Name { get; internal set; }
        public int Type { get; internal set; }
        public int Attributes { get; internal set; }
        public Properties Properties { get; internal set; }
        public object Value { get; internal set; }
    }

    public class Recordset
    {
        readonly List<XElement> _rows;
        int _position;
        internal Recordset(XElement table)
        {
            _rows = table.Elements("row").ToList();
            Fields = new AccessCollection<Field>(table.Elements("field").Select(f => new Field
            {
                Name = (string)f.Attribute("name"),
                Type = (int?)f.Attribute("type") ?? (int)DataTypeEnum.dbText,
                Attributes = (int?)f.Attribute("attributes") ?? 0,
                Properties = new Properties().Set("Caption", (string)f.Attribute("caption")),
            }), f => f.Name);
        }

        public AccessCollection<Field> Fields { get; }
        /// <summary>
        /// Always the full number of rows here. A DAO dynaset only counts the records reached so
        /// far until MoveLast.
        /// </summary>
        public int RecordCount => _rows.Count;
        public bool EOF => _position >= _rows.Count;
        public void MoveNext() => _position++;
        /// <summary>
        /// Values come back as strings, or null for a missing attribute, whatever the field's type.
        /// DAO returns values typed by the field.
        /// </summary>
        public object this[string field] => (string)_rows[_position].Attribute(field);
        /// <summary>
        /// Does nothing in this stub.
        /// </summary>
        public void Close() { }
    }
}
