// Stand-in for PowerPoint (Microsoft.Office.Interop.PowerPoint): the application, its
// presentations in the stand-in's XML format, and the events the add-ins hook.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Runtime.InteropServices;
using System.Xml.Linq;
using Microsoft.Office.Core;

namespace Microsoft.Office.Interop.PowerPoint
{
    /// <summary>
    /// Presentations keep their slides, shapes, table cells, tags and bullets in the presentation's
    /// XML. Each collection, slide and shape object is rebuilt from that XML whenever it is
    /// reached, so an edit made through one object shows in the others. Most edits mark the
    /// presentation unsaved and refresh the host window.
    /// </summary>
    public delegate void EApplication_PresentationBeforeSaveEventHandler(Presentation Pres, ref bool Cancel);
    public delegate void EApplication_PresentationBeforeCloseEventHandler(Presentation Pres, ref bool Cancel);

    [ProgId("PowerPoint.Application")]
    public class Application : HostApplication
    {
        public Application() : base("PowerPoint") => Presentations = new Presentations(this);

        public Presentations Presentations { get; }
        public Presentation ActivePresentation => (Presentation)ActiveHostDocument;
        public new PptWindow ActiveWindow => ActivePresentation == null ? null : new PptWindow(this);
        internal override System.Windows.Forms.Control CreateView() => new SlideView(this);
        internal override IEnumerable<HostDocument> OpenDocuments => Presentations.Items;
        protected override string[][] SaveAsFilters => new[]
        {
            new[] { "PowerPoint Presentation", "*.pptx" }, new[] { "PowerPoint Macro-Enabled Presentation", "*.pptm" },
            new[] { "PowerPoint 97-2003 Presentation", "*.ppt" }, new[] { "PowerPoint Template", "*.potx" },
            new[] { "PDF", "*.pdf" }, new[] { "XPS Document", "*.xps" },
        };

        public event EApplication_PresentationBeforeSaveEventHandler PresentationBeforeSave;
        public event EApplication_PresentationBeforeCloseEventHandler PresentationBeforeClose;

        internal override bool BeforeSave(HostDocument document, bool saveAsUI)
        {
            bool cancel = false;
            PresentationBeforeSave?.Invoke((Presentation)document, ref cancel);
            return !cancel;
        }

        internal override bool BeforeClose(HostDocument document)
        {
            bool cancel = false;
            PresentationBeforeClose?.Invoke((Presentation)document, ref cancel);
            return !cancel;
        }

        public void Quit() => QuitHost(true);
    }

    public class Presentations : HostDocuments<Presentation>
    {
        internal Presentations(Application app) : base(app) { }

        /// <summary>
        /// ReadOnly and WithWindow are ignored here, while PowerPoint opens a read-only
        /// presentation when asked and can open one without a window.
        /// </summary>
        public Presentation Open(string FileName, MsoTriState ReadOnly = MsoTriState.msoFalse, MsoTriState Untitled = MsoTriState.msoFalse, MsoTriState WithWindow = MsoTriState.msoTrue)
        {
            string file = System.IO.Path.GetFullPath(FileName);
            var content = HostDocument.Read(file);
            return AddDocument(new Presentation((Application)App, Untitled == MsoTriState.msoTrue ? NextName("Presentation") : file, content));
        }

        public Presentation Add(MsoTriState WithWindow = MsoTriState.msoTrue)
            => AddDocument(new Presentation((Application)App, NextName("Presentation"), null) { IsSaved = false });
    }

    public class Presentation : HostDocument
    {
        internal Presentation(Application app, string fullName, System.Xml.Linq.XElement content) : base(app, fullName, content)
        {
            Slides = new Slides(this);
        }

        public Application Application => (Application)HostApp;
        public Slides Slides { get; }
        internal int ActiveSlideIndex { get; set; } = 1;
        /// <summary>The text shape and position the user chose in the host window, if any.</summary>
        internal Shape SelectedTextShape { get; set; }

        public MsoTriState Saved
        {
            get => IsSaved ? MsoTriState.msoTrue : MsoTriState.msoFalse;
            set => IsSaved = value != MsoTriState.msoFalse;
        }

        public void SaveAs(string FileName, object FileFormat = null, MsoTriState EmbedTrueTypeFonts = MsoTriState.msoTriStateMixed) => SaveTo(FileName);

        public void Close() => CloseDocument();

        internal void Changed()
        {
            IsSaved = false;
            Application.Refresh();
        }
    }

