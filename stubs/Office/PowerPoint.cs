// Stand-in for PowerPoint (Microsoft.Office.Interop.PowerPoint): the application, its
// presentations in the stand-in's XML format, and the events the add-ins hook.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using Microsoft.Office.Core;

namespace Microsoft.Office.Interop.PowerPoint
{
    public delegate void EApplication_PresentationBeforeSaveEventHandler(Presentation Pres, ref bool Cancel);
    public delegate void EApplication_PresentationBeforeCloseEventHandler(Presentation Pres, ref bool Cancel);

    [ProgId("PowerPoint.Application")]
    public class Application : HostApplication
    {
        public Application() : base("PowerPoint") => Presentations = new Presentations(this);

        public Presentations Presentations { get; }
        public Presentation ActivePresentation => (Presentation)ActiveHostDocument;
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

        public void Quit() => QuitHost();
    }

    public class Presentations : HostDocuments<Presentation>
    {
        internal Presentations(Application app) : base(app) { }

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
        internal Presentation(Application app, string fullName, System.Xml.Linq.XElement content) : base(app, fullName, content) { }

        public Application Application => (Application)HostApp;

        public MsoTriState Saved
        {
            get => IsSaved ? MsoTriState.msoTrue : MsoTriState.msoFalse;
            set => IsSaved = value != MsoTriState.msoFalse;
        }

        public void SaveAs(string FileName, object FileFormat = null, MsoTriState EmbedTrueTypeFonts = MsoTriState.msoTriStateMixed) => SaveTo(FileName);

        public void Close() => CloseDocument();
    }
}
