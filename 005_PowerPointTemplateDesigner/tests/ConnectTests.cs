/*
 * Drives the PowerPoint add-in end to end through COM. For each test, the constructor starts
 * PowerPoint with one empty presentation, connects the add-in by its ProgId, and passes the result
 * file, new-template flag, field catalogue and licence flag through AddParameter. It then shows
 * the task pane and keeps the pane's object tree. Tests drop tree nodes onto the first slide
 * through Drop, which answers or records any modal dialogs the drop opens, and then inspect the
 * resulting shapes. Dispose quits PowerPoint and deletes the temporary folder.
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
using PowerPoint = Microsoft.Office.Interop.PowerPoint;

namespace PowerPointTemplateDesigner.Tests
{
	/// <summary>
	/// The add-in as PowerPoint (the stand-in) and 001 drive it: connect, parameters, pane, drops
	/// onto the slide, save and close.
	/// </summary>
	public class ConnectTests : IDisposable
	{
		/// <summary>
		/// Five controls, one of each kind the drops use; the subform's Columns entries are
		/// separated by semicolons, and each has three comma-separated parts: the first goes to the
		/// table's Columns tag and the second becomes the header cell.
		/// </summary>
		const string Catalogue = "<Form n=\"frmCustomers\">" +
			"<Control n=\"FirstName\" ControlType=\"TextBox\" Icon=\"format-text\" Caption=\"First name\" Bookmark=\"FirstName\" />" +
			"<Control n=\"Active\" ControlType=\"CheckBox\" Icon=\"control-check-box\" Caption=\"Active\" Bookmark=\"Active\" />" +
			"<Control n=\"Interests\" ControlType=\"ListBox\" Icon=\"control-bulleted-list\" MultiSelect=\"1\" Caption=\"Interests\" Bookmark=\"Interests\" />" +
			"<Control n=\"Photo\" ControlType=\"Attachment\" Icon=\"type-image\" Tag=\"Picture\" Caption=\"Photo\" Width=\"80\" Height=\"60\" Bookmark=\"Photo\" />" +
			"<Control n=\"sfrOrders\" ControlType=\"Subform\" Icon=\"Table\" Caption=\"Orders\" Bookmark=\"sfrOrders\"><Columns><![CDATA[OrderDate,Order date,sfrOrdersOrderDate;Amount,Amount,sfrOrdersAmount]]></Columns></Control>" +
			"</Form>";

		/// <summary>
		/// xUnit builds a new instance for every test, so each test gets its own folder, which
		/// Dispose removes recursively.
		/// </summary>
		readonly string _folder = Path.Combine(Path.GetTempPath(), "pptd-" + Guid.NewGuid().ToString("N"));
		readonly PowerPoint.Application _powerPoint = new PowerPoint.Application();
		readonly string _resultFile;
		readonly Connect _addIn;
		readonly UserControlObjectTree _tree;

		public ConnectTests()
		{
			Directory.CreateDirectory(_folder);
			_resultFile = Path.Combine(_folder, "result.tmp");
			// The presentation starts with no slides until a test adds one, and the first test
			// relies on that.
			_powerPoint.Presentations.Add();
			object progId = "PowerPointTemplateDesigner.Connect";
			COMAddIn addIn = _powerPoint.COMAddIns.Item(ref progId);
			// Setting Connect loads the add-in, after which Object yields the Connect instance the
			// tests call directly.
			addIn.Connect = true;
			_addIn = (Connect)addIn.Object;
			_addIn.AddParameter("TempFile", _resultFile);
			_addIn.AddParameter("NewTemplate", "1");
			_addIn.AddParameter("XML", Catalogue);
			_addIn.AddParameter("HasLicenseKey", "1");
			// The pane is shown only after the parameters are set; the culture test relies on a
			// second ShowTaskPane reloading a changed catalogue.
			_addIn.ShowTaskPane();
			_tree = (UserControlObjectTree)_addIn.CustomTaskPaneCollection.Items[0].Control;
		}

		public void Dispose()
		{
			_powerPoint.Quit();
			Directory.Delete(_folder, true);
		}

		/// <summary>
		/// Searches the whole tree depth first by the Bookmark of the SourceControl in each node's
		/// Tag; First throws when nothing matches, so a wrong bookmark fails the test.
		/// </summary>
		TreeNode Node(string bookmark) => _tree.Tree.Nodes.Cast<TreeNode>().SelectMany(Flatten).First(n => (n.Tag as SourceControl)?.Bookmark == bookmark);
		static IEnumerable<TreeNode> Flatten(TreeNode n) => new[] { n }.Concat(n.Nodes.Cast<TreeNode>().SelectMany(Flatten));
		PowerPoint.Presentation Presentation => _powerPoint.ActivePresentation;
		/// <summary>
		/// Shape indexes are 1-based and new shapes are appended, so Shape(n) is the n-th shape
		/// dropped onto the first slide.
		/// </summary>
		PowerPoint.Shape Shape(int index) => Presentation.Slides[1].Shapes[index];

		/// <summary>Drops the node on the slide; modal dialogs get the answer, message boxes are recorded and closed.</summary>
		List<string> Drop(string node, Action<Form> dialog = null)
		{
			var texts = new List<string>();
			// The WinForms timer ticks through the UI message loop, which keeps running while a
			// dialog or message box shown by DropNode is modal, so the handler can close it and
			// let DropNode return.
			using (var timer = new Timer { Interval = 50 })
			{
				timer.Tick += (s, e) =>
				{
					// ToList takes a snapshot because closing a form changes Application.OpenForms
					// during the loop.
					foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
					{
						if (f.GetType().Name == "MessageBoxForm")
						{
							// Joins every private string field of the message box with " | ", so
							// callers assert with Contains on a substring rather than an exact
							// text.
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
		/// Clicks OK, so the dialog closes with whatever columns it had checked.
		/// </summary>
		static void OK(Form dialog) => ((DialogFields)dialog).ButtonOK.PerformClick();

		/// <summary>Chooses the shape in the host window's shape list, which puts the insertion point at the end of its text.</summary>
		void ChooseShape(int index)
		{
			_powerPoint.Visible = true;
			// Walks the single host window to the list box in the second panel of its split
			// container; SelectedIndex is 0-based, hence index - 1.
			Descendants(Application.OpenForms.OfType<HostWindow>().Single()).OfType<SplitContainer>().Single().Panel2.Controls.OfType<ListBox>().Single().SelectedIndex = index - 1;
		}
		static IEnumerable<Control> Descendants(Control c) => c.Controls.Cast<Control>().SelectMany(x => new[] { x }.Concat(Descendants(x)));

		[Fact]
		public void PaneShowsTheFieldsAndWithoutASlideADropIsRefused()
		{
			Assert.True(_addIn.CustomTaskPaneCollection.Items.Single().Visible);
			Assert.Equal("format-text", Node("FirstName").ImageKey);
			// Each field is listed in brackets once the catalogue has been loaded.
			Assert.Contains("[FirstName]", Connect.RootBookmarks);
			// With no slide, the drop is refused through a message box, which Drop returns as its
			// only text.
			Assert.Contains("No slide selected!", Drop("FirstName").Single());
		}

		[Fact]
		public void FieldsBecomeTextBoxesListsBulletsPicturesAndTablesOnTheSlide()
		{
			Presentation.Slides.Add(1, PowerPoint.PpSlideLayout.ppLayoutBlank);
			// An empty list means no message box appeared; each drop adds one shape, so shapes 1
			// to 5 follow the drop order.
			Assert.Empty(Drop("FirstName"));
			Assert.Equal("[FirstName]", Shape(1).TextFrame.TextRange.Text);
			Assert.Empty(Drop("Active"));
			Assert.Equal("[Active]\u2612 Active", Shape(2).TextFrame.TextRange.Text);
			Assert.Empty(Drop("Interests"));
			Assert.Equal(PowerPoint.PpBulletType.ppBulletUnnumbered, Shape(3).TextFrame.TextRange.ParagraphFormat.Bullet.Type);
			Assert.Empty(Drop("Photo"));
			Assert.Equal("Photo", Shape(4).AlternativeText);
			Assert.Equal(80, Shape(4).Width);
			// Cancelling the columns adds nothing, so the table can be dropped afterwards.
			Assert.Empty(Drop("sfrOrders", dialog => dialog.Close()));
			Assert.Empty(Drop("sfrOrders", OK));
			Assert.Equal("sfrOrders", Shape(5).Name);
			Assert.Equal("Order date", Shape(5).Table.Cell(1, 1).Shape.TextFrame.TextRange.Text);
			Assert.Equal("[sfrOrders]", Shape(5).Table.Cell(2, 1).Shape.TextFrame.TextRange.Text);
			Assert.Equal("OrderDate,Amount", Shape(5).Tags["Columns"]);
			// A second accepted drop of the same subform is refused and adds no shape.
			Assert.Contains("Adding the same table multiple times in the same document is not supported", Drop("sfrOrders", OK).Single());
		}

		[Fact]
		public void ListDroppedIntoABulletedListUnderAHeadingBecomesItsNextEntry()
		{
			Presentation.Slides.Add(1, PowerPoint.PpSlideLayout.ppLayoutBlank);
			Drop("FirstName");
			var text = Shape(1).TextFrame.TextRange;
			text.Text = "Interests\rBooks\rMusic";
			text.Paragraphs[2].ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletUnnumbered;
			text.Paragraphs[3].ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletUnnumbered;
			// Choosing the shape puts the insertion point after Music, so the list drop appends a
			// fourth, bulleted paragraph instead of a new shape.
			ChooseShape(1);
			Assert.Empty(Drop("Interests"));
			text = Shape(1).TextFrame.TextRange;
			Assert.Equal("Interests\rBooks\rMusic\r[Interests]", text.Text);
			Assert.Equal(PowerPoint.PpBulletType.ppBulletUnnumbered, text.Paragraphs[4].ParagraphFormat.Bullet.Type);
		}

		[Fact]
		public void PictureSizeOfTheCatalogueIsReadAlikeInEveryCulture()
		{
			var culture = System.Threading.Thread.CurrentThread.CurrentCulture;
			// Under de-DE the decimal separator is a comma, so 80.5 is expected only if the
			// catalogue's Width is read independently of the culture.
			System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("de-DE");
			try
			{
				_addIn.AddParameter("XML", Catalogue.Replace("Width=\"80\"", "Width=\"80.5\""));
				_addIn.ShowTaskPane();
				Presentation.Slides.Add(1, PowerPoint.PpSlideLayout.ppLayoutBlank);
				Assert.Empty(Drop("Photo"));
				Assert.Equal(80.5f, Shape(1).Width);
			}
			finally
			{
				// Restores the culture even when an assertion fails, so later tests on this thread
				// are unaffected.
				System.Threading.Thread.CurrentThread.CurrentCulture = culture;
			}
		}

		[Fact]
		public void ArgumentsKeepASeparateValueThatHoldsAnEqualsSign()
		{
			// The separate value holds an = but must stay whole, and the trailing bare key becomes
			// a switch with the value "true".
			var arguments = new Arguments(new[] { "-XML", "<Form n=\"f\"/>", "-HasLicenseKey" });
			Assert.Equal("<Form n=\"f\"/>", arguments["XML"]);
			Assert.Equal("true", arguments["HasLicenseKey"]);
		}

		[Fact]
		public void SaveAndCloseWriteTheFieldsFoundInTextCellsAndAlternativeTextOnce()
		{
			Presentation.Slides.Add(1, PowerPoint.PpSlideLayout.ppLayoutBlank);
			Drop("FirstName");
			Drop("Photo");
			Drop("sfrOrders", OK);
			// FirstName appears twice and once more in another case; the result must still list it
			// once.
			Shape(1).TextFrame.TextRange.Text = "Dear [firstname] [FirstName]";
			string template = Path.Combine(_folder, "Slides.potx");
			Presentation.SaveAs(template);
			Presentation.Save();
			// Quitting ends the add-in's connection before the file is read; the expected lines
			// are the saved path, each field once, then the table with its column names.
			_powerPoint.Quit();
			Assert.Equal(new[] { template, "FirstName", "Photo", "sfrOrders,OrderDate,Amount" }, File.ReadAllLines(_resultFile));
		}
	}
}
