// Stand-in for Word (Microsoft.Office.Interop.Word): the application, its documents in the
// stand-in's XML format, and the events the add-ins hook.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml.Linq;
using Microsoft.Office.Core;

namespace Microsoft.Office.Interop.Word
{
    public delegate void ApplicationEvents4_DocumentBeforeSaveEventHandler(Document Doc, ref bool SaveAsUI, ref bool Cancel);
    public delegate void ApplicationEvents4_DocumentBeforeCloseEventHandler(Document Doc, ref bool Cancel);

    [ProgId("Word.Application")]
    public class Application : HostApplication
    {
        public Application() : base("Word") => Documents = new Documents(this);

        public Documents Documents { get; }
        /// <summary>
        /// No document open gives null here; in Word, ActiveDocument then throws a COMException.
        /// </summary>
        public Document ActiveDocument => (Document)ActiveHostDocument;
        /// <summary>The insertion point or selection of the active document (the end of its text at first).</summary>
        public Selection Selection => ActiveDocument == null ? null : new Selection(ActiveDocument);
        /// <summary>WdAlertLevel: -1 all, 0 none; kept only, the stand-in shows no alerts.</summary>
        public int DisplayAlerts { get; set; } = -1;
        internal override System.Windows.Forms.Control CreateView() => new TextView(this);
        internal override IEnumerable<HostDocument> OpenDocuments => Documents.Items;
        protected override string[][] SaveAsFilters => new[]
        {
            new[] { "Word Document", "*.docx" }, new[] { "Word Macro-Enabled Document", "*.docm" },
            new[] { "Word 97-2003 Document", "*.doc" }, new[] { "Word Template", "*.dotx" },
            new[] { "PDF", "*.pdf" }, new[] { "XPS Document", "*.xps" }, new[] { "Rich Text Format", "*.rtf" },
            new[] { "Plain Text", "*.txt" },
        };

        public event ApplicationEvents4_DocumentBeforeSaveEventHandler DocumentBeforeSave;
        public event ApplicationEvents4_DocumentBeforeCloseEventHandler DocumentBeforeClose;

        internal override bool BeforeSave(HostDocument document, bool saveAsUI)
        {
            bool cancel = false;
            DocumentBeforeSave?.Invoke((Document)document, ref saveAsUI, ref cancel);
            return !cancel;
        }

        internal override bool BeforeClose(HostDocument document)
        {
            bool cancel = false;
            DocumentBeforeClose?.Invoke((Document)document, ref cancel);
            return !cancel;
        }

        /// <summary>
        /// All three arguments are ignored. In Word, SaveChanges decides whether changed documents
        /// are saved, the user is prompted, or the changes are dropped.
        /// </summary>
        public void Quit(object SaveChanges = null, object OriginalFormat = null, object RouteDocument = null) => QuitHost(true);
    }

    public class Documents : HostDocuments<Document>
    {
        internal Documents(Application app) : base(app) { }
        /// <summary>
        /// A name or full name that matches no document throws InvalidOperationException from
        /// First. Word throws a COMException instead.
        /// </summary>
        public Document Item(object Index) => Index is string s ? Items.First(d => d.FullName == s || d.Name == s) : Items.ElementAt(Convert.ToInt32(Index) - 1);

        /// <summary>
        /// Only FileName is used. ReadOnly, passwords, Format, Visible and the other arguments are
        /// ignored, while Word honours them.
        /// </summary>
        public Document Open(object FileName, object ConfirmConversions = null, object ReadOnly = null, object AddToRecentFiles = null,
            object PasswordDocument = null, object PasswordTemplate = null, object Revert = null, object WritePasswordDocument = null,
            object WritePasswordTemplate = null, object Format = null, object Encoding = null, object Visible = null,
            object OpenAndRepair = null, object DocumentDirection = null, object NoEncodingDialog = null, object XMLTransform = null)
        {
            string file = System.IO.Path.GetFullPath(Convert.ToString(FileName));
            return AddDocument(new Document((Application)App, file, HostDocument.Read(file)));
        }