    public enum PpSlideLayout { ppLayoutTitle = 1, ppLayoutText = 2, ppLayoutBlank = 12 }
    public enum PpBulletType { ppBulletMixed = -2, ppBulletNone = 0, ppBulletUnnumbered = 1, ppBulletNumbered = 2, ppBulletPicture = 3 }
    public enum PpAutoSize { ppAutoSizeMixed = -2, ppAutoSizeNone = 0, ppAutoSizeShapeToFitText = 1 }

    /// <summary>1-based, as in PowerPoint; each slide is a <c>slide</c> element of the presentation's XML.</summary>
    public class Slides : IEnumerable
    {
        readonly Presentation _presentation;
        internal Slides(Presentation presentation) => _presentation = presentation;
        List<Slide> Items => _presentation.Content.Elements("slide").Select((s, i) => new Slide(_presentation, s, i + 1)).ToList();
        public int Count => Items.Count;
        public Slide this[int Index] => Items[Index - 1];
        public IEnumerator GetEnumerator() => Items.GetEnumerator();

        /// <summary>
        /// Layout is ignored and the new slide starts with no shapes, where PowerPoint adds the
        /// layout's placeholders (a title layout gets title and subtitle shapes).
        /// </summary>
        public Slide Add(int Index, PpSlideLayout Layout)
        {
            var xml = new XElement("slide");
            var before = _presentation.Content.Elements("slide").ElementAtOrDefault(Index - 1);
            if (before != null) before.AddBeforeSelf(xml); else _presentation.Content.Add(xml);
            _presentation.ActiveSlideIndex = Index;
            _presentation.Changed();
            return Items[Index - 1];
        }
    }

    public class Slide
    {
        internal Slide(Presentation presentation, XElement xml, int index)
        {
            Presentation = presentation;
            Xml = xml;
            SlideIndex = index;
        }
        internal Presentation Presentation { get; }
        internal XElement Xml { get; }
        public int SlideIndex { get; }
        public Shapes Shapes => new Shapes(this);
    }

    /// <summary>The shapes of a slide: <c>shape</c> elements with their kind, place, text, table or picture.</summary>
    public class Shapes : IEnumerable
    {
        readonly Slide _slide;
        internal Shapes(Slide slide) => _slide = slide;
        List<Shape> Items => _slide.Xml.Elements("shape").Select(s => new Shape(_slide.Presentation, s)).ToList();
        public int Count => Items.Count;
        public Shape this[int Index] => Items[Index - 1];
        public IEnumerator GetEnumerator() => Items.GetEnumerator();

        Shape Add(string kind, float left, float top, float width, float height, params object[] content)
        {
            var xml = new XElement("shape", new XAttribute("name", kind + " " + (_slide.Xml.Elements("shape").Count() + 1)), new XAttribute("kind", kind),
                new XAttribute("left", left), new XAttribute("top", top), new XAttribute("width", width), new XAttribute("height", height), content);
            _slide.Xml.Add(xml);
            _slide.Presentation.Changed();
            return new Shape(_slide.Presentation, xml);
        }

        /// <summary>
        /// Orientation is ignored in this stub, unlike PowerPoint.
        /// </summary>
        public Shape AddTextbox(MsoTextOrientation Orientation, float Left, float Top, float Width, float Height) => Add("TextBox", Left, Top, Width, Height, new XElement("text", ""));

        /// <summary>Width and height -1 keep the picture's own size.</summary>
        public Shape AddPicture(string FileName, MsoTriState LinkToFile, MsoTriState SaveWithDocument, float Left, float Top, float Width = -1, float Height = -1)
        {
            // LinkToFile and SaveWithDocument are ignored: only the file's path is kept, where
            // PowerPoint links or embeds the picture as asked.
            if (!File.Exists(FileName)) throw new COMException("The specified file wasn't found.");
            if (Width < 0 || Height < 0)
                using (var image = System.Drawing.Image.FromFile(FileName))
                {
                    Width = image.Width;
                    Height = image.Height;
                }
            return Add("Picture", Left, Top, Width, Height, new XAttribute("picture", FileName));
        }

        public Shape AddTable(int NumRows, int NumColumns, float Left = -1, float Top = -1, float Width = -1, float Height = -1)
            => Add("Table", Left, Top, Width, Height, new XAttribute("rows", NumRows), new XAttribute("columns", NumColumns));
    }

    public class Shape
    {
        internal Shape(Presentation presentation, XElement xml)
        {
            Presentation = presentation;
            Xml = xml;
        }
        internal Presentation Presentation { get; }
        internal XElement Xml { get; }

