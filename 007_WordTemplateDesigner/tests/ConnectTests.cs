/*
 * Drives the add-in end to end inside Word. Each test gets a new Word application with one
 * document and connects the add-in by its ProgID. It then passes a catalogue and parameters, shows
 * the task pane and drops tree nodes. The tests check the resulting bookmarks, the message boxes
 * and the result file written when the template is saved or Word quits. Drop is the helper they
 * share: it answers modal dialogs from a timer, so the synchronous drop can return.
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
using Word = Microsoft.Office.Interop.Word;

namespace WordTemplateDesigner.Tests
{
	/// <summary>
	/// The add-in as Word (the stand-in) and 001 drive it: connect, parameters, pane, drops at
	/// the selection, save and close.
	/// </summary>
	public class ConnectTests : IDisposable
	{
		/// <summary>
		/// Columns of the subform are separated by ';' and each is "name,caption,bookmark".
		/// OrderDate therefore has caption "Order date" and bookmark sfrOrdersOrderDate.
		/// </summary>
		const string Catalogue = "<Table n=\"Customers\">" +
			"<Control n=\"FirstName\" ControlType=\"TextBox\" Icon=\"format-text\" Caption=\"First name\" Bookmark=\"FirstName\" />" +
			"<Control n=\"Active\" ControlType=\"CheckBox\" Icon=\"control-check-box\" Caption=\"Active\" Bookmark=\"Active\" />" +
			"<Control n=\"Interests\" ControlType=\"ListBox\" Icon=\"control-bulleted-list\" MultiSelect=\"1\" Tag=\"Picture\" Caption=\"Interests\" Bookmark=\"Interests\" />" +
			"<Control n=\"sfrOrders\" ControlType=\"Subform\" Icon=\"Table\" Caption=\"Orders\" Bookmark=\"sfrOrders\"><Columns><![CDATA[OrderDate,Order date,sfrOrdersOrderDate;Amount,Amount,sfrOrdersAmount]]></Columns></Control>" +
			"</Table>";

		/// <summary>
		/// A new folder for each test instance. Dispose deletes it together with the result file.
		/// </summary>
		readonly string _folder = Path.Combine(Path.GetTempPath(), "wtd-" + Guid.NewGuid().ToString("N"));
		readonly Word.Application _word = new Word.Application();
		readonly string _resultFile;
		readonly Connect _addIn;
		readonly UserControlObjectTree _tree;

		public ConnectTests()
		{
			Directory.CreateDirectory(_folder);
			_resultFile = Path.Combine(_folder, "result.tmp");
			_word.Documents.Add();
			object progId = "WordTemplateDesigner.Connect";
			COMAddIn addIn = _word.COMAddIns.Item(ref progId);
			addIn.Connect = true;
			_addIn = (Connect)addIn.Object;
			// Parameters are given before ShowTaskPane, which loads the XML catalogue into the
			// tree.
			_addIn.AddParameter("TempFile", _resultFile);
			_addIn.AddParameter("NewTemplate", "1");
			_addIn.AddParameter("XML", Catalogue);
			_addIn.AddParameter("HasLicenseKey", "1");
			_addIn.ShowTaskPane();
			// The pane returns the control it was created with, so this is the tree the add-in
			// filled.
			_tree = (UserControlObjectTree)_addIn.CustomTaskPaneCollection.Items[0].Control;
		}

		public void Dispose()
		{
			_word.Quit();
			Directory.Delete(_folder, true);
		}

		/// <summary>
		/// Searches depth first and takes the first node whose SourceControl has that bookmark.
		/// First throws when none matches.
		/// </summary>
		TreeNode Node(string bookmark) => _tree.Tree.Nodes.Cast<TreeNode>().SelectMany(Flatten).First(n => (n.Tag as SourceControl)?.Bookmark == bookmark);
		static IEnumerable<TreeNode> Flatten(TreeNode n) => new[] { n }.Concat(n.Nodes.Cast<TreeNode>().SelectMany(Flatten));
		Word.Document Document => _word.ActiveDocument;
		string BookmarkText(string name) => Document.Bookmarks[name].Range.Text;

		/// <summary>Drops the node at the selection; modal dialogs get the answer, message boxes are recorded and closed.</summary>
		List<string> Drop(string node, Action<Form> dialog = null)
		{
			var texts = new List<string>();
			// DropNode blocks in a modal message box or dialog. This timer still ticks on the UI
			// thread while that runs, and every 50 ms it handles the modal forms that are open.
			using (var timer = new Timer { Interval = 50 })
			{
				timer.Tick += (s, e) =>
				{
					foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
					{
						if (f.GetType().Name == "MessageBoxForm")
						{
							// Records a message box's text by joining its private string fields
							// with " | ", then closes it so the drop can go on.
							texts.Add(string.Join(" | ", f.GetType().GetFields(BindingFlags.Instance | BindingFlags.NonPublic).Where(x => x.FieldType == typeof(string)).Select(x => (string)x.GetValue(f))));
							f.Close();
						}
						else dialog?.Invoke(f);
					}
				};
				timer.Start();
				_tree.DropNode(Node(node), Point.Empty);
			}
			return texts;
		}

		/// <summary>
		/// Accepts the column dialog with its initial choice. The table assertions below expect
		/// both catalogue columns in it.
		/// </summary>
		static void OK(Form dialog) => ((DialogFields)dialog).ButtonOK.PerformClick();

		[Fact]
		public void PaneShowsTheCatalogueWithSubformAsTableMultiselectAndTags()
		{
			var pane = _addIn.CustomTaskPaneCollection.Items.Single();
			Assert.True(pane.Visible);
			Assert.Equal("format-text", Node("FirstName").ImageKey);
			var table = (SourceControl)Node("sfrOrders").Tag;
			Assert.Equal("Table", table.ControlType);
			Assert.Equal(new[] { "OrderDate", "Amount" }, table.Columns.Select(c => c.Name));
			Assert.Equal("sfrOrdersAmount", table.Columns[1].Bookmark);
			var list = (SourceControl)Node("Interests").Tag;
			Assert.True(list.IsMultiSelectListBox);
			Assert.Equal("Picture", list.Tag);
			Assert.Contains("sfrOrders", Connect.TableBookmarks);

			// A column without a caption is still a column of its table.
			_addIn.AddParameter("XML", Catalogue.Replace("sfrOrdersAmount]]", "sfrOrdersAmount;Paid,,sfrOrdersPaid]]"));
			_addIn.ShowTaskPane();
			table = (SourceControl)Node("sfrOrders").Tag;
			Assert.Equal(new[] { "OrderDate", "Amount", "Paid" }, table.Columns.Select(c => c.Name));
			Assert.Equal(new[] { "Order date", "Amount", "" }, table.Columns.Select(c => c.Caption));
			Assert.Equal("sfrOrdersPaid", table.Columns[2].Bookmark);
		}

		[Fact]
		public void FieldsListsAndTablesBecomeBookmarksAtTheSelection()
		{
			Assert.Empty(Drop("FirstName"));
			Assert.Equal("[FirstName]", BookmarkText("FirstName"));
			Assert.Empty(Drop("Active"));
			Assert.Equal("\u2610", BookmarkText("Active"));
			Assert.Empty(Drop("Interests"));
			Assert.True(Document.Bookmarks["Interests"].Range.ListFormat.IsBulleted);
			Assert.Empty(Drop("sfrOrders", OK));
			Word.Table table = Document.Bookmarks["sfrOrders"].Range.Tables[1];
			Assert.Equal("Order date", table.Cell(1, 1).Range.Text);
			Assert.Equal("Amount", table.Cell(1, 2).Range.Text);
			// The fields follow one another because every drop moves the selection to the end of
			// what it inserted.
			Assert.Equal("[FirstName]\u2610 Active[Interests]\r", Document.Range().Text);
			// A second drop of the same table gives exactly one message box, and the table is not
			// added again.
			Assert.Contains("Adding the same table multiple times in the same document is not supported", Drop("sfrOrders", OK).Single());
		}

		[Fact]
		public void SaveAndCloseWriteTheResultFile()
		{
			Drop("FirstName");
			Drop("sfrOrders", OK);
			string template = Path.Combine(_folder, "Letter.dotx");
			Document.SaveAs(template);
			Document.Save();
			_word.Quit();
			// The expected lines are the saved template path, then each field bookmark, then each
			// table with its column names joined by commas.
			Assert.Equal(new[] { template, "FirstName", "sfrOrders,OrderDate,Amount" }, File.ReadAllLines(_resultFile));
		}

		[Fact]
		public void ClosingANewTemplateWithoutSavingWritesAnEmptyResultFile()
		{
			Drop("FirstName");
			_word.Quit();
			// With NewTemplate set to "1", quitting without saving still creates the result file,
			// but leaves it empty.
			Assert.Equal(0, new FileInfo(_resultFile).Length);
		}
	}
}
