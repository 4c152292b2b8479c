// Stand-in for Excel (Microsoft.Office.Interop.Excel): the application, its workbooks in the
// stand-in's XML format, and the events the add-ins hook. Borders, Name and Names come from 003's
// Extensibility/IDTExtensibility2.cs.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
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

        public void Quit() => QuitHost();
    }

    public class Workbooks : HostDocuments<Workbook>
    {
        internal Workbooks(Application app) : base(app) { }

        public Workbook Open(object Filename, object UpdateLinks = null, object ReadOnly = null, object Format = null, object Password = null,
            object WriteResPassword = null, object IgnoreReadOnlyRecommended = null, object Origin = null, object Delimiter = null,
            object Editable = null, object Notify = null, object Converter = null, object AddToMru = null, object Local = null,
            object CorruptLoad = null)
        {
            string file = System.IO.Path.GetFullPath(Convert.ToString(Filename));
            return AddDocument(new Workbook((Application)App, file, HostDocument.Read(file)));
        }

        /// <summary>A new workbook, with the content of the template when one is given.</summary>
        public Workbook Add(object Template = null)
        {
            string template = Template as string;
            return AddDocument(new Workbook((Application)App, NextName("Book"), template == null ? null : HostDocument.Read(template)) { IsSaved = false });
        }
    }

    public class Workbook : HostDocument
    {
        internal Workbook(Application app, string fullName, System.Xml.Linq.XElement content) : base(app, fullName, content) { }

        public Application Application => (Application)HostApp;

        public bool Saved
        {
            get => IsSaved;
            set => IsSaved = value;
        }

        public void SaveAs(object Filename = null, object FileFormat = null, object Password = null, object WriteResPassword = null,
            object ReadOnlyRecommended = null, object CreateBackup = null, object AccessMode = null, object ConflictResolution = null,
            object AddToMru = null, object TextCodepage = null, object TextVisualLayout = null, object Local = null)
            => Write(Convert.ToString(Filename ?? FullName));

        public void Close(object SaveChanges = null, object Filename = null, object RouteWorkbook = null)
        {
            if (SaveChanges is bool save && save) Write(Convert.ToString(Filename ?? FullName));
            CloseDocument();
        }
    }

    public class Range { }
}