        /// <summary>A new document, with the content of the template when one is given.</summary>
        public Document Add(object Template = null, object NewTemplate = null, object DocumentType = null, object Visible = null)
        {
            string template = Template as string;
            // NewTemplate, DocumentType and Visible are ignored. In Word, a true NewTemplate opens
            // the new document as a template.
            return AddDocument(new Document((Application)App, NextName("Document"), template == null ? null : HostDocument.Read(template)) { IsSaved = false });
        }
    }

    public class Document : HostDocument
    {
        internal Document(Application app, string fullName, System.Xml.Linq.XElement content) : base(app, fullName, content)
        {
            if (Content.Element("text") == null) Content.Add(new XElement("text", ""));
            Bookmarks = new Bookmarks(this);
            SelectionStart = SelectionEnd = Text.Length;
        }

        public Application Application => (Application)HostApp;
        public Bookmarks Bookmarks { get; }
        public Tables Tables => new Tables(this, 0, Text.Length);
        internal int SelectionStart { get; set; }
        internal int SelectionEnd { get; set; }

        /// <summary>The document's text; bookmarks and tables are positions in it.</summary>
        internal string Text
        {
            get => Content.Element("text").Value;
            set => Content.Element("text").Value = value;
        }

        public Range Range(object Start = null, object End = null) => new Range(this, Convert.ToInt32(Start ?? 0), Convert.ToInt32(End ?? Text.Length));

        /// <summary>Replaces the text between start and end, moving the positions after it.</summary>
        internal void Replace(int start, int end, string text)
        {
            Text = Text.Substring(0, start) + text + Text.Substring(end);
            int shift = text.Length - (end - start);
            // Text replacing a stretch stays inside what covered it; text inserted at a point goes
            // after what ends there and before what starts there.
            foreach (var element in Content.Elements().Where(e => e.Attribute("start") != null))
            {
                int s = (int)element.Attribute("start"), e = (int)element.Attribute("end");
                bool insertion = start == end;
                if (insertion ? s >= end : s >= end && !(s == start && e == end)) element.SetAttributeValue("start", s + shift);
                if (insertion ? e > end || e == s : e >= end) element.SetAttributeValue("end", e + shift);
            }
            if (SelectionStart >= end) SelectionStart += shift;
            if (SelectionEnd >= end) SelectionEnd += shift;
            IsSaved = false;
            Application.Refresh();
        }

        public bool Saved
        {
            get => IsSaved;
            set => IsSaved = value;
        }

        public void SaveAs(object FileName = null, object FileFormat = null, object LockComments = null, object Password = null,
            object AddToRecentFiles = null, object WritePassword = null, object ReadOnlyRecommended = null, object EmbedTrueTypeFonts = null,
            object SaveNativePictureFormat = null, object SaveFormsData = null, object SaveAsAOCELetter = null, object Encoding = null,
            object InsertLineBreaks = null, object AllowSubstitutions = null, object LineEnding = null, object AddBiDiMarks = null)
            => SaveTo(Convert.ToString(FileName ?? FullName));

        public void Close(object SaveChanges = null, object OriginalFormat = null, object RouteDocument = null)
        {
            // Only -1 (wdSaveChanges) writes the file. Other values, and a missing argument, close
            // without saving or asking. Word prompts when SaveChanges is missing or -2 and the
            // document has changes.
            if (Convert.ToInt32(SaveChanges ?? 0) == -1) Write(FullName);
            CloseDocument();
        }
    }

    /// <summary>A stretch of the document's text.</summary>
    public class Range
    {
        internal Range(Document document, int start, int end)
        {
            Document = document;
            Start = start;
            End = end;
        }

        public Document Document { get; }
        public int Start { get; }
        public int End { get; private set; }

