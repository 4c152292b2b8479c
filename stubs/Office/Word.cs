// Stand-in for Word (Microsoft.Office.Interop.Word): the application, its documents in the
// stand-in's XML format, and the events the add-ins hook.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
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
        public Document ActiveDocument => (Document)ActiveHostDocument;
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

        public void Quit(object SaveChanges = null, object OriginalFormat = null, object RouteDocument = null) => QuitHost();
    }

    public class Documents : HostDocuments<Document>
    {
        internal Documents(Application app) : base(app) { }
        public Document Item(object Index) => Index is string s ? Items.First(d => d.FullName == s || d.Name == s) : Items.ElementAt(Convert.ToInt32(Index) - 1);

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
            return AddDocument(new Document((Application)App, NextName("Document"), template == null ? null : HostDocument.Read(template)) { IsSaved = false });
        }
    }

    public class Document : HostDocument
    {
        internal Document(Application app, string fullName, System.Xml.Linq.XElement content) : base(app, fullName, content) { }

        public Application Application => (Application)HostApp;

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
            if (Convert.ToInt32(SaveChanges ?? 0) == -1) Write(FullName);
            CloseDocument();
        }
    }
}
