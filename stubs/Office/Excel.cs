// Stand-in for Excel (Microsoft.Office.Interop.Excel): the application, its workbooks in the
// stand-in's XML format, and the events the add-ins hook. Borders, Name and Names come from 003's
// Extensibility/IDTExtensibility2.cs.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml.Linq;
using Microsoft.Office.Core;

namespace Microsoft.Office.Interop.Excel
{
    [ProgId("Excel.Application")]
    public class Application : HostApplication
    {
        public Application() : base("Excel") => Workbooks = new Workbooks(this);

        public Workbooks Workbooks { get; }
        public Workbook ActiveWorkbook => (Workbook)ActiveHostDocument;
        public int WindowState { get; set; }
        public bool Interactive { get; set; } = true;
        public RecentFiles RecentFiles { get; } = new RecentFiles();
        /// <summary>The active sheet of the active workbook.</summary>
        public object ActiveSheet => ActiveWorkbook?.ActiveSheet;
        /// <summary>The cell chosen in the host window (A1 at first).</summary>
        public Range ActiveCell => ActiveWorkbook == null ? null : ActiveWorkbook.ActiveSheet.Cells[ActiveWorkbook.ActiveRow, ActiveWorkbook.ActiveColumn];
        public new ExcelWindow ActiveWindow => new ExcelWindow(this);
        internal override System.Windows.Forms.Control CreateView() => new SheetView(this);

        /// <summary>The cells both ranges cover, or null when they do not meet.</summary>
        public Range Intersect(Range Arg1, Range Arg2, object Arg3 = null, object Arg4 = null, object Arg5 = null, object Arg6 = null,
            object Arg7 = null, object Arg8 = null, object Arg9 = null, object Arg10 = null, object Arg11 = null, object Arg12 = null,
            object Arg13 = null, object Arg14 = null, object Arg15 = null, object Arg16 = null, object Arg17 = null, object Arg18 = null,
            object Arg19 = null, object Arg20 = null, object Arg21 = null, object Arg22 = null, object Arg23 = null, object Arg24 = null,
            object Arg25 = null, object Arg26 = null, object Arg27 = null, object Arg28 = null, object Arg29 = null, object Arg30 = null)
        {
            // Only Arg1 and Arg2 are intersected here; Arg3 to Arg30 are ignored, unlike Excel,
            // which intersects every range passed.
            if (Arg1 == null || Arg2 == null || Arg1.Worksheet != Arg2.Worksheet) return null;
            int top = Math.Max(Arg1.Row, Arg2.Row), left = Math.Max(Arg1.Column, Arg2.Column);
            int bottom = Math.Min(Arg1.Row + Arg1.RowCount, Arg2.Row + Arg2.RowCount), right = Math.Min(Arg1.Column + Arg1.ColumnCount, Arg2.Column + Arg2.ColumnCount);
            return top < bottom && left < right ? new Range(Arg1.Worksheet, top, left, bottom - top, right - left) : null;
        }
        internal override IEnumerable<HostDocument> OpenDocuments => Workbooks.Items;
        protected override string[][] SaveAsFilters => new[]
        {
            new[] { "Excel Workbook", "*.xlsx" }, new[] { "Excel Macro-Enabled Workbook", "*.xlsm" },
            new[] { "Excel 97-2003 Workbook", "*.xls" }, new[] { "Excel Template", "*.xltx" },
            new[] { "CSV (Comma delimited)", "*.csv" }, new[] { "PDF", "*.pdf" }, new[] { "XPS Document", "*.xps" },
        };

        public event AppEvents_WorkbookBeforeSaveEventHandler WorkbookBeforeSave;
        public event AppEvents_WorkbookBeforeCloseEventHandler WorkbookBeforeClose;

        internal override bool BeforeSave(HostDocument document, bool saveAsUI)
        {
            bool cancel = false;
            WorkbookBeforeSave?.Invoke((Workbook)document, saveAsUI, ref cancel);
            return !cancel;
        }