        public string Name
        {
            get => (string)Xml.Attribute("name");
            set { Xml.SetAttributeValue("name", value); Presentation.Changed(); }
        }
        public string AlternativeText
        {
            get => (string)Xml.Attribute("alternativeText") ?? "";
            set { Xml.SetAttributeValue("alternativeText", value); Presentation.Changed(); }
        }
        /// <summary>
        /// Left, Top and Height are read-only in this stub, while PowerPoint lets them be set.
        /// </summary>
        public float Left => (float)Xml.Attribute("left");
        public float Top => (float)Xml.Attribute("top");
        public float Width
        {
            get => (float)Xml.Attribute("width");
            set { Xml.SetAttributeValue("width", value); Presentation.Changed(); }
        }
        public float Height => (float)Xml.Attribute("height");
        public MsoTriState HasTable => (string)Xml.Attribute("kind") == "Table" ? MsoTriState.msoTrue : MsoTriState.msoFalse;
        public MsoTriState HasTextFrame => Xml.Element("text") != null ? MsoTriState.msoTrue : MsoTriState.msoFalse;
        public Table Table => HasTable == MsoTriState.msoTrue ? new Table(this) : throw new COMException("This shape has no table.");
        public TextFrame TextFrame => new TextFrame(this, Xml.Element("text") ?? throw new COMException("This shape has no text frame."));
        public Tags Tags => new Tags(this);
    }

    public class Tags
    {
        readonly Shape _shape;
        internal Tags(Shape shape) => _shape = shape;
        public void Add(string Name, string Value)
        {
            _shape.Xml.Elements("tag").Where(t => string.Equals((string)t.Attribute("name"), Name, StringComparison.OrdinalIgnoreCase)).Remove();
            _shape.Xml.Add(new XElement("tag", new XAttribute("name", Name.ToUpperInvariant()), new XAttribute("value", Value)));
            _shape.Presentation.Changed();
        }
        /// <summary>"" for a tag the shape doesn't have, as in PowerPoint.</summary>
        public string this[string Name] => (string)_shape.Xml.Elements("tag").FirstOrDefault(t => string.Equals((string)t.Attribute("name"), Name, StringComparison.OrdinalIgnoreCase))?.Attribute("value") ?? "";
    }

    public class Table
    {
        readonly Shape _shape;
        internal Table(Shape shape) => _shape = shape;
        public RowsCollection Rows => new RowsCollection(this);
        public ColumnsCollection Columns => new ColumnsCollection((int)_shape.Xml.Attribute("columns"));
        public Cell Cell(int Row, int Column) => new Cell(_shape, Row, Column);
        internal int RowCount => (int)_shape.Xml.Attribute("rows");

        public class RowsCollection
        {
            readonly Table _table;
            internal RowsCollection(Table table) => _table = table;
            public int Count => _table.RowCount;
            public Row this[int Index] => new Row(_table, Index);
        }

        public class ColumnsCollection
        {
            internal ColumnsCollection(int count) => Count = count;
            public int Count { get; }
        }

        public class Row
        {
            readonly Table _table;
            readonly int _row;
            internal Row(Table table, int row)
            {
                _table = table;
                _row = row;
            }
            public CellRow Cells => new CellRow(_table, _row);
        }

        public class CellRow
        {
            readonly Table _table;
            readonly int _row;
            internal CellRow(Table table, int row)
            {
                _table = table;
                _row = row;
            }
            public Cell this[int Index] => _table.Cell(_row, Index);
        }
    }

    /// <summary>A table cell; its text frame is a <c>text</c> element of a <c>cell</c> element of the table's shape.</summary>
    public class Cell
    {
        readonly Shape _table;
        readonly int _row, _column;
        internal Cell(Shape table, int row, int column)
        {
            _table = table;
            _row = row;
            _column = column;
        }

        public Shape Shape
        {
            get
            {
                var cell = _table.Xml.Elements("cell").FirstOrDefault(c => (int)c.Attribute("row") == _row && (int)c.Attribute("column") == _column);
                // A cell outside the table's rows and columns is made here as well, where
                // PowerPoint raises an error.
                if (cell == null) _table.Xml.Add(cell = new XElement("cell", new XAttribute("row", _row), new XAttribute("column", _column), new XElement("text", "")));
                return new Shape(_table.Presentation, cell);
            }
        }
    }

