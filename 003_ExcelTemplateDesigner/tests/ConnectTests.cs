/*
 * Runs the add-in inside a new Excel application for each test. The constructor makes a temporary
 * folder and a workbook, connects the COM add-in by its ProgId, gives it its parameters and shows
 * the pane, then keeps the pane's tree control. Each test drops catalogue nodes through Drop and
 * checks the workbook's names, formulas and any message box texts. Some tests also check the
 * result file that the add-in writes when Excel quits. Dispose quits Excel before it deletes the
 * folder.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.Office.Core;
using Xunit;
using Excel = Microsoft.Office.Interop.Excel;

namespace ExcelTemplateDesigner.Tests
{
	/// <summary>
	/// The add-in as Excel (the stand-in) and 001 drive it: connect, parameters, pane, drops,
	/// save and close.
	/// </summary>
	public class ConnectTests : IDisposable
	{
		/// <summary>
		/// A form with three fields: a text box, a multi-select list and a subform. In the
		/// subform's Columns, columns are split by ';' and each one reads name,caption,bookmark;
		/// the tests expect the caption "Order date" in the header and a name "sfrOrdersAmount".
		/// </summary>
		const string Catalogue = "<Form n=\"frmCustomers\">" +
			"<Control n=\"FirstName\" ControlType=\"TextBox\" Icon=\"format-text\" Caption=\"First name\" Bookmark=\"FirstName\" />" +
			"<Control n=\"Interests\" ControlType=\"ListBox\" Icon=\"control-bulleted-list\" MultiSelect=\"1\" Caption=\"Interests\" Bookmark=\"Interests\" />" +
			"<Control n=\"sfrOrders\" ControlType=\"Subform\" Icon=\"Table\" Caption=\"Orders\" Bookmark=\"sfrOrders\"><Columns><![CDATA[OrderDate,Order date,sfrOrdersOrderDate;Amount,Amount,sfrOrdersAmount]]></Columns></Control>" +
			"</Form>";

		/// <summary>
		/// A fresh GUID names the folder, so each test instance writes its result files apart from
		/// the others.
		/// </summary>
		readonly string _folder = Path.Combine(Path.GetTempPath(), "etd-" + Guid.NewGuid().ToString("N"));
		readonly Excel.Application _excel = new Excel.Application();
		readonly string _resultFile;
		readonly Connect _addIn;
		readonly UserControlObjectTree _tree;

		public ConnectTests()
		{
			Directory.CreateDirectory(_folder);
			_resultFile = Path.Combine(_folder, "result.tmp");
			_excel.Workbooks.Add();
			object progId = "ExcelTemplateDesigner.Connect";
			COMAddIn addIn = _excel.COMAddIns.Item(ref progId);
			addIn.Connect = true;
			// addIn.Object is cast to Connect, so the tests can call the add-in's own members
			// directly.
			_addIn = (Connect)addIn.Object;
			// TempFile is the file the tests read the result lines from, and XML is the catalogue
			// the pane's tree shows.
			_addIn.AddParameter("TempFile", _resultFile);
			_addIn.AddParameter("NewTemplate", "1");
			_addIn.AddParameter("XML", Catalogue);
			_addIn.AddParameter("HasLicenseKey", "1");
			_addIn.ShowTaskPane();
			// Items[0] is the only pane; PaneShowsTheCatalogueFieldsWithIcons checks that with
			// Single.
			_tree = (UserControlObjectTree)_addIn.CustomTaskPaneCollection.Items[0].Control;
		}

		public void Dispose()
		{
			_excel.Quit();
			Directory.Delete(_folder, true);
		}

		/// <summary>
		/// Searches every level of the tree depth-first for the node whose SourceControl tag has
		/// this bookmark; First throws when there is none.
		/// </summary>
		TreeNode Node(string bookmark) => _tree.Tree.Nodes.Cast<TreeNode>().SelectMany(Flatten).First(n => (n.Tag as SourceControl)?.Bookmark == bookmark);
		static IEnumerable<TreeNode> Flatten(TreeNode n) => new[] { n }.Concat(n.Nodes.Cast<TreeNode>().SelectMany(Flatten));
		Excel.Workbook Book => _excel.ActiveWorkbook;

		/// <summary>Drops the node at the active cell; modal dialogs get the answer, message boxes are recorded and closed.</summary>
		List<string> Drop(string node, int row, int column, Action<Form> dialog = null)
		{
			// The cell is selected first because the tests expect the field to land on the active
			// cell.
			Book.ActiveSheet.Cells[row, column].Select();
			var texts = new List<string>();
			// DropNode blocks while a dialog or message box is open, but their modal loops still
			// dispatch WinForms timer ticks, so the timer can answer them every 50 ms on the same
			// thread.
			using (var timer = new Timer { Interval = 50 })
			{
				timer.Tick += (s, e) =>
				{
					// ToList copies the open modal forms before any are closed, so closing one
					// does not change the collection being walked.
					foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
					{
						if (f.GetType().Name == "MessageBoxForm")
						{
							// The message box's private string fields are joined with " | ", so a
							// test can look for its text with Contains.
							texts.Add(string.Join(" | ", f.GetType().GetFields(BindingFlags.Instance | BindingFlags.NonPublic).Where(x => x.FieldType == typeof(string)).Select(x => (string)x.GetValue(f))));
							f.Close();
						}
						else dialog?.Invoke(f);
					}
				};
				timer.Start();
				_tree.DropNode(Node(node), Point.Empty);
			}
			// The list is empty when no message box appeared, which is what Assert.Empty checks.
			return texts;
		}

		[Fact]
		public void PaneShowsTheCatalogueFieldsWithIcons()
		{
			var pane = _addIn.CustomTaskPaneCollection.Items.Single();
			Assert.True(pane.Visible);
			Assert.Equal(MsoCTPDockPosition.msoCTPDockPositionRight, pane.DockPosition);
			Assert.Equal("Template Designer", pane.Title);
			Assert.Equal("format-text", Node("FirstName").ImageKey);
			Assert.Equal("Table", Node("sfrOrders").ImageKey);
		}

		[Fact]
		public void DroppedFieldNamesTheCellAndASecondDropWritesAFormula()
		{
			Assert.Empty(Drop("FirstName", 2, 3));
			// Row 2, column 3 is $C$2, the cell the field's name must refer to.
			Assert.Equal("$C$2", Book.Names.Item("FirstName", Type.Missing, Type.Missing).RefersToRange.Address);
			Assert.Empty(Drop("FirstName", 5, 1));
			// The field is already named, so the second drop writes a formula that refers to that
			// name.
			Assert.Equal("=FirstName", Book.ActiveSheet.Cells[5, 1].Formula);
		}

		[Fact]
		public void ListBecomesOneNamedCellAndASecondListDropIsRefused()
		{
			Assert.Empty(Drop("Interests", 1, 1));
			Assert.Contains("Adding the same list multiple times in the same document is not supported", Drop("Interests", 3, 1).Single());
		}

		[Fact]
		public void TableAsksForColumnsAndWritesANamedBorderedHeaderRow()
		{
			// Cancelling the columns adds nothing, so the table can be dropped afterwards.
			Assert.Empty(Drop("sfrOrders", 4, 2, dialog => dialog.Close()));
			// OK keeps both columns, since every column starts checked. Starting at row 4, column
			// 2 (B4), two columns give the header B4:C4, and Amount, the second column, is named
			// at C4.
			Assert.Empty(Drop("sfrOrders", 4, 2, dialog => ((DialogFields)dialog).ButtonOK.PerformClick()));
			Excel.Range header = Book.Names.Item("sfrOrders", Type.Missing, Type.Missing).RefersToRange;
			Assert.Equal("$B$4:$C$4", header.Address);
			Assert.Equal("Order date", header.Cells[1, 1].Value2);
			Assert.Equal("1", header.Borders.LineStyle);
			Assert.Equal("$C$4", Book.Names.Item("sfrOrdersAmount", Type.Missing, Type.Missing).RefersToRange.Address);
		}

		[Fact]
		public void FreeLicenceRefusesTheEleventhField()
		{
			// Nine bookmarks and names already exist, so FirstName is the tenth field and is
			// accepted, while Interests would be the eleventh and is refused.
			Connect.HasLicenseKey = false;
			Connect.RootBookmarks.AddRange(Enumerable.Range(1, 9).Select(i => "Field" + i));
			for (int i = 1; i <= 9; i++)
				Book.Names.Add("Field" + i, Book.ActiveSheet.Cells[10 + i, 1], null, null, null, null, null, null, null, null, null);
			Assert.Empty(Drop("FirstName", 1, 1));
			// Only the first 40 characters of LimitMessage are matched against the recorded text.
			Assert.Contains(Connect.LimitMessage.Substring(0, 40), Drop("Interests", 2, 1).Single());
		}

		[Fact]
		public void SaveAndCloseWriteTheResultFile()
		{
			Drop("sfrOrders", 4, 3, dialog => ((DialogFields)dialog).ButtonOK.PerformClick());
			Drop("FirstName", 1, 1);
			string template = Path.Combine(_folder, "Letter.xltx");
			Book.SaveAs(template);
			Book.Save();
			_excel.Quit();
			// The expected lines are the template's path, then the table as its bookmark and
			// column names, then the field.
			Assert.Equal(new[] { template, "sfrOrders,OrderDate,Amount", "FirstName" }, File.ReadAllLines(_resultFile));
		}

		[Fact]
		public void ClosingANewTemplateWithoutSavingWritesAnEmptyResultFile()
		{
			Drop("FirstName", 1, 1);
			_excel.Quit();
			// The file still exists after Quit but is empty, because this new template was never
			// saved.
			Assert.Equal(0, new FileInfo(_resultFile).Length);
		}

		[Fact]
		public void EditingTheSavedTemplateInANewExcelReportsItsFieldsOnClose()
		{
			Drop("FirstName", 1, 1);
			string template = Path.Combine(_folder, "Letter.xltx");
			Book.SaveAs(template);
			_excel.Quit();

			// Another saved workbook, closed after the template, leaves the template's result.
			string other = Path.Combine(_folder, "Other.xltx");
			File.Copy(template, other);
			var excel = new Excel.Application();
			Excel.Workbook book = excel.Workbooks.Open(template);
			object progId = "ExcelTemplateDesigner.Connect";
			COMAddIn addIn = excel.COMAddIns.Item(ref progId);
			addIn.Connect = true;
			var designer = (Connect)addIn.Object;
			string resultFile = Path.Combine(_folder, "edit.tmp");
			designer.AddParameter("TempFile", resultFile);
			designer.AddParameter("XML", Catalogue);
			designer.AddParameter("HasLicenseKey", "1");
			designer.ShowTaskPane();
			// Saved = true marks the template as unchanged, so Quit does not ask to save it.
			book.Saved = true;
			excel.Workbooks.Open(other);
			excel.Quit();
			Assert.Equal(new[] { template, "FirstName" }, File.ReadAllLines(resultFile));
		}
	}
}
