/*
 * Runs as a COM add-in inside Excel and lets an outside caller design a template and receive its
 * bindings. OnConnection resets the parameters and exposes this instance through COMAddIn.Object,
 * so the caller can use AddParameter and then ShowTaskPane. CTPFactoryAvailable builds the task
 * pane collection. ShowTaskPane reads the flags, hooks the workbook save and close events once and
 * loads the catalogue into the pane. A save fills _output from workbook names found in the static
 * bookmark lists, and OnDisconnection writes that result to the file named by the TempFile
 * parameter.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Extensibility;
using Microsoft.Office.Core;
using Microsoft.Office.Interop.Excel;
using Application = Microsoft.Office.Interop.Excel.Application;
using Process = System.Diagnostics.Process;

namespace ExcelTemplateDesigner
{
	/// <summary>
	///   The object for implementing an Add-in.
	/// </summary>
	/// <seealso class='IDTExtensibility2' />
	[GuidAttribute("04FB55A2-DC4A-4806-9037-438DD93DD998")]
	[ProgId("ExcelTemplateDesigner.Connect")]
	[ComVisible(true)]
	public partial class Connect : IDTExtensibility2, ICustomTaskPaneConsumer
	{
		/// <summary>
		/// Static and replaced on each connection; ShowTaskPane and OnDisconnection read the values
		/// that AddParameter stored here.
		/// </summary>
		internal static Arguments Arguments = new Arguments();
		internal static ExcelHelper ExcelHelper = null;

		internal static IntPtr _appHwnd = IntPtr.Zero;

		/// <summary>
		/// Stays null until FillOutput runs; it then holds one line per bound name, and
		/// OnDisconnection puts the document path in front.
		/// </summary>
		private List<string> _output;

		private bool _documentSaved;
		private string _documentFile;
		private string _sourceDocumentFile;
		private bool _isNewTemplate = false;
		/// <summary>
		/// One-shot flag: when set, the next close is cancelled and the flag is cleared.
		/// </summary>
		private bool _documentCloseCancelled = false;
		private bool _newDocumentSaved;

		private UserControlObjectTree _myControl;
		private SharedCustomTaskPane _myPane;
		internal static bool HasLicenseKey = false;
		internal const string LimitMessage = "In the free license the maximum number of fields that may be transferred to a document is 10.";
		public SharedCustomTaskPaneCollection CustomTaskPaneCollection;

		/// <summary>
		/// Cleared by ShowTaskPane before the catalogue loads; FillOutput matches workbook names
		/// against these lists.
		/// </summary>
		internal static List<string> RootBookmarks = new List<string>();
		internal static List<string> TableBookmarks = new List<string>();
		internal static List<string> ColumnBookmarks = new List<string>();
		internal static List<SourceControl> ColumnControls = new List<SourceControl>();

		/// <summary>
		/// Lives under the roaming application-data folder; IsTraceMode tests whether it exists and
		/// WriteTraceText appends to it.
		/// </summary>
		public static string TraceTdaLogFile = Path.Combine(Path.Combine(
			Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "CALVETRO Document Creation")
			, "etd.txt");

		public static bool IsTraceMode()
		{
			bool ret = false;
			try
			{
				// On while the trace file exists, so creating or deleting it switches tracing.
				ret = File.Exists(TraceTdaLogFile);
			}
			catch { }
			return ret;
		}

		/// <summary>
		/// Opens, appends one line and closes the file on every call, and swallows every exception
		/// so tracing never disturbs the caller; addTime appends month/day and time.
		/// </summary>
		public static void WriteTraceText(string fileName, string text, bool addTime = false)
		{
			try
			{
				if (addTime) text = text + " " + DateTime.Now.ToString("MM/dd HH:mm:ss");
				using (StreamWriter sr = new StreamWriter(fileName, true))
				{
					sr.WriteLine(text);
				}
			}
			catch { }
		}

		public event EventHandler TestEvent;

		public void RaiseEvent()
		{
			TestEvent?.Invoke(this, EventArgs.Empty);
		}

		public static OfficeBase office = new OfficeBase();

		public IntPtr ApplicationHwnd()
		{
			return _appHwnd;
		}

		public void AddParameter(string parameterName, string parameterValue)
		{
			Arguments.AddParameter(parameterName, parameterValue);
		}

		public static void ThisAddIn_Register()
		{
			// Register this addin
			office.AddApplication(OfficeBase.APPTYPE.EXCEL, "Excel Template Designer", "Excel Template Designer");
		}

		/// <summary>
		/// Registration and SetApplication run before anything calls office.GetExcel, which returns
		/// null until the host has been stored.
		/// </summary>
		public void OnConnection(object Application
			, ext_ConnectMode ConnectMode
			, object AddInInst
			, ref Array custom)
		{
			_appHwnd = Process.GetCurrentProcess().MainWindowHandle;
			System.Windows.Forms.Application.ThreadException += MyThreadExceptionHandler;
			ThisAddIn_Register();

			office.SetApplication(Application);
			// Each connection starts with no parameters: 001 hands them on afresh, and AddParameter
			// refuses a name it already holds.
			Arguments = new Arguments();
			(AddInInst as COMAddIn).Object = this;
		}

		/// <summary>
		/// Writes the result file, then removes the document from Excel's recent-file list and
		/// releases the COM reference.
		/// </summary>
		public void OnDisconnection(ext_DisconnectMode RemoveMode, ref Array custom)
		{
			System.Windows.Forms.Application.ThreadException -= MyThreadExceptionHandler;
			string tempFile = Arguments[Arguments.CommandLineArgument.TempFile.ToString()];
			if (_output != null)
			{
				if (IsTraceMode())
					WriteTraceText(TraceTdaLogFile, "OnDisconnection: " + _documentFile, false);
				// The saved workbook's full path becomes the first line of the result file, and
				// the bindings follow it.
				_output.Insert(0, _documentFile);

				if (IsTraceMode())
					WriteTraceText(TraceTdaLogFile, "_bookmarks: " + string.Join(Environment.NewLine, _output), false);

				File.WriteAllLines(tempFile, _output);

			}
			else if (_documentSaved)
			{
				if (IsTraceMode())
					WriteTraceText(TraceTdaLogFile, "OnDisconnection: Saved", false);
				_output.Insert(0, "#Saved");
				File.WriteAllLines(tempFile, _output);
			}
			else if (!_documentSaved)
			{
				if (IsTraceMode())
					WriteTraceText(TraceTdaLogFile, "OnDisconnection: Not Saved", false);
				// An empty file signals that nothing was saved.
				File.Create(tempFile).Dispose();
			}

			//Because of ICustomTaskPanConsumer behaviour it is not possibe to delete the recent entry at 
			//1. DesignerDocumentDeactivate, because if you switch between two designer windows it will be deleted
			//2. OnDisconnection, the property Pane is disposed
			//Solution: Remove entry if it is still available
			Application excel = null;
			if (office.IsExcelConnected)
			{
				excel = office.GetExcel();
				RecentFiles mru = excel.RecentFiles;
				if (mru != null)
				{
					foreach (RecentFile mruFile in mru)
					{
						// Paths are compared case-insensitively through ToLower, and only the
						// first match is deleted.
						if (_documentFile != null && _documentFile.ToLower() == mruFile.Path.ToLower())
						{
							mruFile.Delete();
							break;
						}
					}
				}
			}
			if (excel != null) Helper.ReleaseComObjects(excel);
			// Two collections plus WaitForPendingFinalizers let released COM wrappers finalize
			// before Excel continues shutting down.
			GC.Collect();
			GC.Collect();
			GC.WaitForPendingFinalizers();
		}

		public void OnAddInsUpdate(ref Array custom)
		{

		}

		public void OnStartupComplete(ref Array custom)
		{

		}

		public void OnBeginShutdown(ref Array custom)
		{
			if (IsTraceMode())
				WriteTraceText(TraceTdaLogFile, "OnBeginShutdown: " + _documentFile, false);
		}

		/// <summary>
		/// Does nothing once a pane exists; if Add throws, _myPane stays null so a later call
		/// retries, and the control is reused.
		/// </summary>
		public void CreateTaskPane()
		{
			if (_myPane != null) return;

			if (_myControl == null)
			{
				_myControl = new UserControlObjectTree();
				_myControl.Width = 260;
				_myControl.Height = 600;
			}

			if (IsTraceMode())
				WriteTraceText(TraceTdaLogFile, "TDA: Before CustomTaskPaneCollection.Add", false);

			try
			{
				_myPane = CustomTaskPaneCollection.Add(_myControl, "Template Designer", TraceTdaLogFile);
				_myControl.Dock = DockStyle.Fill;
			}
			catch (Exception ex)
			{
				if (IsTraceMode())
					WriteTraceText(TraceTdaLogFile, "TDA: " + ex.ToString(), false);
				return;
			}

			if (IsTraceMode())
				WriteTraceText(TraceTdaLogFile, "TDA: After CustomTaskPaneCollection.Add", false);
			try
			{
				_myPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionRight;
			}
			catch (Exception ex)
			{
				// Unlike the other trace calls this one does not check IsTraceMode, so the append
				// creates the trace file and switches tracing on.
				WriteTraceText(TraceTdaLogFile, ex.ToString(), false);
			}
		}

		/// <summary>
		/// Ignores InvalidComObjectException, matched by its full type name, and logs any other
		/// exception only in trace mode.
		/// </summary>
		void MyThreadExceptionHandler(object sender, System.Threading.ThreadExceptionEventArgs e)
		{

			if (e.Exception.GetType().FullName == "System.Runtime.InteropServices.InvalidComObjectException") return;
			if (IsTraceMode())
				WriteTraceText(TraceTdaLogFile, "TDA: " + e.Exception.ToString(), false);
		}

		/// <summary>
		/// For an existing template only saves of the source workbook collect output; for a new
		/// template every save does, and the last save wins because FillOutput replaces _output.
		/// </summary>
		void WorkbookBeforeSave(Workbook Wb, bool SaveAsUI, ref bool Cancel)
		{
			if (IsTraceMode())
				WriteTraceText(TraceTdaLogFile, "TDA: DocumentBeforeSave start: " + Wb.Saved, false);
			_newDocumentSaved = true;
			if (_isNewTemplate == false)
			{
				if (Wb.FullName != _sourceDocumentFile) return;
			}
			FillOutput(Wb);

			if (IsTraceMode())
				WriteTraceText(TraceTdaLogFile, "TDA: DocumentBeforeSave:" + Wb.FullName + ";" + Wb.Names.Count + ";" + SaveAsUI, false);
		}

		/// <summary>
		/// Rebuilds _output from the workbook's names. A table name yields "table,control,control…"
		/// using the column controls whose ranges intersect the table, ordered by sheet column; a
		/// root name yields just itself; all other names are ignored. Example: table T with column
		/// names at D and B gives "T,&lt;control of B&gt;,&lt;control of D&gt;".
		/// </summary>
		public void FillOutput(Workbook Wb)
		{
			_output = new List<string>();
			Application excel = office.GetExcel();
			if (IsTraceMode())
				WriteTraceText(TraceTdaLogFile, "ETD: FillOutput:" + Wb.FullName);

			foreach (Name name in Wb.Names)
			{
				if (TableBookmarks.Contains(name.Name))
				{
					// Create Column Offset Binding

					if (IsTraceMode())
						WriteTraceText(TraceTdaLogFile, "ETD: FillOutput table:" + name.Name);

					string line = name.Name;

					// Evaluate column order
					var componentToOffset = new List<Tuple<string, int>>();
					foreach (string columnBookmark in ColumnBookmarks)
					{
						Name columnName = null;
						try
						{
							// Names.Item throws for an absent name, which leaves columnName null;
							// the Intersect below then fails too, so that column is skipped.
							columnName = Wb.Names.Item(columnBookmark, Type.Missing, Type.Missing);
						}
						catch
						{ }
						Range intersection = null;
						try
						{
							// Intersect returns null when the ranges do not overlap, so only
							// columns lying inside the table range are listed.
							intersection = excel.Intersect(columnName.RefersToRange, name.RefersToRange,
								Type.Missing, Type.Missing, Type.Missing, Type.Missing,
								Type.Missing, Type.Missing, Type.Missing, Type.Missing,
								Type.Missing, Type.Missing, Type.Missing, Type.Missing,
								Type.Missing, Type.Missing, Type.Missing, Type.Missing,
								Type.Missing, Type.Missing, Type.Missing, Type.Missing,
								Type.Missing, Type.Missing, Type.Missing, Type.Missing,
								Type.Missing, Type.Missing, Type.Missing, Type.Missing);
						}
						catch
						{ }

						if (columnName != null && intersection != null)
							componentToOffset.Add(new Tuple<string, int>(columnName.Name, columnName.RefersToRange.Column));
					}

					componentToOffset = componentToOffset.OrderBy(i => i.Item2).ToList();
					foreach (string bookmark in componentToOffset.Select(i => i.Item1).ToList())
					{
						// The line carries the control's Name, not the workbook name it is bound
						// to.
						line += "," + ColumnControls.Where(x => x.Bookmark == bookmark).FirstOrDefault().Name;
					}
					// End Evaluate

					if (!string.IsNullOrEmpty(line))
					{
						if (IsTraceMode())
							WriteTraceText(TraceTdaLogFile, "ETD: FillOutput table line: " + line);
						_output.Add(line);
					}

				}
				else if (RootBookmarks.Contains(name.Name))
				{
					// Create Cell Binding
					if (IsTraceMode())
						WriteTraceText(TraceTdaLogFile, "ETD: FillOutput cell: " + name.Name);

					_output.Add(name.Name);
				}
			}

			// FillOutput sets these together with _output, which is what OnDisconnection checks.
			_documentSaved = true;
			_documentFile = Wb.FullName;

		}

		/// <summary>
		/// Returning early keeps FillOutput from running for a cancelled close.
		/// </summary>
		void WorkbookBeforeClose(Workbook Wb, ref bool Cancel)
		{
			if (_documentCloseCancelled)
			{
				Cancel = true;
				_documentCloseCancelled = false;
				return;
			}

			if (IsTraceMode())
				WriteTraceText(TraceTdaLogFile, "TDA: DocumentBeforeClose:" + Wb.FullName + ";" + Wb.Names.Count, false);

			// A saved existing template still reports its bindings on close, even if no save
			// happened in this session; another workbook closed meanwhile reports nothing.
			if (Wb.Saved && _isNewTemplate == false && Wb.FullName == _sourceDocumentFile)
			{
				//we want to have a value in output
				FillOutput(Wb);
			}

			if (IsTraceMode())
				WriteTraceText(TraceTdaLogFile, "TDA: DocumentBeforeClose after save: " + _newDocumentSaved, false);


		}

		/// <summary>
		/// When Excel rejects object-model calls, activates the workbook and sends Enter, then
		/// selects A1, with every failure ignored.
		/// </summary>
		internal void ExcelExitEditMode()
		{
			if (!IsExcelInteractive())
			{
				try
				{
					office.GetExcel().ActiveWorkbook.Activate();
					SendKeys.Flush();
					SendKeys.SendWait("{ENTER}");


					((dynamic)office.GetExcel().ActiveSheet).Cells[1, 1].Select();
				}
				catch (Exception)
				{
				}
			}
		}

		bool IsExcelInteractive()
		{
			try
			{
				// Writing the property back to itself changes nothing; it only probes whether
				// Excel accepts the call.
				office.GetExcel().Interactive = office.GetExcel().Interactive;
				return true;
			}
			catch
			{
				return false;
			}
		}

		public virtual void CTPFactoryAvailable(ICTPFactory CTPFactoryInst)
		{
			if (IsTraceMode())
				WriteTraceText(TraceTdaLogFile, "TDA CTPFactoryAvailable: Before CreateTaskPane()", false);

			// The collection must exist before CreateTaskPane, which adds the pane to it.
			CustomTaskPaneCollection = new SharedCustomTaskPaneCollection(CTPFactoryInst);
			CreateTaskPane();
		}

		/// <summary>
		/// Called by 001 after AddParameter: reads the licence and new-template flags, notes the
		/// source workbook, hooks the save and close events once, and shows the pane with the
		/// catalogue's fields.
		/// </summary>
		public void ShowTaskPane()
		{
			// A missing parameter reads as null, so the flag becomes false.
			HasLicenseKey = Arguments[Arguments.CommandLineArgument.HasLicenseKey] == "1";
			_isNewTemplate = Arguments[Arguments.CommandLineArgument.NewTemplate] == "1";
			Application excel = office.GetExcel();
			_sourceDocumentFile = excel.ActiveWorkbook == null ? null : excel.ActiveWorkbook.FullName;
			// Hooked only once, so repeated ShowTaskPane calls do not make the handlers run more
			// than once.
			if (!_eventsHooked)
			{
				excel.WorkbookBeforeSave += WorkbookBeforeSave;
				excel.WorkbookBeforeClose += WorkbookBeforeClose;
				_eventsHooked = true;
			}
			CreateTaskPane();
			RootBookmarks.Clear();
			TableBookmarks.Clear();
			ColumnBookmarks.Clear();
			ColumnControls.Clear();
			// Connect is set before LoadXML runs.
			_myControl.Connect = this;
			_myControl.LoadXML(Arguments[Arguments.CommandLineArgument.XML]);
			_myPane.Visible = true;
		}

		private bool _eventsHooked;

		private void InvokeShowTaskPane()
		{
			// Runs ShowTaskPane on the control's UI thread, so the control must already exist.
			MyControlDelegate del = new MyControlDelegate(ShowTaskPane);
			//Invoke
			_myControl.Invoke(del);
		}
		private delegate void MyControlDelegate();
	}
}