    public class TextFrame
    {
        internal TextFrame(Shape shape, XElement text)
        {
            Shape = shape;
            Text = text;
        }
        internal Shape Shape { get; }
        internal XElement Text { get; }
        public TextRange TextRange => new TextRange(this, 1, Text.Value.Length);
        /// <summary>
        /// WordWrap and AutoSize are not kept in the XML, and each Shape.TextFrame access builds a
        /// new frame, so a value set here is lost, unlike PowerPoint.
        /// </summary>
        public MsoTriState WordWrap { get; set; } = MsoTriState.msoTrue;
        public PpAutoSize AutoSize { get; set; }
    }

    /// <summary>A stretch of a text frame's text, 1-based as in PowerPoint; paragraphs end at "\r" and carry their bullet.</summary>
    public class TextRange : IEnumerable
    {
        readonly TextFrame _frame;
        readonly List<TextRange> _parts;
        internal TextRange(TextFrame frame, int start, int length, List<TextRange> parts = null)
        {
            _frame = frame;
            Start = start;
            Length = length;
            _parts = parts;
        }

        public TextFrame Parent => _frame;
        public int Start { get; }
        public int Length { get; private set; }
        /// <summary>The number of parts a Paragraphs() or Lines() call returned.</summary>
        public int Count => _parts?.Count ?? 1;
        public IEnumerator GetEnumerator() => (_parts ?? new List<TextRange> { this }).GetEnumerator();

        string All
        {
            get => _frame.Text.Value;
            set
            {
                _frame.Text.Value = value;
                _frame.Shape.Presentation.Changed();
            }
        }

        public string Text
        {
            get => All.Substring(Start - 1, Length);
            set
            {
                All = All.Substring(0, Start - 1) + value + All.Substring(Start - 1 + Length);
                Length = value.Length;
            }
        }

        public TextRange InsertAfter(string NewText)
        {
            int at = Start - 1 + Length;
            All = All.Substring(0, at) + NewText.Replace("\r\n", "\r") + All.Substring(at);
            return new TextRange(_frame, at + 1, NewText.Replace("\r\n", "\r").Length);
        }

        List<TextRange> Split(Func<int, bool> isEnd)
        {
            var parts = new List<TextRange>();
            int start = Start;
            for (int i = Start; i < Start + Length; i++)
                if (isEnd(i))
                {
                    parts.Add(new TextRange(_frame, start, i - start + 1));
                    start = i + 1;
                }
            if (start < Start + Length || parts.Count == 0) parts.Add(new TextRange(_frame, start, Start + Length - start));
            return parts;
        }

        /// <summary>The paragraphs (with their "\r"); Paragraphs[n] is the nth, 1-based.</summary>
        public TextRange Paragraphs => new TextRange(_frame, Start, Length, Split(i => All[i - 1] == '\r'));
        public TextRange this[int Index] => (_parts ?? new List<TextRange> { this })[Index - 1];

        /// <summary>Lines are the paragraphs here: the stand-in doesn't wrap text. Lines() gives all, Lines(n) the nth.</summary>
        public TextRange Lines(int Start = -1, int Length = -1)
        {
            var lines = Split(i => All[i - 1] == '\r');
            return Start < 0 ? new TextRange(_frame, this.Start, this.Length, lines) : lines[Math.Min(Math.Max(Start, 1), lines.Count) - 1];
        }

        public ParagraphFormat ParagraphFormat => new ParagraphFormat(this);
        /// <summary>
        /// Each range gets a fresh Font that is never stored, so setting its name or size changes
        /// no text, unlike PowerPoint.
        /// </summary>
        public Font Font { get; } = new Font();

        internal int FirstParagraph => All.Substring(0, Start - 1).Count(c => c == '\r');
        internal int LastParagraph => All.Substring(0, Math.Max(Start - 1, Start - 1 + Length - 1)).Count(c => c == '\r');
        internal XElement Frame => _frame.Text;
        internal Presentation Presentation => _frame.Shape.Presentation;
    }

    public class Font
    {
        public string Name { get; set; } = "Calibri";
        public float Size { get; set; } = 18;
    }

    public class ParagraphFormat
    {
        internal ParagraphFormat(TextRange range) => Bullet = new BulletFormat(range);
        public BulletFormat Bullet { get; }
    }

    /// <summary>The bullets of the paragraphs a range covers, kept per paragraph number on the text element.</summary>
    public class BulletFormat
    {
        readonly TextRange _range;
        internal BulletFormat(TextRange range) => _range = range;

        List<string> Bullets => ((string)_range.Frame.Attribute("bullets") ?? "").Split(new[] { ',' }, StringSplitOptions.None).ToList();