        internal override bool BeforeClose(HostDocument document)
        {
            bool cancel = false;
            WorkbookBeforeClose?.Invoke((Workbook)document, ref cancel);
            return !cancel;
        }

        public void Quit() => QuitHost(true);
    }

    public class Workbooks : HostDocuments<Workbook>
    {
        internal Workbooks(Application app) : base(app) { }

        public Workbook Open(object Filename, object UpdateLinks = null, object ReadOnly = null, object Format = null, object Password = null,
            object WriteResPassword = null, object IgnoreReadOnlyRecommended = null, object Origin = null, object Delimiter = null,
            object Editable = null, object Notify = null, object Converter = null, object AddToMru = null, object Local = null,
            object CorruptLoad = null)
        {
            // Only Filename is used; ReadOnly, Password, Format and the other options are ignored
            // here, unlike Excel, which applies them.
            string file = System.IO.Path.GetFullPath(Convert.ToString(Filename));
            return AddDocument(new Workbook((Application)App, file, HostDocument.Read(file)));
        }

        /// <summary>A new workbook, with the content of the template when one is given.</summary>
        public Workbook Add(object Template = null)
        {
            // A Template that is not a string, such as an XlWBATemplate constant, gives a blank
            // one-sheet workbook here, unlike Excel, which builds a workbook of that type.
            string template = Template as string;
            return AddDocument(new Workbook((Application)App, NextName("Book"), template == null ? null : HostDocument.Read(template)) { IsSaved = false });
        }
    }

    public class Workbook : HostDocument
    {
        internal Workbook(Application app, string fullName, System.Xml.Linq.XElement content) : base(app, fullName, content)
        {
            if (Content.Element("sheet") == null) Content.Add(new XElement("sheet", new XAttribute("name", "Sheet1")));
            Names = new WorkbookNames(this);
        }

        public Application Application => (Application)HostApp;
        public Names Names { get; }
        /// <summary>
        /// Always the first sheet element of the workbook, unlike Excel, which returns whichever
        /// sheet is active.
        /// </summary>
        public Worksheet ActiveSheet => new Worksheet(this, Content.Element("sheet"));
        internal int ActiveRow { get; set; } = 1;
        internal int ActiveColumn { get; set; } = 1;

        public bool Saved
        {
            get => IsSaved;
            set => IsSaved = value;
        }

        public void Activate() => Application.Refresh();

        /// <summary>
        /// FileFormat and every other option but Filename are ignored here, unlike Excel, which
        /// saves in the format asked for.
        /// </summary>
        public void SaveAs(object Filename = null, object FileFormat = null, object Password = null, object WriteResPassword = null,
            object ReadOnlyRecommended = null, object CreateBackup = null, object AccessMode = null, object ConflictResolution = null,
            object AddToMru = null, object TextCodepage = null, object TextVisualLayout = null, object Local = null)
            => SaveTo(Convert.ToString(Filename ?? FullName));

        public void Close(object SaveChanges = null, object Filename = null, object RouteWorkbook = null)
        {
            if (SaveChanges is bool save && save) Write(Convert.ToString(Filename ?? FullName));
            CloseDocument();
        }

        internal void Changed()
        {
            IsSaved = false;
            Application.Refresh();
        }
    }

    public class ExcelWindow
    {
        readonly Application _app;
        internal ExcelWindow(Application app) => _app = app;
        public int Hwnd => _app.Window.Hwnd;

        /// <summary>The cell under a screen point of the host window's grid, or null outside it.</summary>
        public object RangeFromPoint(int x, int y) => ((SheetView)_app.Window.View).CellAt(x, y) is System.Drawing.Point cell && _app.ActiveWorkbook != null
            ? _app.ActiveWorkbook.ActiveSheet.Cells[cell.Y, cell.X] : null;
    }

