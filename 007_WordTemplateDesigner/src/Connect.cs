using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Extensibility;
using Microsoft.Office.Core;
using Microsoft.Office.Interop.Word;
using Application = Microsoft.Office.Interop.Word.Application;

namespace WordTemplateDesigner
{
	/// <summary>
	///   The object for implementing an Add-in: 001's Word wizard connects it, hands it the
	///   catalogue and the result file, and reads the bookmarks it reports on close.
	/// </summary>
	[GuidAttribute("04FB55A2-DC4A-4806-9037-438DD93DD997")]
	[ProgId("WordTemplateDesigner.Connect")]
	[ComVisible(true)]
	public partial class Connect : IDTExtensibility2, ICustomTaskPaneConsumer
	{
		internal static Arguments Arguments = new Arguments();

		private List<string> _output;
		private string _documentFile;
		private string _sourceDocumentFile;
		private bool _isNewTemplate = false;
		private bool _eventsHooked;

		private UserControlObjectTree _myControl;
		private SharedCustomTaskPane _myPane;
		internal static bool HasLicenseKey = false;
		internal const string LimitMessage = "In the free license the maximum number of fields that may be transferred to a document is 10.";
		public SharedCustomTaskPaneCollection CustomTaskPaneCollection;

		/// <summary>
		/// FillOutput matches the document's bookmarks against these lists: root names are fields,
		/// table names are tables, and a table's columns are found by their captions.
		/// </summary>
		internal static List<string> RootBookmarks = new List<string>();
		internal static List<string> TableBookmarks = new List<string>();
		internal static List<string> ColumnBookmarks = new List<string>();
		internal static List<SourceControl> ColumnControls = new List<SourceControl>();

		public static string TraceTdaLogFile = Path.Combine(Path.Combine(
			Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "CALVETRO Document Creation")
			, "wtd.txt");

		public static bool IsTraceMode()
		{
			// On while the trace file exists, so creating or deleting it switches tracing.
			return File.Exists(TraceTdaLogFile);
		}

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

		public static OfficeBase office = new OfficeBase();

		public void AddParameter(string parameterName, string parameterValue)
		{
			Arguments.AddParameter(parameterName, parameterValue);
		}

		public void OnConnection(object Application, ext_ConnectMode ConnectMode, object AddInInst, ref Array custom)
		{
			office.SetApplication(Application);
			// Each connection starts with no parameters, so no earlier NewTemplate is left over.
			Arguments = new Arguments();
			// Exposes this instance through COMAddIn.Object so 001 can call AddParameter,
			// ShowTaskPane and FillOutput.
			((COMAddIn)AddInInst).Object = this;
		}

		/// <summary>
		/// Writes the result file: the document path, then one line per field bookmark or table;
		/// an empty file when nothing was saved.
		/// </summary>
		public void OnDisconnection(ext_DisconnectMode RemoveMode, ref Array custom)
		{
			string tempFile = Arguments[Arguments.CommandLineArgument.TempFile.ToString()];
			if (string.IsNullOrEmpty(tempFile)) return;
			if (_output != null)
			{
				_output.Insert(0, _documentFile);
				File.WriteAllLines(tempFile, _output);
			}
			else
			{
				File.Create(tempFile).Dispose();
			}
		}

		public void OnAddInsUpdate(ref Array custom)
		{
		}

		public void OnStartupComplete(ref Array custom)
		{
		}

		public void OnBeginShutdown(ref Array custom)
		{
		}

		public void CreateTaskPane()
		{
			// One pane per instance; later calls return at once.
			if (_myPane != null) return;
			if (_myControl == null)
			{
				_myControl = new UserControlObjectTree();
				_myControl.Width = 260;
				_myControl.Height = 600;
			}
			try
			{
				_myPane = CustomTaskPaneCollection.Add(_myControl, "Template Designer", TraceTdaLogFile);
				_myControl.Dock = DockStyle.Fill;
				_myPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionRight;
			}
			catch (Exception ex)
			{
				WriteTraceText(TraceTdaLogFile, "WTD: " + ex.ToString(), false);
			}
		}

		public virtual void CTPFactoryAvailable(ICTPFactory CTPFactoryInst)
		{
			CustomTaskPaneCollection = new SharedCustomTaskPaneCollection(CTPFactoryInst);
			CreateTaskPane();
		}

		/// <summary>
		/// Called by 001 after AddParameter: reads the licence and new-template flags, notes the
		/// source document, hooks the save and close events once, and shows the pane with the
		/// catalogue's fields.
		/// </summary>
		public void ShowTaskPane()
		{
			HasLicenseKey = Arguments[Arguments.CommandLineArgument.HasLicenseKey] == "1";
			_isNewTemplate = Arguments[Arguments.CommandLineArgument.NewTemplate] == "1";
			Application word = office.GetWord();
			_sourceDocumentFile = word.ActiveDocument == null ? null : word.ActiveDocument.FullName;
			if (!_eventsHooked)
			{
				word.DocumentBeforeSave += DocumentBeforeSave;
				word.DocumentBeforeClose += DocumentBeforeClose;
				_eventsHooked = true;
			}
			CreateTaskPane();
			RootBookmarks.Clear();
			TableBookmarks.Clear();
			ColumnBookmarks.Clear();
			ColumnControls.Clear();
			_myControl.LoadXML(Arguments[Arguments.CommandLineArgument.XML]);
			_myPane.Visible = true;
		}

		void DocumentBeforeSave(Document Doc, ref bool SaveAsUI, ref bool Cancel)
		{
			// For an existing template only saves of the source document are recorded.
			if (_isNewTemplate == false && Doc.FullName != _sourceDocumentFile) return;
			FillOutput(Doc);
		}

		void DocumentBeforeClose(Document Doc, ref bool Cancel)
		{
			// A saved existing template still reports its bookmarks on close.
			if (Doc.Saved && _isNewTemplate == false) FillOutput(Doc);
		}

		/// <summary>
		/// The document's bookmarks that are fields or tables; a table's line lists the names of
		/// its columns, found by the captions of its header row, in column order.
		/// </summary>
		public void FillOutput(Document Doc)
		{
			_output = new List<string>();
			foreach (Bookmark bookmark in Doc.Bookmarks)
			{
				if (TableBookmarks.Contains(bookmark.Name))
				{
					string line = bookmark.Name;
					foreach (Table table in bookmark.Range.Tables)
					{
						for (int column = 1; column <= table.ColumnCount; column++)
						{
							SourceControl columnControl = ColumnControls.FirstOrDefault(c => c.Caption == table.Cell(1, column).Range.Text);
							if (columnControl != null) line += "," + columnControl.Name;
						}
					}
					_output.Add(line);
				}
				else if (RootBookmarks.Contains(bookmark.Name))
				{
					_output.Add(bookmark.Name);
				}
			}
			_documentFile = Doc.FullName;
		}
	}
}
