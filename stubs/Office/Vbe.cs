// Stand-in for the VBA editor object model (Microsoft.Vbe.Interop): projects, components and code
// modules working on real module text. VBA itself is not executed here; only Access runs it.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Text.RegularExpressions;

namespace Microsoft.Vbe.Interop
{
    /// <summary>
    /// Imitates the VBA editor object model in memory. Projects hold components, and each component
    /// owns a code module kept as a list of lines. Procedure lookups rescan those lines on every
    /// call, and advised sinks are told when projects are added or removed.
    /// </summary>
    public enum vbext_ComponentType { vbext_ct_StdModule = 1, vbext_ct_ClassModule = 2, vbext_ct_MSForm = 3, vbext_ct_Document = 100 }
    public enum vbext_ProcKind { vbext_pk_Proc = 0, vbext_pk_Let = 1, vbext_pk_Set = 2, vbext_pk_Get = 3 }
    public enum vbext_ProjectProtection { vbext_pp_none = 0, vbext_pp_locked = 1, vbext_pp_nochange = 2 }

    [Guid("0002E116-0000-0000-C000-000000000046")]
    public interface _dispVBProjectsEvents
    {
        void ItemAdded(VBProject VBProject);
        void ItemRemoved(VBProject VBProject);
        void ItemRenamed(VBProject VBProject, string OldName);
        void ItemActivated(VBProject VBProject);
    }

    public class VBE
    {
        CodePane _activeCodePane;
        public VBE() => MainWindow = new Window(this);
        public VBProjects VBProjects { get; } = new VBProjects();
        /// <summary>
        /// In this stub this is always the first project, whereas the VBE returns the project that
        /// is active in the editor.
        /// </summary>
        public VBProject ActiveVBProject => VBProjects.Count > 0 ? VBProjects.Item(1) : null;
        public Window MainWindow { get; }
        /// <summary>The code pane shown last (CodePane.Show sets it).</summary>
        public CodePane ActiveCodePane
        {
            get => _activeCodePane;
            set { _activeCodePane = value; Changed?.Invoke(this, EventArgs.Empty); }
        }
        /// <summary>Raised when the editor window is shown or hidden or another code pane is shown, so a host can show the editor.</summary>
        public event EventHandler Changed;
        internal void OnChanged() => Changed?.Invoke(this, EventArgs.Empty);
    }

    public class Window
    {
        readonly VBE _vbe;
        bool _visible;
        internal Window(VBE vbe) => _vbe = vbe;
        public bool Visible
        {
            get => _visible;
            set { _visible = value; _vbe.OnChanged(); }
        }
        public string Caption { get; set; } = "Microsoft Visual Basic for Applications";
    }

    /// <summary>The projects; advising a sink makes it receive ItemAdded and ItemRemoved.</summary>
    public class VBProjects : IEnumerable, IConnectionPointContainer, IConnectionPoint
    {
        readonly List<VBProject> _items = new List<VBProject>();
        readonly Dictionary<int, _dispVBProjectsEvents> _sinks = new Dictionary<int, _dispVBProjectsEvents>();
        int _nextCookie = 1;

        public int Count => _items.Count;
        public VBProject Item(object index) => index is string s ? _items.First(p => p.Name == s) : _items[Convert.ToInt32(index) - 1];
        public IEnumerator GetEnumerator() => _items.GetEnumerator();

        public void Add(VBProject project)
        {
            _items.Add(project);
            foreach (var sink in _sinks.Values.ToList()) sink.ItemAdded(project);
        }

        public void Remove(VBProject project)
        {
            _items.Remove(project);
            foreach (var sink in _sinks.Values.ToList()) sink.ItemRemoved(project);
        }