    /// <summary>The host window's grid of the active sheet: values (or formulas) and the active cell.</summary>
    class SheetView : System.Windows.Forms.DataGridView
    {
        readonly Application _app;
        internal SheetView(Application app)
        {
            _app = app;
            AllowUserToAddRows = false;
            ReadOnly = true;
            RowCount = 0;
            for (int c = 1; c <= 12; c++) Columns.Add("C" + c, ((char)('A' + c - 1)).ToString());
            Rows.Add(30);
            for (int r = 0; r < 30; r++) Rows[r].HeaderCell.Value = (r + 1).ToString();
            CellClick += (s, e) =>
            {
                if (e.RowIndex >= 0 && e.ColumnIndex >= 0) _app.ActiveWorkbook?.ActiveSheet.Cells[e.RowIndex + 1, e.ColumnIndex + 1].Select();
            };
        }

        /// <summary>The (column, row) of the cell under a screen point, or null.</summary>
        internal System.Drawing.Point? CellAt(int x, int y)
        {
            var hit = HitTest(PointToClient(new System.Drawing.Point(x, y)).X, PointToClient(new System.Drawing.Point(x, y)).Y);
            return hit.RowIndex >= 0 && hit.ColumnIndex >= 0 ? new System.Drawing.Point(hit.ColumnIndex + 1, hit.RowIndex + 1) : (System.Drawing.Point?)null;
        }

        public override void Refresh()
        {
            var book = _app.ActiveWorkbook;
            for (int r = 0; r < RowCount; r++)
                for (int c = 0; c < ColumnCount; c++)
                    this[c, r].Value = book == null ? null : book.ActiveSheet.Cells[r + 1, c + 1].Formula;
            if (book != null && book.ActiveRow <= RowCount && book.ActiveColumn <= ColumnCount) CurrentCell = this[book.ActiveColumn - 1, book.ActiveRow - 1];
            base.Refresh();
        }
    }

    public class RecentFile
    {
        readonly RecentFiles _list;
        internal RecentFile(RecentFiles list, string path)
        {
            _list = list;
            Path = path;
        }
        public string Path { get; }
        public void Delete() => _list.Items.Remove(this);
    }

    public class RecentFiles : IEnumerable
    {
        internal List<RecentFile> Items { get; } = new List<RecentFile>();
        public int Count => Items.Count;
        public RecentFile Add(string Name)
        {
            var file = new RecentFile(this, Name);
            Items.Insert(0, file);
            return file;
        }
        public IEnumerator GetEnumerator() => Items.ToList().GetEnumerator();
    }

    /// <summary>A sheet of the workbook's XML: its cells are <c>cell</c> elements with row, column, value and formula.</summary>
    public class Worksheet
    {
        internal Worksheet(Workbook workbook, XElement xml)
        {
            Workbook = workbook;
            Xml = xml;
        }
        internal Workbook Workbook { get; }
        internal XElement Xml { get; }
        public string Name => (string)Xml.Attribute("name");
        public object Parent => Workbook;
        public CellIndexer Cells => new CellIndexer(this, 1, 1);
        public override bool Equals(object obj) => obj is Worksheet w && w.Xml == Xml;
        public override int GetHashCode() => Xml.GetHashCode();
        public static bool operator ==(Worksheet a, Worksheet b) => Equals(a, b);
        public static bool operator !=(Worksheet a, Worksheet b) => !Equals(a, b);

        internal XElement Cell(int row, int column, bool create)
        {
            var cell = Xml.Elements("cell").FirstOrDefault(c => (int)c.Attribute("row") == row && (int)c.Attribute("column") == column);
            if (cell == null && create) Xml.Add(cell = new XElement("cell", new XAttribute("row", row), new XAttribute("column", column)));
            return cell;
        }
    }

    /// <summary>Cells[row, column] (and Resize[rows, columns]) relative to a range's first cell.</summary>
    public class CellIndexer
    {
        readonly Worksheet _sheet;
        readonly int _row, _column;
        readonly bool _resize;
        internal CellIndexer(Worksheet sheet, int row, int column, bool resize = false)
        {
            _sheet = sheet;
            _row = row;
            _column = column;
            _resize = resize;
        }
        public Range this[object RowIndex, object ColumnIndex] => _resize
            ? new Range(_sheet, _row, _column, Convert.ToInt32(RowIndex), Convert.ToInt32(ColumnIndex))
            : new Range(_sheet, _row + Convert.ToInt32(RowIndex) - 1, _column + Convert.ToInt32(ColumnIndex) - 1, 1, 1);
    }

