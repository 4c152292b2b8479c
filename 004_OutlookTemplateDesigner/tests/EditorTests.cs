/*
 * Each test opens a fresh two-paragraph page, with a single-argument MainForm and no catalogue,
 * and shows it. Text is selected through mshtml text ranges, and the form's private tool strip
 * items are pressed through the base class's reflection helpers. The tests then check the buttons'
 * Checked or Enabled state, the body HTML, or the file written by Save. Modal dialogs are answered
 * through Dialog, which the base class timer calls.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using mshtml;
using Xunit;

namespace OutlookTemplateDesigner.Tests
{
	/// <summary>
	/// The editing commands through the form's buttons and menus, on one page.
	/// </summary>
	public class EditorTests : Designer
	{
		readonly string _file;

		public EditorTests()
		{
			// With a single file argument the page is edited in place, so Saved reads the result
			// back from _file.
			_file = Write("page.html", "<html><body><p>Hello world</p><p>Second line</p></body></html>");
			Form = new MainForm(new[] { _file });
			Show();
		}

		HtmlEditor Editor => Form.HtmlEditor;

		void Select(string text)
		{
			// Starting collapsed at the start of the body makes findText pick the first
			// occurrence. For example, "line" is found in the second paragraph only.
			var range = (IHTMLTxtRange)Editor.document.selection.createRange();
			range.moveToElementText(Editor.document.body);
			range.collapse(true);
			Assert.True(range.findText(text));
			range.select();
		}

		bool Checked(string button) => Field<ToolStripButton>(button).Checked;

		/// <summary>
		/// Fills the dialog's text boxes in order and presses OK.
		/// </summary>
		void Answer(params string[] values)
		{
			// The text boxes are filled in their control order. If there are more values than
			// boxes, indexing throws inside the timer tick.
			Dialog = f =>
			{
				var boxes = f.Controls.OfType<TextBox>().ToList();
				for (int i = 0; i < values.Length; i++) boxes[i].Text = values[i];
				// Cleared before the click so that later ticks, and the next dialog, do not get
				// these answers again.
				Dialog = null;
				((Button)f.AcceptButton).PerformClick();
			};
		}

		string Saved()
		{
			// Each call saves the editor and rewrites the file, so one test can check it several
			// times.
			Click("toolStripButtonSave");
			return File.ReadAllText(_file);
		}

		[Fact]
		public void CharacterFormatsApplyToTheSelectionAndTheButtonsFollowIt()
		{
			Select("world");
			Click("toolStripButtonFontBold");
			Assert.True(Checked("toolStripButtonFontBold"));
			Click("toolStripButtonFontItalic");
			Click("toolStripButtonFontUnderline");
			Click("toolStripButtonFontStrikeThrough");
			Click("toolStripButtonFontSuperscript");
			// The nesting follows the click order: bold, which was clicked first, is the outermost
			// element.
			Assert.Contains("<p>Hello <b><i><u><strike><sup>world</sup></strike></u></i></b></p>", Saved());
			Assert.True(Checked("toolStripButtonFontItalic") && Checked("toolStripButtonFontSuperscript"));
			Assert.False(Checked("toolStripButtonFontSubscript"));

			Click("toolStripButtonFontBold");
			Assert.False(Checked("toolStripButtonFontBold"));
			Select("Second");
			// The buttons follow the new selection, so italic shows unchecked on the plain word.
			Assert.False(Checked("toolStripButtonFontItalic"));
			Click("toolStripButtonFontSubscript");
			Select("world");
			// Clear removes what is left on "world", which is why the next save shows it plain.
			Click("toolStripButtonClear");
			Assert.Contains("<p>Hello world</p><p><sub>Second</sub> line</p>", Saved());
		}

		[Fact]
		public void FontsColoursStylesAlignmentIndentAndListsChangeTheParagraphs()
		{
			var fontInfo = Field<FontInfo>("controlFontInfo");
			Select("world");
			// The style previews take the page's font, also one not installed here.
			var style = Field<ToolStripDropDownButton>("toolStripDropDownButtonStyle");
			style.ShowDropDown();
			Assert.Equal(24F, Field<ToolStripMenuItem>("toolStripMenuItemH1").Font.Size);
			style.HideDropDown();
			string font = fontInfo.FontNameSelector.Items.Cast<string>().First();
			fontInfo.FontNameSelector.SelectedItem = font;
			// Index 4 becomes size 5 and the increase adds size 6. The expected HTML keeps both as
			// nested font elements.
			fontInfo.FontSizeSelector.SelectedIndex = 4;
			Click("toolStripButtonFontIncrease");
			Assert.Equal(5, fontInfo.FontSizeSelector.SelectedIndex);
			var foreColor = Field<ToolStripColorPicker>("toolStripColorPickerForeColor");
			foreColor.Color = Color.Red;
			foreColor.PerformButtonClick();
			// The colours are compared by ARGB, because a named Color and a colour read back from
			// its value are not equal with ==.
			Assert.Equal(Color.Red.ToArgb(), Editor.GetFontColor().ToArgb());
			Assert.Contains("<p>Hello <font face=\"" + font + "\"><font size=\"5\"><font size=\"6\"><font color=\"Red\">world</font></font></font></font></p>", Saved());

			Field<ToolStripMenuItem>("toolStripMenuItemH1").PerformClick();
			Click("toolStripButtonJustifyCenter");
			Select("Second");
			Click("toolStripButtonIndent");
			Click("toolStripButtonUnorderedList");
			Assert.Contains("<h1 align=\"center\">Hello", Saved());
			// The indent becomes a blockquote around the list.
			Assert.Contains("<blockquote><ul><li>Second line</li></ul></blockquote>", Saved());
			Click("toolStripButtonUnorderedList");
			Click("toolStripButtonOutdent");
			// The second list and outdent clicks undo the first ones, so the paragraph comes back.
			Assert.Contains("</h1><p>Second line</p></body>", Saved());
		}

		[Fact]
		public void TablesRulesLinksAndBookmarksAreInserted()
		{
			Select("Second");
			var grid = ((ToolStripTableSizeSelector)Field<ToolStripDropDownButton>("toolStripDropDownButtonTable").DropDown).Selector;
			// OnMouseClick is protected, so it is called by reflection at (40, 20). The test
			// expects a two-row table from it.
			typeof(Control).GetMethod("OnMouseClick", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(grid, new object[] { new MouseEventArgs(MouseButtons.Left, 1, 40, 20, 0) });
			Assert.Equal(2, ((IHTMLTable)Editor.document.getElementsByTagName("table").item(0)).rows.length);
			Answer("1", "4");
			// Opens the table dialog, which Answer fills with "1" and "4". The test then expects a
			// one-row table of four cells.
			Field<ToolStripDropDownButton>("toolStripDropDownButtonTable").DropDownItems.Cast<ToolStripItem>().Single(i => (string)i.Tag == "InsertTable").PerformClick();
			Click("toolStripButtonInsertLine");
			// The grid's table comes first in the document and the dialog's table second.
			Assert.Equal(new[] { 2, 1 }, Editor.document.getElementsByTagName("table").Cast<IHTMLTable>().Select(t => t.rows.length));
			// The tables and the rule stand where the selected "Second" was.
			Assert.Contains("<td>&nbsp;</td><td>&nbsp;</td><td>&nbsp;</td><td>&nbsp;</td></tr></tbody></table><hr> line", Saved());

			Select("Hello");
			Answer("top");
			Click("toolStripButtonInsertBookmark");
			Select("line");
			Answer("http://example.org/");
			Field<ToolStripMenuItem>("toolStripMenuItemHyperlink").PerformClick();
			var link = Field<ToolStripDropDownButton>("toolStripSplitButtonHyperlink");
			link.ShowDropDown();
			// The drop-down is opened and closed before the bookmark submenu is read.
			// DropDownItems[0] is expected to be the bookmark "top" inserted above.
			link.HideDropDown();
			Select("world");
			Field<ToolStripMenuItem>("toolStripMenuItemToBookmark").DropDownItems[0].PerformClick();
			string saved = Saved();
			Assert.Contains("<p><a name=\"top\">Hello</a> <a href=\"#top\">world</a></p>", saved);
			Assert.Contains("<hr> <a href=\"http://example.org/\">line</a>", saved);
			Select("line");
			// Removing the link keeps its text.
			Click("toolStripButtonRemoveLink");
			Assert.Contains("<hr> line", Saved());
		}

		[Fact]
		public void CutCopyAndPasteGoThroughTheClipboard()
		{
			Select("Hello ");
			Click("toolStripButtonCut");
			Select("line");
			Click("toolStripButtonPaste");
			Click("toolStripButtonSelectAll");
			Click("toolStripButtonCopy");
			// Trace: the cut leaves "world", and pasting over "line" gives "Second Hello ". The
			// copied text joins the paragraphs without a separator.
			Assert.Equal("worldSecond Hello ", Clipboard.GetText());
			Assert.Equal("<p>world</p><p>Second Hello </p>", Editor.BodyInnerHTML);
		}

		[Fact]
		public void FindReplaceUndoAndRedo()
		{
			// A freshly opened document has nothing to undo.
			Assert.False(Field<ToolStripButton>("toolStripButtonUndo").Enabled);
			Dialog = f =>
			{
				var find = (FindReplaceForm)f;
				find.TextFind.Text = "line";
				find.ButtonFindNext.PerformClick();
				find.ButtonClose.PerformClick();
			};
			Click("toolStripButtonFind");
			Assert.Equal("line", ((IHTMLTxtRange)Editor.document.selection.createRange()).text);
			Dialog = f =>
			{
				var replace = (FindReplaceForm)f;
				replace.TextFind.Text = "o";
				replace.TextReplace.Text = "0";
				replace.CheckCase.Checked = true;
				replace.ButtonReplaceAll.PerformClick();
				// Case is matched, so the three lowercase o's in "Hello", "world" and "Second" are
				// replaced.
				Assert.Equal("3 replaced.", replace.LabelResult.Text);
				replace.ButtonClose.PerformClick();
			};
			Click("toolStripButtonReplace");
			Assert.Equal("<p>Hell0 w0rld</p><p>Sec0nd line</p>", Editor.BodyInnerHTML);
			Assert.True(Field<ToolStripButton>("toolStripButtonUndo").Enabled);

			Click("toolStripButtonUndo");
			// A single undo restores only "Second", so the replacements are undone one at a time.
			Assert.Equal("<p>Hell0 w0rld</p><p>Second line</p>", Editor.BodyInnerHTML);
			Assert.True(Field<ToolStripButton>("toolStripButtonRedo").Enabled);
			Click("toolStripButtonRedo");
			Assert.Equal("<p>Hell0 w0rld</p><p>Sec0nd line</p>", Editor.BodyInnerHTML);
			// After the only undone step is redone, nothing is left to redo.
			Assert.False(Field<ToolStripButton>("toolStripButtonRedo").Enabled);

			// In the source view the buttons follow the source text's own steps.
			Click("toolStripButtonViewHTML");
			var source = Field<FastColoredTextBoxNS.FastColoredTextBox>("textBoxHTML");
			// In source view, appending a space is the only undo step, so a single undo disables
			// the button.
			source.Text += " ";
			Assert.True(Field<ToolStripButton>("toolStripButtonUndo").Enabled);
			Click("toolStripButtonUndo");
			Assert.False(Field<ToolStripButton>("toolStripButtonUndo").Enabled);
		}

		[Fact]
		public void ChosenSignatureIsPastedAtTheSelection()
		{
			// This test needs a caller-1 start, so the form built by the constructor is replaced.
			Form.Dispose();
			string folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Microsoft", "Signatures");
			Directory.CreateDirectory(folder);
			File.WriteAllText(Path.Combine(folder, "Mine.htm"), "<p>Kind regards</p>");
			Start("", Path.Combine(Folder, "Mail.html"), "", false, 1);
			Show();
			var signature = Field<ToolStripDropDownButton>("toolStripDropDownButtonSignature");
			Assert.True(signature.Enabled);
			// The menu item's text is the signature file's name without ".htm".
			var mine = signature.DropDownItems.Cast<ToolStripItem>().Single(i => i.Text == "Mine");
			// OnDropDownItemClicked is protected, so it is called by reflection, as a click on
			// "Mine" would be.
			typeof(ToolStripDropDownItem).GetMethod("OnDropDownItemClicked", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(signature, new object[] { new ToolStripItemClickedEventArgs(mine) });
			Assert.Equal("<p>Kind regards</p>", Editor.BodyInnerHTML);
			Directory.Delete(folder, true);
		}
	}
}