        /// <summary>
        /// Throws in this stub, whereas a COM connection-point container returns an enumerator of
        /// its connection points.
        /// </summary>
        public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum) => throw new NotImplementedException();
        public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
        {
            ppCP = riid == typeof(_dispVBProjectsEvents).GUID ? this : null;
            if (ppCP == null) throw new COMException("No such connection point", unchecked((int)0x80040200));
        }
        public void GetConnectionInterface(out Guid pIID) => pIID = typeof(_dispVBProjectsEvents).GUID;
        public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC) => ppCPC = this;
        public void Advise(object pUnkSink, out int pdwCookie)
        {
            pdwCookie = _nextCookie++;
            _sinks[pdwCookie] = (_dispVBProjectsEvents)pUnkSink;
        }
        public void Unadvise(int dwCookie) => _sinks.Remove(dwCookie);
        /// <summary>
        /// Throws in this stub, whereas a COM connection point returns an enumerator of its advised
        /// connections.
        /// </summary>
        public void EnumConnections(out IEnumConnections ppEnum) => throw new NotImplementedException();
    }

    public class VBProject
    {
        public string Name { get; set; }
        /// <summary>
        /// Settable here, whereas in the VBA object model Protection is read-only.
        /// </summary>
        public vbext_ProjectProtection Protection { get; set; }
        public VBComponents VBComponents { get; }
        public References References { get; } = new References();
        public VBE VBE { get; }

        public VBProject(VBE vbe, string name)
        {
            VBE = vbe;
            Name = name;
            VBComponents = new VBComponents(this);
        }
    }

    public class Reference
    {
        public string Name { get; set; }
        public string Guid { get; set; }
        public int Major { get; set; }
        public int Minor { get; set; }
        public string FullPath { get; set; }
    }

    public class References : IEnumerable
    {
        readonly List<Reference> _items = new List<Reference>();
        public int Count => _items.Count;
        public IEnumerator GetEnumerator() => _items.GetEnumerator();

        /// <summary>By 1-based index or name; a missing reference throws, as in VBA.</summary>
        public Reference Item(object index)
        {
            var r = index is string s ? _items.FirstOrDefault(x => string.Equals(x.Name, s, StringComparison.OrdinalIgnoreCase))
                : Convert.ToInt32(index) >= 1 && Convert.ToInt32(index) <= _items.Count ? _items[Convert.ToInt32(index) - 1] : null;
            if (r == null) throw new IndexOutOfRangeException("Subscript out of range");
            return r;
        }

        public Reference AddFromGuid(string Guid, int Major, int Minor)
        {
            // Accepts any GUID and names the reference after it, whereas VBA looks the type
            // library up in the registry, fails if it is not registered and takes Name from the
            // library.
            var r = new Reference { Guid = Guid, Major = Major, Minor = Minor, Name = Guid };
            _items.Add(r);
            return r;
        }

        public Reference AddFromFile(string FileName)
        {
            // Name is the file name without extension here, whereas VBA loads the type library,
            // takes Name from it and fails on a file that is not one.
            var r = new Reference { FullPath = FileName, Name = Path.GetFileNameWithoutExtension(FileName) };
            _items.Add(r);
            return r;
        }

        public void Remove(Reference reference) => _items.Remove(reference);
    }

    public class VBComponents : IEnumerable
    {
        readonly List<VBComponent> _items = new List<VBComponent>();
        public VBProject Parent { get; }
        public VBComponents(VBProject parent) => Parent = parent;

        public int Count => _items.Count;
        public IEnumerator GetEnumerator() => _items.ToList().GetEnumerator();

        /// <summary>By 1-based index or name; a missing component throws, as in VBA.</summary>
        public VBComponent Item(object index)
        {
            var c = index is string s ? _items.FirstOrDefault(x => string.Equals(x.Name, s, StringComparison.OrdinalIgnoreCase))
                : Convert.ToInt32(index) >= 1 && Convert.ToInt32(index) <= _items.Count ? _items[Convert.ToInt32(index) - 1] : null;
            if (c == null) throw new IndexOutOfRangeException("Subscript out of range");
            return c;
        }

        public VBComponent Add(vbext_ComponentType ComponentType)
        {
            // A document type gets a Module name here, whereas VBA raises an error when asked to
            // add a document component.
            string prefix = ComponentType == vbext_ComponentType.vbext_ct_ClassModule ? "Class" : ComponentType == vbext_ComponentType.vbext_ct_MSForm ? "UserForm" : "Module";
            return AddComponent(UniqueName(prefix, 1), ComponentType, "");
        }

        public void Remove(VBComponent VBComponent)
        {
            _items.Remove(VBComponent);
            Removed?.Invoke();
        }
        /// <summary>Set by the host that keeps the project's modules.</summary>
        internal Action Removed;

        /// <summary>Reads a .bas, .cls or .frm file: its VB_Name names the component, its header and attribute lines are dropped.</summary>
        public VBComponent Import(string FileName)
        {
            var lines = File.ReadAllLines(FileName).ToList();
            string ext = Path.GetExtension(FileName).ToLowerInvariant();
            var type = ext == ".cls" ? vbext_ComponentType.vbext_ct_ClassModule : ext == ".frm" ? vbext_ComponentType.vbext_ct_MSForm : vbext_ComponentType.vbext_ct_StdModule;
            string name = Path.GetFileNameWithoutExtension(FileName);
            var nameLine = lines.FirstOrDefault(l => l.StartsWith("Attribute VB_Name", StringComparison.OrdinalIgnoreCase));
            if (nameLine != null) name = nameLine.Split('"')[1];
            if (type != vbext_ComponentType.vbext_ct_StdModule)
            {
                int end = lines.FindIndex(l => l.Trim().Equals("END", StringComparison.OrdinalIgnoreCase));
                if (lines.Count > 0 && lines[0].StartsWith("VERSION", StringComparison.OrdinalIgnoreCase) && end >= 0) lines.RemoveRange(0, end + 1);
            }
            lines.RemoveAll(l => l.StartsWith("Attribute VB_", StringComparison.OrdinalIgnoreCase));
            if (_items.Any(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase))) name = UniqueName(name, 1);
            return AddComponent(name, type, string.Join("\r\n", lines));
        }

        internal VBComponent AddComponent(string name, vbext_ComponentType type, string code)
        {
            var c = new VBComponent(this, name, type);
            if (code.Length > 0) c.CodeModule.AddFromString(code);
            _items.Add(c);
            return c;
        }

        string UniqueName(string prefix, int n)
        {
            while (_items.Any(c => string.Equals(c.Name, prefix + n, StringComparison.OrdinalIgnoreCase))) n++;
            return prefix + n;
        }
    }

    public class VBComponent
    {
        public VBComponents Collection { get; }
        public string Name { get; set; }
        public vbext_ComponentType Type { get; }
        public CodeModule CodeModule { get; }
        public bool Saved { get; set; }

        public VBComponent(VBComponents collection, string name, vbext_ComponentType type)
        {
            Collection = collection;
            Name = name;
            Type = type;
            CodeModule = new CodeModule(this);
        }
    }

    public class CodePane
    {
        public CodeModule CodeModule { get; }
        public CodePane(CodeModule module) => CodeModule = module;
        public int StartLine { get; private set; }
        public int EndLine { get; private set; }

        /// <summary>
        /// Only sets ActiveCodePane here and draws nothing, whereas VBA brings the pane's window to
        /// the front.
        /// </summary>
        public void Show() => CodeModule.Parent.Collection.Parent.VBE.ActiveCodePane = this;

        /// <summary>
        /// Only the start and end lines are kept and both columns are ignored, whereas VBA selects
        /// the exact range and reports the columns back through GetSelection.
        /// </summary>
        public void SetSelection(int StartLine, int StartColumn, int EndLine, int EndColumn)
        {
            this.StartLine = StartLine;
            this.EndLine = EndLine;
        }
    }

    /// <summary>The lines of one module, 1-based as in VBA; procedures are found by scanning their declaration and End lines.</summary>
    public class CodeModule
    {
        static readonly Regex ProcStart = new Regex(@"^\s*(?:(?:Public|Private|Friend)\s+)?(?:Static\s+)?(Sub|Function|Property\s+(Get|Let|Set))\s+(\w+)", RegexOptions.IgnoreCase);
        static readonly Regex ProcEnd = new Regex(@"^\s*End\s+(Sub|Function|Property)\b", RegexOptions.IgnoreCase);
        readonly List<string> _lines = new List<string>();

        public VBComponent Parent { get; }
        public CodePane CodePane { get; }
        public string Name => Parent.Name;

        public CodeModule(VBComponent parent)
        {
            Parent = parent;
            CodePane = new CodePane(this);
        }

        public int CountOfLines => _lines.Count;

        /// <summary>Lines before the first procedure, less the blank and comment lines that belong to it.</summary>
        public int CountOfDeclarationLines
        {
            get
            {
                var first = Procedures().FirstOrDefault();
                int end = first == null ? _lines.Count : first.Body - 1;
                while (end > 0 && IsBlankOrComment(_lines[end - 1])) end--;
                return end;
            }
        }

        public string Lines(int StartLine, int Count) => string.Join("\r\n", _lines.Skip(StartLine - 1).Take(Count));

        public void AddFromString(string String) => InsertLines(CountOfDeclarationLines + 1, String);

        public void InsertLines(int Line, string String)
        {
            var add = String.Replace("\r\n", "\n").Split('\n');
            Parent.Saved = false;
            _lines.InsertRange(Math.Min(Math.Max(Line - 1, 0), _lines.Count), add);
        }

        public void DeleteLines(int StartLine, int Count = 1)
        {
            _lines.RemoveRange(StartLine - 1, Count);
            Parent.Saved = false;
        }

        public void ReplaceLine(int Line, string Code)
        {
            _lines.RemoveAt(Line - 1);
            InsertLines(Line, Code);
        }

        public string ProcOfLine(int Line, out vbext_ProcKind ProcKind)
        {
            foreach (var p in Procedures())
            {
                if (Line >= p.Start && Line <= p.End)
                {
                    ProcKind = p.Kind;
                    return p.Name;
                }
            }
            ProcKind = vbext_ProcKind.vbext_pk_Proc;
            return null;
        }

        public int ProcBodyLine(string ProcName, vbext_ProcKind ProcKind) => Find(ProcName, ProcKind).Body;
        public int ProcStartLine(string ProcName, vbext_ProcKind ProcKind) => Find(ProcName, ProcKind).Start;
        public int ProcCountLines(string ProcName, vbext_ProcKind ProcKind)
        {
            var p = Find(ProcName, ProcKind);
            return p.End - p.Start + 1;
        }

        /// <summary>Adds an empty event procedure and returns its declaration line.</summary>
        public int CreateEventProc(string EventName, string ObjectName)
        {
            // Accepts any event and object name, whereas VBA raises an error when the object has
            // no such event.
            string name = ObjectName + "_" + EventName;
            InsertLines(_lines.Count + 1, "Private Sub " + name + "()\r\n\r\nEnd Sub");
            return Find(name, vbext_ProcKind.vbext_pk_Proc).Body;
        }

        /// <summary>The module text as Access saves it.</summary>
        public override string ToString() => string.Join("\r\n", _lines);

        class Proc { public string Name; public vbext_ProcKind Kind; public int Start, Body, End; }

        Proc Find(string name, vbext_ProcKind kind)
        {
            var p = Procedures().FirstOrDefault(x => string.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase) && (x.Kind == kind || kind == vbext_ProcKind.vbext_pk_Proc));
            if (p == null) throw new COMException("Sub or Function not defined: " + name);
            return p;
        }

        static bool IsBlankOrComment(string line) => line.Trim().Length == 0 || line.TrimStart().StartsWith("'");

        IEnumerable<Proc> Procedures()
        {
            int previousEnd = 0;
            for (int i = 0; i < _lines.Count; i++)
            {
                var m = ProcStart.Match(_lines[i]);
                if (!m.Success || m.Groups[3].Value.Equals("Declare", StringComparison.OrdinalIgnoreCase)) continue;
                var kind = vbext_ProcKind.vbext_pk_Proc;
                switch (m.Groups[2].Value.ToLowerInvariant())
                {
                    case "get": kind = vbext_ProcKind.vbext_pk_Get; break;
                    case "let": kind = vbext_ProcKind.vbext_pk_Let; break;
                    case "set": kind = vbext_ProcKind.vbext_pk_Set; break;
                }
                int start = i;
                if (previousEnd == 0)
                    while (start > 0 && IsBlankOrComment(_lines[start - 1])) start--;
                else
                    start = previousEnd;
                int end = i;
                while (end < _lines.Count && !ProcEnd.IsMatch(_lines[end])) end++;
                end = Math.Min(end, _lines.Count - 1);
                yield return new Proc { Name = m.Groups[3].Value, Kind = kind, Start = start + 1, Body = i + 1, End = end + 1 };
                previousEnd = end + 1;
                i = end;
            }
        }
    }
}