    public enum XlLineStyle { xlContinuous = 1, xlLineStyleNone = -4142 }
    public enum XlBorderWeight { xlHairline = 1, xlThin = 2, xlMedium = -4138, xlThick = 4 }
    public enum XlColorIndex { xlColorIndexAutomatic = -4105, xlColorIndexNone = -4142 }

    /// <summary>A rectangle of cells of one sheet.</summary>
    public class Range : IEnumerable
    {
        internal Range(Worksheet sheet, int row, int column, int rows, int columns)
        {
            Worksheet = sheet;
            Row = row;
            Column = column;
            RowCount = rows;
            ColumnCount = columns;
        }

        public Worksheet Worksheet { get; }
        public int Row { get; }
        public int Column { get; }
        internal int RowCount { get; }
        internal int ColumnCount { get; }
        public Application Application => Worksheet.Workbook.Application;
        public CellIndexer Cells => new CellIndexer(Worksheet, Row, Column);
        public CellIndexer Resize => new CellIndexer(Worksheet, Row, Column, true);
        public Borders Borders => new RangeBorders(this);
        /// <summary>Absolute, as Excel gives it: $B$4 or $B$4:$C$4.</summary>
        public string Address => "$" + ColumnLetters(Column) + "$" + Row + (RowCount * ColumnCount > 1 ? ":$" + ColumnLetters(Column + ColumnCount - 1) + "$" + (Row + RowCount - 1) : "");
        public override string ToString() => Worksheet.Name + "!" + Address;

        static string ColumnLetters(int column) => column <= 26 ? ((char)('A' + column - 1)).ToString() : ColumnLetters((column - 1) / 26) + (char)('A' + (column - 1) % 26);

        public object Value2
        {
            // Gives the stored text or null, never a number, unlike Excel, which returns a double
            // for a numeric cell.
            get => (string)Worksheet.Cell(Row, Column, false)?.Attribute("value");
            set { SetCell("value", Convert.ToString(value)); }
        }

        public object Formula
        {
            // A cell with neither formula nor value gives null here, unlike Excel, which gives an
            // empty string.
            get => (string)Worksheet.Cell(Row, Column, false)?.Attribute("formula") ?? Value2;
            set { SetCell("formula", Convert.ToString(value)); }
        }

        void SetCell(string attribute, string value)
        {
            Worksheet.Cell(Row, Column, true).SetAttributeValue(attribute, value);
            Worksheet.Workbook.Changed();
        }

        /// <summary>Makes the range's first cell the active cell.</summary>
        public object Select()
        {
            Worksheet.Workbook.ActiveRow = Row;
            Worksheet.Workbook.ActiveColumn = Column;
            Worksheet.Workbook.Changed();
            return true;
        }

        public object BorderAround(object LineStyle = null, XlBorderWeight Weight = XlBorderWeight.xlThin, XlColorIndex ColorIndex = XlColorIndex.xlColorIndexAutomatic, object Color = null)
        {
            Borders.LineStyle = LineStyle;
            return true;
        }

        public IEnumerator GetEnumerator()
        {
            for (int r = 0; r < RowCount; r++)
                for (int c = 0; c < ColumnCount; c++)
                    yield return new Range(Worksheet, Row + r, Column + c, 1, 1);
        }

        internal XElement Rectangle(string tag) => new XElement(tag, new XAttribute("sheet", Worksheet.Name), new XAttribute("row", Row), new XAttribute("column", Column), new XAttribute("rows", RowCount), new XAttribute("columns", ColumnCount));
    }

    /// <summary>The borders of a range, kept as a <c>border</c> element of the sheet.</summary>
    class RangeBorders : Borders
    {
        readonly Range _range;
        internal RangeBorders(Range range) => _range = range;

