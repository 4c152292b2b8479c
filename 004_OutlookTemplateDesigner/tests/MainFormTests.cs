/*
 * Drives MainForm through each kind of start: no argument, a single file, and the eight-field
 * start of Start with caller 1 or 0, hidden or shown. The tests check the window title, the tree,
 * the editor body, the result file's lines and the messages the base class timer records. Fields
 * are dropped straight through DropNode rather than by dragging. Program's static lists are
 * cleared in the base constructor, so assertions on them see only this test's catalogue.
 */
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace OutlookTemplateDesigner.Tests
{
	/// <summary>
	/// The program's starts and its field jobs: tree, drops, source view, save and result file.
	/// </summary>
	public class MainFormTests : Designer
	{
		[Fact]
		public void NoArgumentIsAnEmptyEditorAndOneFileIsEditedWithoutTreeOrResult()
		{
			Form = new MainForm(new string[0]);
			// With no argument the second panel, which holds the tree, is expected to be
			// collapsed, and Output to be null.
			Assert.True(Field<SplitContainer>("splitContainer").Panel2Collapsed);
			Assert.Equal("", Body.Trim());
			Assert.Null(Form.Output);
			Form.Dispose();

			string file = Write("page.html", "<html><body><p>Hello</p></body></html>");
			Form = new MainForm(new[] { file });
			Show();
			Assert.True(Field<SplitContainer>("splitContainer").Panel2Collapsed);
			Assert.Equal("<p>Hello</p>", Body);
			Assert.Equal(file, Form.HtmlEditor.FileName);
			Form.Close();
			Assert.Empty(Messages);
			// A single-file session writes no result file.
			Assert.False(File.Exists(ResultFile));
		}

		[Fact]
		public void MailTemplateShowsTheCatalogueWithPicturesAndSignatures()
		{
			string based = Write("EmailBody.html", "<html><body><p></p></body></html>");
			Start("", Path.Combine(Folder, "Letter.html"), based, false, 1);
			Assert.Equal("Outlook Email HTML Body Template Designer - " + Path.Combine(Folder, "Letter.html"), Form.Text);
			Show();
			Assert.True(Field<ToolStrip>("toolStripInsertSignature").Visible);
			// Caller 1 lists all six catalogue fields in catalogue order.
			Assert.Equal(new[] { "FirstName", "Interests", "Active", "Photo", "Logo", "sfrOrders" }, Tree.Tree.Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Text));
			Assert.Equal("format-text", Node("FirstName").ImageKey);
			Assert.Equal(Path.Combine(Folder, "Letter.html"), Form.HtmlEditor.FileName);
		}

		[Fact]
		public void WebTemplateLeavesOutAttachmentsAndLocalPictures()
		{
			Start("", Path.Combine(Folder, "Page.html"), "", false, 0);
			Assert.Equal("HTML Template Designer - " + Path.Combine(Folder, "Page.html"), Form.Text);
			// Caller 0 leaves out Photo, an Attachment, and Logo, tagged PictureLocal.
			Assert.Equal(new[] { "FirstName", "Interests", "Active", "sfrOrders" }, Tree.Tree.Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Text));
			Assert.Equal("", Body);
		}

		[Fact]
		public void HiddenStartReadsAnExistingTemplateAndWritesItsFields()
		{
			string template = Write("Letter.html", "<html><body><p>Dear [FirstName] [Unknown],</p><p><input id=Active type=checkbox checked>&nbsp;Active</p>" +
				"<table id=sfrOrders><tr><td id=sfrOrdersAmount>Amount</td><td id=other>x</td><td id=sfrOrdersOrderDate>Date</td></tr><tr><td></td></tr></table><p>[FirstName]</p></body></html>");
			Start(template, "", "", true, 1);
			Show();
			// With hide set, the form is expected to dispose itself while it is being shown.
			Assert.True(Form.IsDisposed);
			// Trace: the template path comes first, then the table followed by its columns in
			// document order. That gives Amount before OrderDate, and the cell with id "other" is
			// not listed. Then come Active and a single FirstName, although it appears twice;
			// [Unknown] is not listed.
			Assert.Equal(new[] { template, "sfrOrders,Amount,OrderDate", "Active", "FirstName" }, File.ReadAllLines(ResultFile));
		}

		[Fact]
		public void DroppedFieldsBecomePlaceholdersListsPicturesCheckBoxesAndTables()
		{
			Start("", Path.Combine(Folder, "Letter.html"), "", false, 1);
			Show();
			Drop("Interests");
			// Both Interests placeholders are expected as items of one list.
			Drop("Interests");
			// Moving the caret to the end keeps FirstName out of the list item.
			CaretToEnd();
			Drop("FirstName");
			// OK keeps every column checked, and the columns come back in catalogue order, so
			// OrderDate comes before Amount.
			Dialog = f => ((DialogFields)f).ButtonOK.PerformClick();
			Drop("sfrOrders");
			Drop("Active");
			Drop("Photo");
			string body = Body;
			Assert.StartsWith("<ul><li>[Interests]</li><li>[Interests]</li></ul>[FirstName]<table", body);
			var table = (mshtml.IHTMLTable)Form.HtmlEditor.GetElementById("sfrOrders");
			Assert.Equal(2, table.rows.length);
			Assert.Contains("<td id=\"sfrOrdersOrderDate\">Order date</td><td id=\"sfrOrdersAmount\">Amount</td>", body);
			Assert.Contains("<input id=Active type=checkbox checked>&nbsp;Active customer", body);
			Assert.Contains("dummy-image.png\" id=Photo>", body);

			Drop("sfrOrders");
			// A second drop of the same table is expected to give exactly one message.
			Assert.Contains("Adding the same table multiple times in the same document is not supported", Messages.Single());
		}

		[Fact]
		public void SourceViewShowsTheDocumentAndSwitchingBackParsesIt()
		{
			Start("", Path.Combine(Folder, "Letter.html"), Write("base.html", "<html><head><title>T</title></head><body><p>Hi</p></body></html>"), false, 0);
			Show();
			Click("toolStripButtonViewHTML");
			var source = Field<FastColoredTextBoxNS.FastColoredTextBox>("textBoxHTML");
			Assert.True(source.Visible);
			// The source view holds the whole document, head included, while Body holds only the
			// body's content.
			Assert.Equal("<html><head><title>T</title></head><body><p>Hi</p></body></html>", source.Text);
			source.Text = source.Text.Replace("Hi", "Hello [FirstName]");
			Click("toolStripButtonViewHTML");
			Assert.False(source.Visible);
			Assert.Equal("<p>Hello [FirstName]</p>", Body);
		}

		[Fact]
		public void SaveWritesTheTemplateAndClosingWritesTheResultFile()
		{
			string template = Path.Combine(Folder, "Letter.html");
			Start("", template, Write("base.html", "<html><body><p></p></body></html>"), false, 1);
			Show();
			Drop("Active");
			Drop("FirstName");
			Click("toolStripButtonSave");
			Form.Close();
			Assert.Empty(Messages);
			Assert.Contains("[FirstName]", File.ReadAllText(template));
			// The result file is expected to list the template path and then the dropped fields.
			Assert.Equal(new[] { template, "Active", "FirstName" }, File.ReadAllLines(ResultFile));
		}

		[Fact]
		public void MissingTemplateIsReportedAndClosingWritesAnEmptyResult()
		{
			string template = Path.Combine(Folder, "gone.html");
			Start(template, "", "", false, 0);
			// The message box opens during the constructor. Its own modal loop pumps messages, so
			// the timer can record the message and close the box before Start returns.
			Assert.Contains("gone.html' not found!", Messages.Single());
			Show();
			Form.Close();
			// Closing after a missing template leaves the result file empty.
			Assert.Equal("", File.ReadAllText(ResultFile));

			// The rest of the start still runs: the editor takes drops and saves under that name.
			Start(template, "", "", false, 0);
			Show();
			Drop("FirstName");
			Click("toolStripButtonSave");
			Form.Close();
			Assert.Contains("[FirstName]", File.ReadAllText(template));
			Assert.Equal(new[] { template, "FirstName" }, File.ReadAllLines(ResultFile));
		}

		[Fact]
		public void ClosingAChangedDocumentAsksAndCancelKeepsItOpen()
		{
			Start("", Path.Combine(Folder, "Letter.html"), "", false, 0);
			Show();
			Drop("FirstName");
			// With Dialog null, only the save question appears, and the timer records it and
			// closes it. The test expects the form to stay open afterwards.
			Dialog = null;
			Form.Close();
			Assert.Contains("Do you want to save the changes?", Messages.Single());
			Assert.False(Form.IsDisposed);
		}
	
		[Fact]
		public void CatalogueRegistersBookmarksByKindAndOutputListsOnlyThose()
		{
			Start("", Path.Combine(Folder, "Letter.html"), "", false, 1, Catalogue.Replace("</Form>",
				"<Control n=\"Report\" ControlType=\"TextBox\" Tag=\"File\" Bookmark=\"Report\" /><Lines n=\"Lines\" Bookmark=\"Lines\"><Columns><![CDATA[Qty,Quantity,LinesQty]]></Columns></Lines></Form>"));
			Assert.Equal(new[] { "Photo", "Logo" }, Program.ImageBookmarks);
			Assert.Equal(new[] { "Active" }, Program.CheckBoxBookmarks);
			Assert.Equal(new[] { "sfrOrders", "Lines" }, Program.TableBookmarks);
			Assert.Equal(new[] { "sfrOrders" }, Program.Tables.Select(t => t.Bookmark));
			Assert.Equal(new[] { "sfrOrdersOrderDate", "sfrOrdersAmount", "LinesQty" }, Program.ColumnBookmarks);
			// Report is expected to be left out of the root bookmarks because of its File tag.
			Assert.DoesNotContain("Report", Program.RootBookmarks);

			// The duplicate Logo image, the unknown "Other" image, [Report], the empty [] and the
			// repeated [FirstName] test which entries FillOutput keeps.
			Form.HtmlEditor.SetSourceHTMLDocument("<img id=Logo><img id=Other><img id=Logo><p>[FirstName] [Report] [] [Lines] [FirstName]</p>");
			Form.Output.FillOutput(Form.HtmlEditor.document);
			Form.Output.WriteOutput();
			// Each name is expected once, in order of first appearance, and entries that are not
			// registered are left out.
			Assert.Equal(new[] { Path.Combine(Folder, "Letter.html"), "Logo", "FirstName", "Lines" }, File.ReadAllLines(ResultFile));
		}
	}
}