        public string Text
        {
            get => Document.Text.Substring(Start, End - Start);
            set
            {
                Document.Replace(Start, End, value);
                End = Start + value.Length;
            }
        }

        public void InsertAfter(string Text)
        {
            Document.Replace(End, End, Text);
            End += Text.Length;
        }

        public Tables Tables => new Tables(Document, Start, End);
        public ListFormat ListFormat => new ListFormat(this);
        public Bookmarks Bookmarks => Document.Bookmarks;

        public void Select()
        {
            Document.SelectionStart = Start;
            Document.SelectionEnd = End;
        }
    }

    /// <summary>Bullets of the paragraphs of a range, kept as a <c>list</c> element.</summary>
    public class ListFormat
    {
        readonly Range _range;
        internal ListFormat(Range range) => _range = range;
        public bool IsBulleted => _range.Document.Content.Elements("list").Any(l => (int)l.Attribute("start") <= _range.Start && (int)l.Attribute("end") >= _range.End);
        /// <summary>
        /// A new list element is always added here. In Word, calling this on paragraphs that
        /// already have bullets removes the bullets.
        /// </summary>
        public void ApplyBulletDefault() => _range.Document.Content.Add(new XElement("list", new XAttribute("start", _range.Start), new XAttribute("end", _range.End)));
    }

    public class Selection
    {
        readonly Document _document;
        internal Selection(Document document) => _document = document;
        public int Start => _document.SelectionStart;
        public int End => _document.SelectionEnd;
        public Range Range => new Range(_document, Start, End);
        public void SetRange(int Start, int End)
        {
            _document.SelectionStart = Start;
            _document.SelectionEnd = End;
        }
    }

    public class Bookmark
    {
        readonly Document _document;
        internal readonly XElement Xml;
        internal Bookmark(Document document, XElement xml)
        {
            _document = document;
            Xml = xml;
        }
        public string Name => (string)Xml.Attribute("name");
        public Range Range => new Range(_document, (int)Xml.Attribute("start"), (int)Xml.Attribute("end"));
        public void Delete() => Xml.Remove();
    }

    /// <summary>The document's bookmarks: <c>bookmark</c> elements with a name and a start and end in the text.</summary>
    public class Bookmarks : IEnumerable
    {
        readonly Document _document;
        internal Bookmarks(Document document) => _document = document;
        IEnumerable<Bookmark> Items => _document.Content.Elements("bookmark").Select(b => new Bookmark(_document, b)).ToList();

        public int Count => Items.Count();
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
        public bool Exists(string Name) => Items.Any(b => string.Equals(b.Name, Name, StringComparison.OrdinalIgnoreCase));

        /// <summary>By name or 1-based index; a missing bookmark throws, as in Word.</summary>
        public Bookmark this[object Index] => Index is string s
            ? Items.FirstOrDefault(b => string.Equals(b.Name, s, StringComparison.OrdinalIgnoreCase)) ?? throw new COMException("The requested member of the collection does not exist.")
            : Items.ElementAt(Convert.ToInt32(Index) - 1);

        /// <summary>Bookmarks the range; an existing bookmark of that name moves there.</summary>
        public Bookmark Add(string Name, object Range = null)
        {
            var range = Range as Range ?? new Range(_document, _document.SelectionStart, _document.SelectionEnd);
            _document.Content.Elements("bookmark").Where(b => string.Equals((string)b.Attribute("name"), Name, StringComparison.OrdinalIgnoreCase)).Remove();
            var xml = new XElement("bookmark", new XAttribute("name", Name), new XAttribute("start", range.Start), new XAttribute("end", range.End));
            _document.Content.Add(xml);
            _document.Saved = false;
            _document.Application.Refresh();
            return new Bookmark(_document, xml);
        }
    }