        public PpBulletType Type
        {
            get
            {
                var bullets = Bullets;
                var types = Enumerable.Range(_range.FirstParagraph, _range.LastParagraph - _range.FirstParagraph + 1)
                    .Select(p => p < bullets.Count && int.TryParse(bullets[p], out int t) ? (PpBulletType)t : PpBulletType.ppBulletNone).Distinct().ToList();
                return types.Count == 1 ? types[0] : PpBulletType.ppBulletMixed;
            }
            set
            {
                var bullets = Bullets;
                while (bullets.Count <= _range.LastParagraph) bullets.Add("0");
                for (int p = _range.FirstParagraph; p <= _range.LastParagraph; p++) bullets[p] = ((int)value).ToString();
                _range.Frame.SetAttributeValue("bullets", string.Join(",", bullets));
                _range.Presentation.Changed();
            }
        }
    }

    public class PptWindow
    {
        readonly Application _app;
        internal PptWindow(Application app) => _app = app;
        public int Hwnd => _app.Window.Hwnd;
        public View View => new View(_app);
        public Selection Selection => new Selection(_app);
    }

    public class View
    {
        readonly Application _app;
        internal View(Application app) => _app = app;
        /// <summary>The slide shown; null when the presentation has none.</summary>
        public object Slide
        {
            get
            {
                var p = _app.ActivePresentation;
                return p == null || p.Slides.Count == 0 ? null : p.Slides[Math.Min(p.ActiveSlideIndex, p.Slides.Count)];
            }
        }
    }

    public class Selection
    {
        readonly Application _app;
        internal Selection(Application app) => _app = app;
        /// <summary>The end of the chosen text shape's text; without one PowerPoint raises an error, as here.</summary>
        public TextRange TextRange
        {
            get
            {
                var shape = _app.ActivePresentation?.SelectedTextShape ?? throw new COMException("Nothing appropriate is currently selected.");
                var text = shape.TextFrame.TextRange;
                return new TextRange(shape.TextFrame, text.Start + text.Length, 0);
            }
        }
    }

    /// <summary>The host window's view: the slides to choose from, a new slide, and the chosen slide's shapes (choosing a text shape puts the insertion point at its end).</summary>
    class SlideView : System.Windows.Forms.SplitContainer
    {
        readonly Application _app;
        readonly System.Windows.Forms.ListBox _slides = new System.Windows.Forms.ListBox { Dock = System.Windows.Forms.DockStyle.Fill };
        readonly System.Windows.Forms.ListBox _shapes = new System.Windows.Forms.ListBox { Dock = System.Windows.Forms.DockStyle.Fill };
        bool _refreshing;

        internal SlideView(Application app)
        {
            _app = app;
            var newSlide = new System.Windows.Forms.Button { Text = "New slide", Dock = System.Windows.Forms.DockStyle.Bottom };
            newSlide.Click += (s, e) => { var p = _app.ActivePresentation; p?.Slides.Add(p.Slides.Count + 1, PpSlideLayout.ppLayoutBlank); };
            Panel1.Controls.Add(_slides);
            Panel1.Controls.Add(newSlide);
            Panel2.Controls.Add(_shapes);
            _slides.SelectedIndexChanged += (s, e) =>
            {
                if (_refreshing || _app.ActivePresentation == null || _slides.SelectedIndex < 0) return;
                _app.ActivePresentation.ActiveSlideIndex = _slides.SelectedIndex + 1;
                _app.ActivePresentation.SelectedTextShape = null;
                Refresh();
            };
            _shapes.SelectedIndexChanged += (s, e) =>
            {
                if (_refreshing || !(_app.ActiveWindow.View.Slide is Slide slide) || _shapes.SelectedIndex < 0) return;
                var shape = slide.Shapes[_shapes.SelectedIndex + 1];
                _app.ActivePresentation.SelectedTextShape = shape.HasTextFrame == MsoTriState.msoTrue ? shape : null;
            };
        }

        public override void Refresh()
        {
            _refreshing = true;
            var p = _app.ActivePresentation;
            _slides.Items.Clear();
            _shapes.Items.Clear();
            if (p != null)
            {
                for (int i = 1; i <= p.Slides.Count; i++) _slides.Items.Add("Slide " + i);
                if (_app.ActiveWindow.View.Slide is Slide slide)
                {
                    _slides.SelectedIndex = slide.SlideIndex - 1;
                    foreach (Shape shape in slide.Shapes)
                        _shapes.Items.Add(shape.Name + ": " + (shape.HasTextFrame == MsoTriState.msoTrue ? shape.TextFrame.TextRange.Text.Replace("\r", " | ") : shape.AlternativeText));
                }
            }
            _refreshing = false;
            base.Refresh();
        }
    }
}
