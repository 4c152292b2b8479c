/*
 * COM add-in for PowerPoint that shows a template-designer task pane, finds which fields appear in
 * a presentation, and writes them to a temp file when it unloads. OnConnection stores the host in
 * the shared OfficeBase, resets the parameters and exposes itself as the add-in object; parameters
 * are then set through AddParameter before ShowTaskPane runs. The save and close handlers scan the
 * presentation through FillOutput against RootBookmarks and TableBookmarks. OnDisconnection then
 * writes the field list, or an empty file, to the TempFile path. Tracing goes to a log file only
 * while that file exists.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using Extensibility;
using Microsoft.Office.Core;
using Microsoft.Office.Interop.PowerPoint;
using System.Linq;

namespace PowerPointTemplateDesigner
{

    /// <summary> The object for implementing an Add-in.</summary>
    [GuidAttribute("04FB55A2-DC4A-4806-9037-438DD93DD999")]
    [ProgId("PowerPointTemplateDesigner.Connect")]
    [ComVisible(true)]
    public partial class Connect : IDTExtensibility2, ICustomTaskPaneConsumer
    {
        /// <summary>
        /// Trace mode is on while the trace log file exists, so creating or deleting it switches
        /// tracing. Any exception while checking counts as off.
        /// </summary>
        public static bool IsTraceMode()
        {
            bool isTraceMode = false;
            try
            {
                isTraceMode = File.Exists(TraceTdaLogFile);
            }
            catch
            {
            }

            return isTraceMode;
        }

        /// <summary>
        /// Appends one line to the given file, creating the file if needed; with addTime a
        /// month/day time stamp follows the text. Any IO error is swallowed.
        /// </summary>
        public static void WriteTraceText(string fileName, string text, bool addTime = false)
        {
            try
            {
                if (addTime)
                    text += " " + DateTime.Now.ToString("MM/dd HH:mm:ss");

                using (var streamWriter = new StreamWriter(fileName, true))
                    streamWriter.WriteLine(text);
            }
            catch
            {
            }
        }

        public event EventHandler TestEvent;

        /// <summary>
        /// Raises TestEvent for the attached subscribers; with none attached it does nothing.
        /// </summary>
        public void RaiseEvent()
        {
            TestEvent?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>
        /// Returns the handle captured in OnConnection, or IntPtr.Zero before that.
        /// </summary>
        public IntPtr ApplicationHwnd()
        {
            return _appHwnd;
        }

        /// <summary>
        /// Forwards to the shared static Arguments, so values set here are read by ShowTaskPane and
        /// OnDisconnection.
        /// </summary>
        public void AddParameter(string parameterName, string parameterValue)
        {
            Arguments.AddParameter(parameterName, parameterValue);
        }

        /// <summary>
        /// Registers the add-in with the Office helper object
        /// </summary>
        public static void ThisAddIn_Register()
        {
            // AddApplication indexes the entry that OfficeBase created for POWERPOINT, so only
            // that type can be registered.
            office.AddApplication(OfficeBase.APPTYPE.POWERPOINT, "PowerPoint Template Designer", "PowerPoint Template Designer");
        }

        /// <summary>
        /// Implements IDTExtensibility2::OnConnection. Receives notification that the Add-In is being loaded.
        /// </summary>
        /// <param term='Application'>Root object of the host application.</param>
        /// <param term='ConnectMode'>Describes how the Add-In is being loaded.</param>
        /// <param term='AddInInst'>For this Add-In, the AddIn object while the add-in is loaded.</param>
        /// <param term='custom'>Array of parameters that are host application specific.</param>
        public void OnConnection(object Application, ext_ConnectMode ConnectMode, object AddInInst, ref Array custom)
        {
            // Captured at load time; MainWindowHandle is zero if the process has no main window
            // yet.
            _appHwnd = Process.GetCurrentProcess().MainWindowHandle;
            System.Windows.Forms.Application.ThreadException += MyThreadExceptionHandler;
            ThisAddIn_Register();

            // SetApplication keeps the object only if its Name contains "PowerPoint"; otherwise
            // GetPowerPoint keeps returning null.
            office.SetApplication(Application);
            // Each connection starts with no parameters, so no earlier NewTemplate is left over.
            Arguments = new Arguments();

            (AddInInst as COMAddIn).Object = this;
        }

        private void MyThreadExceptionHandler(object sender, ThreadExceptionEventArgs e)
        {
        }

        /// <summary>
        /// Implements IDTExtensibility2::OnDisconnection. Receives notification that the Add-In is being uninstalled or disabled.
        /// </summary>
        /// <param term='RemoveMode'>Describes how the host ends the connection.</param>
        /// <param term='custom'>Array of parameters that are host application specific.</param>
        public void OnDisconnection(ext_DisconnectMode RemoveMode, ref Array custom)
        {
            System.Windows.Forms.Application.ThreadException -= MyThreadExceptionHandler;
            // The output path comes from the TempFile parameter.
            var tempFile = Arguments[Arguments.CommandLineArgument.TempFile.ToString()];
            // _output is set only by FillOutput, so a presentation that was scanned on save or
            // close has its field list written.
            if (_output != null)
            {
                if (IsTraceMode())
                    WriteTraceText(TraceTdaLogFile, @"OnDisconnection: " + _documentFile);

                // The first line is the presentation path and the rest are field names, e.g. the
                // path followed by "Name" and "Date".
                _output.Insert(0, _documentFile);

                if (IsTraceMode())
                    WriteTraceText(TraceTdaLogFile, @"_bookmarks: " + string.Join(Environment.NewLine, _output));

                File.WriteAllLines(tempFile, _output);
            }
            else if (_documentSaved)
            {
                if (IsTraceMode())
                    WriteTraceText(TraceTdaLogFile, @"OnDisconnection: Saved");

                _output.Insert(0, "#Saved");
                File.WriteAllLines(tempFile, _output);
            }
            else if (!_documentSaved)
            {
                if (IsTraceMode())
                    WriteTraceText(TraceTdaLogFile, @"OnDisconnection: Not Saved");

                File.Create(tempFile).Dispose();
            }

            // Collects twice and waits for finalizers so that unreferenced COM wrappers are
            // finalized before the add-in unloads.
            GC.Collect();
            GC.Collect();
            GC.WaitForPendingFinalizers();
        }

        /// <summary>
        /// Implements IDTExtensibility2::OnAddInsUpdate. Receives notification when the collection of Add-Ins has changed.
        /// </summary>
        /// <param term='custom'>Array of parameters that are host application specific.</param>
        public void OnAddInsUpdate(ref Array custom)
        {
        }

        /// <summary>
        /// Implements IDTExtensibility2::OnStartupComplete. Receives notification that the host application has completed loading.
        /// </summary>
        /// <param term='custom'>Array of parameters that are host application specific.</param>
        public void OnStartupComplete(ref Array custom)
        {
        }


        /// <summary>
        /// Implements IDTExtensibility2::OnBeginShutdown. Receives notification that the host application is being unloaded.
        /// </summary>
        /// <param term='custom'>Array of parameters that are host application specific.</param>
        public void OnBeginShutdown(ref Array custom)
        {
            if (IsTraceMode())
                WriteTraceText(TraceTdaLogFile, @"OnBeginShutdown: " + _documentFile);
        }

        /// <summary>
        /// Shared by every Connect instance and replaced with an empty set on each OnConnection.
        /// </summary>
        internal static Arguments Arguments = new Arguments();

        internal static PowerPointHelper PowerPointHelper = null;

        internal static IntPtr _appHwnd = IntPtr.Zero;
        /// <summary>
        /// Field tokens to look for in shape text. Entries carry square brackets, e.g. "[Name]",
        /// which FillOutput strips before output.
        /// </summary>
        internal static HashSet<string> RootBookmarks = new HashSet<string>();
        /// <summary>
        /// Shape names treated as table fields; a matching shape contributes its name plus its
        /// Columns tag.
        /// </summary>
        internal static HashSet<string> TableBookmarks = new HashSet<string>();
        /// <summary>
        /// Trace log under the user's roaming application data folder. IsTraceMode is on while
        /// this file exists.
        /// </summary>
        public static string TraceTdaLogFile = Path.Combine(Path.Combine(
            Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
            @"CALVETRO Document Creation"), @"pptd.txt");



        /// <summary>
        /// Field list from the last FillOutput; null until a scan runs, and OnDisconnection
        /// branches on that.
        /// </summary>
        private List<string> _output;
        private bool _documentSaved;
        private string _documentFile;
        private string _sourceDocumentFile;
        /// <summary>
        /// From the NewTemplate parameter. When set, every saved presentation is scanned and a
        /// close does not rescan.
        /// </summary>
        private bool _isNewTemplate;

        /// <summary>
        /// When set, the next close is cancelled once and the flag is cleared.
        /// </summary>
        private bool _documentCloseCancelled;
        private bool _newDocumentSaved;


        public SharedCustomTaskPaneCollection CustomTaskPaneCollection;

        private UserControlObjectTree _myControl = null;
        private SharedCustomTaskPane _myPane = null;
        /// <summary>
        /// Called by 001 after AddParameter: reads the licence and new-template flags, notes the
        /// source presentation, hooks the save and close events once, and shows the pane with the
        /// catalogue's fields.
        /// </summary>
        public void ShowTaskPane()
        {
            // Both flags are true only for the exact string "1"; a missing parameter reads as null
            // and gives false.
            HasLicenseKey = Arguments[Arguments.CommandLineArgument.HasLicenseKey] == "1";
            _isNewTemplate = Arguments[Arguments.CommandLineArgument.NewTemplate] == "1";
            var powerPoint = office.GetPowerPoint();
            // Remembered so that save handling can tell the source presentation from one with
            // another full name.
            _sourceDocumentFile = powerPoint.ActivePresentation == null ? null : powerPoint.ActivePresentation.FullName;
            if (!_eventsHooked)
            {
                powerPoint.PresentationBeforeSave += PresentationBeforeSave;
                powerPoint.PresentationBeforeClose += PresentationBeforeClose;
                _eventsHooked = true;
            }
            CreateTaskPane();
            // Both sets are emptied before LoadXML, so each showing starts with no known fields.
            RootBookmarks.Clear();
            TableBookmarks.Clear();
            _myControl.LoadXML(Arguments[Arguments.CommandLineArgument.XML]);
            _myPane.Visible = true;
        }

        private bool _eventsHooked;

        /// <summary>
        /// Control.Invoke runs ShowTaskPane on the thread that created the pane's control and
        /// blocks until it returns.
        /// </summary>
        private void InvokeShowTaskPane()
        {
            _myControl.Invoke(new MyControlDelegate(ShowTaskPane));
        }

        /// <summary>
        /// Set by ShowTaskPane from the HasLicenseKey parameter.
        /// </summary>
        internal static bool HasLicenseKey;
        internal const string LimitMessage =
            "In the free license the maximum number of fields that may be transferred to a document is 10.";

        public static OfficeBase office = new OfficeBase();
        /// <summary>
        /// Holds the host PowerPoint application and registration details for add-ins keyed by
        /// application type. Only POWERPOINT has an entry, created in the constructor.
        /// </summary>
        public class OfficeBase
        {

            public enum APPTYPE
            {
                EXCEL, POWERPOINT, WORD, OUTLOOK
            }

            public class OfficeAddinInfo
            {
                public string App { get; set; }
                public string AddinName { get; set; }
                public string AddinDescription { get; set; }
                public bool IsUsed { get; set; }
            }
            private Dictionary<APPTYPE, OfficeAddinInfo> addinInfo = new Dictionary<APPTYPE, OfficeAddinInfo>();

            Microsoft.Office.Interop.PowerPoint.Application PowerPoint;


            public bool IsPowerPointConnected
            {
                get { return (PowerPoint != null); }
            }

            /// <summary>
            /// Returns a new list of the entries, so callers can change the list but not the
            /// dictionary; the entry objects themselves are shared.
            /// </summary>
            public List<OfficeAddinInfo> GetAddins()
            {
                List<OfficeAddinInfo> retVal = new List<OfficeAddinInfo>();
                foreach (OfficeAddinInfo ainfo in addinInfo.Values)
                {
                    retVal.Add(ainfo);
                }

                return retVal;
            }

            public OfficeBase()
            {
                addinInfo.Add(APPTYPE.POWERPOINT, new OfficeAddinInfo());
            }

            /// <summary>
            /// Throws KeyNotFoundException for any type other than POWERPOINT, since only that key
            /// exists.
            /// </summary>
            public void AddApplication(APPTYPE type, string name, string description)
            {
                addinInfo[type].App = type.ToString();
                addinInfo[type].AddinName = name;
                addinInfo[type].AddinDescription = description;
                addinInfo[type].IsUsed = true;
            }

            /// <summary>
            /// Reads Name through late binding so any host object can be passed; if the call fails,
            /// appname stays empty and nothing is stored.
            /// </summary>
            public void SetApplication(object application)
            {
                string appname = "";

                try
                {
                    appname = application.GetType().InvokeMember("Name",
                        BindingFlags.Public | BindingFlags.Instance | BindingFlags.GetProperty,
                        null,
                        application,
                        null).ToString();
                }
                catch
                {
                }

                if (appname.Contains("PowerPoint"))
                {
                    PowerPoint = application as Microsoft.Office.Interop.PowerPoint.Application;
                }
            }

            public Microsoft.Office.Interop.PowerPoint.Application GetPowerPoint()
            {
                return PowerPoint;
            }
        }


        /// <summary>
        /// Builds the pane once. It returns at once if a pane exists, and reuses the control if
        /// only the control exists. A failed Add leaves _myPane null, so a later call retries.
        /// Before CTPFactoryAvailable sets CustomTaskPaneCollection, the Add call throws and the
        /// catch returns without a pane.
        /// </summary>
        public void CreateTaskPane()
        {
            if (_myPane != null)
                return;

            if (_myControl == null)
            {
                _myControl = new UserControlObjectTree
                {
                    Width = 260,
                    Height = 600,
                };
            }

            if (IsTraceMode())
                WriteTraceText(TraceTdaLogFile, @"PPTD: Before CustomTaskPaneCollection.Add");

            try
            {
                _myPane = CustomTaskPaneCollection.Add(_myControl, "Template Designer", TraceTdaLogFile);
                _myControl.Dock = DockStyle.Fill;
            }
            catch (Exception ex)
            {
                if (IsTraceMode())
                    WriteTraceText(TraceTdaLogFile, @"PPTD: " + ex);

                return;
            }

            if (IsTraceMode())
                WriteTraceText(TraceTdaLogFile, @"PPTD: After CustomTaskPaneCollection.Add");

            // A docking failure is logged but the pane is kept.
            try
            {
                _myPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionRight;
            }
            catch (Exception ex)
            {
                WriteTraceText(TraceTdaLogFile, ex.ToString());
            }

            if (IsTraceMode())
                WriteTraceText(TraceTdaLogFile, @"PPTD: End CreateTaskPane");

        }
        /// <summary>
        /// A save of another presentation is ignored unless this is a new template; e.g. with
        /// NewTemplate off, only the presentation that was active when ShowTaskPane ran is scanned.
        /// </summary>
        private void PresentationBeforeSave(Presentation Pres, ref bool Cancel)
        {
            if (IsTraceMode())
                WriteTraceText(TraceTdaLogFile, @"PPTD: DocumentBeforeSave start: " + Pres.Saved);

            _newDocumentSaved = true;
            if (!_isNewTemplate && Pres.FullName != _sourceDocumentFile)
                return;

            FillOutput(Pres);

            if (IsTraceMode())
                WriteTraceText(TraceTdaLogFile, @"PPTD: DocumentBeforeSave:" + Pres.FullName);
        }

        /// <summary>
        /// Rebuilds _output from every shape on every slide. Each shape is tested in turn as a
        /// named table field, then a table, then a text frame, then by its alternative text, and
        /// only the first kind that applies is used.
        /// </summary>
        public void FillOutput(Presentation Pres)
        {
            _output = new List<string>();

            foreach (Microsoft.Office.Interop.PowerPoint.Slide sld in Pres.Slides)
            {
                foreach (Microsoft.Office.Interop.PowerPoint.Shape shp in sld.Shapes)
                {
                    string name = null;
                    // Reading Name can throw for some shapes; such a shape skips the table-field
                    // test.
                    try
                    {
                        name = shp.Name;
                    }
                    catch
                    {
                    }

                    if (name != null && TableBookmarks.Contains(name))
                    {
                        // E.g. a shape named "Orders" gives "Orders," followed by its Columns tag.
                        var line = name + "," + shp.Tags["Columns"];
                        if (!string.IsNullOrEmpty(line))
                            _output.Add(line);
                    }
                    else if (shp.HasTable == MsoTriState.msoTrue)
                    {
                        // Table rows and columns are 1-based in the PowerPoint object model.
                        for (int r = 1; r <= shp.Table.Rows.Count; r++)
                        {
                            for (int c = 1; c <= shp.Table.Columns.Count; c++)
                            {
                                var cellText = shp.Table.Cell(r, c).Shape.TextFrame.TextRange.Text;
                                if (!string.IsNullOrEmpty(cellText))
                                {
                                    foreach (string bm in RootBookmarks)
                                    {
                                        // Matching is a case-insensitive substring test, so
                                        // "[name]" in a cell matches the bookmark "[Name]"; the
                                        // brackets are trimmed on output, giving "Name".
                                        if (cellText.IndexOf(bm, StringComparison.OrdinalIgnoreCase) != -1)
                                        {
                                            _output.Add(bm.TrimStart('[').TrimEnd(']'));
                                        }
                                    }
                                }
                            }
                        }
                    }
                    else if (shp.HasTextFrame == MsoTriState.msoTrue)
                    {
                        foreach (string bm in RootBookmarks)
                        {
                            if (shp.TextFrame.TextRange.Text.IndexOf(bm, StringComparison.OrdinalIgnoreCase) != -1)
                            {
                                _output.Add(bm.TrimStart('[').TrimEnd(']'));
                            }
                        }
                    }
                    else if (!string.IsNullOrEmpty(shp.AlternativeText))
                    {
                        // Alternative text is held without brackets, so it is wrapped before the
                        // exact-case lookup, e.g. "Logo" matches "[Logo]".
                        if (RootBookmarks.Contains("[" + shp.AlternativeText + "]"))
                            _output.Add(shp.AlternativeText);
                    }
                }
            }

            // Duplicates across shapes are removed ignoring case, keeping the first spelling, e.g.
            // "Name" and "NAME" leave only "Name".
            _output = _output.Distinct(StringComparer.OrdinalIgnoreCase).ToList();
            _documentSaved = true;
            _documentFile = Pres.FullName;
        }

        private void PresentationBeforeClose(Presentation Pres, ref bool Cancel)
        {
            // A pending cancel stops this close once and then clears itself.
            if (_documentCloseCancelled)
            {
                Cancel = true;
                _documentCloseCancelled = false;
                return;
            }

            if (IsTraceMode())
                WriteTraceText(TraceTdaLogFile, @"PPTD: DocumentBeforeClose:" + Pres.FullName);

            // On close, a presentation with no unsaved changes is scanned unless this is a new
            // template, where only saves trigger a scan.
            if (Pres.Saved == MsoTriState.msoTrue && !_isNewTemplate)
            {
                FillOutput(Pres);
            }

            if (IsTraceMode())
                WriteTraceText(TraceTdaLogFile, @"PPTD: DocumentBeforeClose after save: " + _newDocumentSaved);
        }
        /// <summary>
        /// PowerPoint supplies the task pane factory here; the collection must exist before
        /// CreateTaskPane can add a pane.
        /// </summary>
        public virtual void CTPFactoryAvailable(ICTPFactory CTPFactoryInst)
        {
            if (IsTraceMode())
                WriteTraceText(TraceTdaLogFile, @"TDA CTPFactoryAvailable: Before CreateTaskPane()");

            CustomTaskPaneCollection = new SharedCustomTaskPaneCollection(CTPFactoryInst);
            CreateTaskPane();
        }

        private delegate void MyControlDelegate();
    }
}