        public object LineStyle
        {
            get => (string)Border(false)?.Attribute("lineStyle");
            set
            {
                Border(true).SetAttributeValue("lineStyle", Convert.ToInt32(value));
                _range.Worksheet.Workbook.Changed();
            }
        }

        XElement Border(bool create)
        {
            var key = _range.Rectangle("border");
            var border = _range.Worksheet.Xml.Elements("border").FirstOrDefault(b => XNode.DeepEquals(new XElement(b.Name, b.Attributes().Where(a => a.Name != "lineStyle")), key));
            if (border == null && create) _range.Worksheet.Xml.Add(border = key);
            return border;
        }

        public IEnumerator GetEnumerator() { yield return this; }
    }

    /// <summary>A workbook name: a <c>name</c> element of the workbook's XML pointing at a rectangle of a sheet.</summary>
    class WorkbookName : Name
    {
        readonly Workbook _workbook;
        internal readonly XElement Xml;
        internal WorkbookName(Workbook workbook, XElement xml)
        {
            _workbook = workbook;
            Xml = xml;
        }

        public string _Default => "=" + RefersToRange;
        public string Name
        {
            get => (string)Xml.Attribute("name");
            set => Xml.SetAttributeValue("name", value);
        }

        public Range RefersToRange
        {
            get
            {
                var sheet = _workbook.Content.Elements("sheet").First(s => (string)s.Attribute("name") == (string)Xml.Attribute("sheet"));
                return new Range(new Worksheet(_workbook, sheet), (int)Xml.Attribute("row"), (int)Xml.Attribute("column"), (int)Xml.Attribute("rows"), (int)Xml.Attribute("columns"));
            }
        }
    }

    class WorkbookNames : Names
    {
        readonly Workbook _workbook;
        internal WorkbookNames(Workbook workbook) => _workbook = workbook;
        IEnumerable<WorkbookName> Items => _workbook.Content.Elements("name").Select(n => new WorkbookName(_workbook, n)).ToList();

        public int Count => Items.Count();
        public IEnumerator GetEnumerator() => Items.GetEnumerator();

        /// <summary>Names a range; an existing name of that text is replaced.</summary>
        public Name Add(object Name, object RefersTo, object Visible, object MacroType, object ShortcutKey, object Category,
            object NameLocal, object RefersToLocal, object CategoryLocal, object RefersToR1C1, object RefersToR1C1Local)
        {
            // Only a Range is taken as RefersTo; a formula string such as =Sheet1!$A$1, which
            // Excel accepts, throws here, and Visible and the other options are ignored.
            var range = RefersTo as Range ?? throw new COMException("RefersTo must be a range of this workbook.");
            string name = Convert.ToString(Name);
            _workbook.Content.Elements("name").Where(n => string.Equals((string)n.Attribute("name"), name, StringComparison.OrdinalIgnoreCase)).Remove();
            var xml = range.Rectangle("name");
            xml.Add(new XAttribute("name", name));
            _workbook.Content.Add(xml);
            _workbook.Changed();
            return new WorkbookName(_workbook, xml);
        }

        /// <summary>By name (case-insensitive) or 1-based index; a missing name throws, as in Excel.</summary>
        public Name Item(object Index, object IndexLocal, object RefersTo)
        {
            // IndexLocal and RefersTo are ignored, so a lookup by RefersTo alone, which Excel
            // supports, turns a null Index into 0 here and throws.
            var items = Items.ToList();
            var found = Index is string s ? items.FirstOrDefault(n => string.Equals(n.Name, s, StringComparison.OrdinalIgnoreCase))
                : Convert.ToInt32(Index) >= 1 && Convert.ToInt32(Index) <= items.Count ? items[Convert.ToInt32(Index) - 1] : null;
            return found ?? throw new COMException("The name " + Index + " does not exist.", unchecked((int)0x800A03EC));
        }

        public Name _Default(object Index, object IndexLocal, object RefersTo) => Item(Index, IndexLocal, RefersTo);
    }
}