    /// <summary>Tables are <c>table</c> elements over a stretch of the text; their cells hold their own text.</summary>
    public class Tables : IEnumerable
    {
        readonly Document _document;
        readonly int _start, _end;
        internal Tables(Document document, int start, int end)
        {
            _document = document;
            _start = start;
            _end = end;
        }
        IEnumerable<Table> Items => _document.Content.Elements("table")
            .Where(t => (int)t.Attribute("start") >= _start && (int)t.Attribute("start") <= _end).Select(t => new Table(_document, t)).ToList();
        public int Count => Items.Count();
        public Table this[int Index] => Items.ElementAt(Index - 1);
        public IEnumerator GetEnumerator() => Items.GetEnumerator();

        /// <summary>A table at the range, which takes a line of its own in the text.</summary>
        public Table Add(Range Range, int NumRows, int NumColumns, object DefaultTableBehavior = null, object AutoFitBehavior = null)
        {
            // DefaultTableBehavior and AutoFitBehavior are ignored. The cells' text is never added
            // to the document's text, unlike in Word.
            Range.Text = "\r";
            var xml = new XElement("table", new XAttribute("start", Range.Start), new XAttribute("end", Range.End), new XAttribute("rows", NumRows), new XAttribute("columns", NumColumns));
            _document.Content.Add(xml);
            return new Table(_document, xml);
        }
    }

    public class Table
    {
        readonly Document _document;
        readonly XElement _xml;
        internal Table(Document document, XElement xml)
        {
            _document = document;
            _xml = xml;
        }
        public Range Range => new Range(_document, (int)_xml.Attribute("start"), (int)_xml.Attribute("end"));
        public int RowCount => (int)_xml.Attribute("rows");
        public int ColumnCount => (int)_xml.Attribute("columns");
        public Cell Cell(int Row, int Column) => new Cell(_document, _xml, Row, Column);
    }

    public class Cell
    {
        readonly Document _document;
        readonly XElement _table;
        readonly int _row, _column;
        internal Cell(Document document, XElement table, int row, int column)
        {
            _document = document;
            _table = table;
            _row = row;
            _column = column;
        }

        public CellRange Range => new CellRange(this);

        internal string Text
        {
            get => (string)_table.Elements("cell").FirstOrDefault(c => (int)c.Attribute("row") == _row && (int)c.Attribute("column") == _column) ?? "";
            set
            {
                _table.Elements("cell").Where(c => (int)c.Attribute("row") == _row && (int)c.Attribute("column") == _column).Remove();
                _table.Add(new XElement("cell", new XAttribute("row", _row), new XAttribute("column", _column), value));
                _document.Saved = false;
                _document.Application.Refresh();
            }
        }
    }

    public class CellRange
    {
        readonly Cell _cell;
        internal CellRange(Cell cell) => _cell = cell;
        public string Text
        {
            get => _cell.Text;
            set => _cell.Text = value;
        }
    }

    /// <summary>The host window's view of the active document: its text, where a click sets the insertion point.</summary>
    class TextView : System.Windows.Forms.TextBox
    {
        readonly Application _app;
        internal TextView(Application app)
        {
            _app = app;
            Multiline = true;
            ReadOnly = true;
            ScrollBars = System.Windows.Forms.ScrollBars.Both;
            MouseUp += (s, e) => SetSelection();
            KeyUp += (s, e) => SetSelection();
        }

        /// <summary>The view shows each paragraph mark as a line break, one character more than the document.</summary>
        void SetSelection()
        {
            int DocumentPosition(int position) => position - Text.Substring(0, Math.Min(position, Text.Length)).Count(c => c == '\n');
            _app.Selection?.SetRange(DocumentPosition(SelectionStart), DocumentPosition(SelectionStart + SelectionLength));
        }

        public override void Refresh()
        {
            var document = _app.ActiveDocument;
            Text = document == null ? "" : document.Text.Replace("\r", "\r\n");
            base.Refresh();
        }
    }
}
