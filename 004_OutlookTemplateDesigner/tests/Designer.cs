/*
 * Gives each test a fresh temporary folder, clears Program's static bookmark lists and state, and
 * starts MainForm either directly or through Start, which hands the catalogue over in a named
 * memory map. A 50 ms timer checks the open modal forms on every tick. It records and closes
 * message boxes into Messages and passes every other dialog to Dialog. The helpers reach
 * MainForm's private members by reflection and drop tree nodes straight through DropNode. Dispose
 * releases the timer, the form and the folder.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.MemoryMappedFiles;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;

namespace OutlookTemplateDesigner.Tests
{
	/// <summary>
	/// Starts the program's main form as 001 does (the catalogue in a named memory map, eight
	/// fields in one argument) and answers its dialogs.
	/// </summary>
	public class Designer : IDisposable
	{
		/// <summary>
		/// The sfrOrders columns are written as "name,caption,bookmark" entries split by
		/// semicolons, and the drop test expects them as cells in this order.
		/// </summary>
		internal const string Catalogue = "<Form n=\"frmCustomers\">" +
			"<Control n=\"FirstName\" ControlType=\"TextBox\" Icon=\"format-text\" Caption=\"First name\" Bookmark=\"FirstName\" />" +
			"<Control n=\"Interests\" ControlType=\"ListBox\" Icon=\"control-bulleted-list\" MultiSelect=\"1\" Bookmark=\"Interests\" />" +
			"<Control n=\"Active\" ControlType=\"CheckBox\" Icon=\"control-check-box\" Caption=\"Active customer\" Bookmark=\"Active\" />" +
			"<Control n=\"Photo\" ControlType=\"Attachment\" Icon=\"type-image\" Bookmark=\"Photo\" />" +
			"<Control n=\"Logo\" ControlType=\"TextBox\" Tag=\"PictureLocal\" Icon=\"type-image-local\" Bookmark=\"Logo\" />" +
			"<Control n=\"sfrOrders\" ControlType=\"Subform\" Icon=\"Table\" Caption=\"Orders\" Bookmark=\"sfrOrders\"><Columns><![CDATA[OrderDate,Order date,sfrOrdersOrderDate;Amount,Amount,sfrOrdersAmount]]></Columns></Control>" +
			"</Form>";

		/// <summary>
		/// A GUID makes the folder unique for each test instance, so tests never share templates or
		/// result files.
		/// </summary>
		internal readonly string Folder = Path.Combine(Path.GetTempPath(), "otd-" + Guid.NewGuid().ToString("N"));
		internal string ResultFile => Path.Combine(Folder, "result.tmp");
		internal MainForm Form;
		internal readonly List<string> Messages = new List<string>();
		/// <summary>
		/// Runs on each tick for as long as a non-message-box modal form stays open, so a handler
		/// that does not close its form runs again 50 ms later.
		/// </summary>
		internal Action<Form> Dialog;
		/// <summary>
		/// A Windows Forms timer ticks on the UI thread only while messages are pumped, for example
		/// inside a modal dialog's own loop.
		/// </summary>
		readonly Timer _timer = new Timer { Interval = 50 };

		public Designer()
		{
			Directory.CreateDirectory(Folder);
			// These lists are static and live for the whole test process. Clearing them keeps one
			// test's catalogue out of the next test's assertions.
			Program.RootBookmarks.Clear();
			Program.TableBookmarks.Clear();
			Program.ColumnBookmarks.Clear();
			Program.ImageBookmarks.Clear();
			Program.CheckBoxBookmarks.Clear();
			Program.Tables.Clear();
			Program.ColumnControls.Clear();
			Program.Caller = Program.CallerId.Unknown;
			Program.DroppedControl = null;
			Program.Command = null;
			// Modal dialogs get the test's answer; message boxes are recorded and closed.
			_timer.Tick += (s, e) =>
			{
				// ToList takes a copy first, because closing a form changes OpenForms during the
				// loop.
				foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
				{
					if (f.GetType().Name == "MessageBoxForm")
					{
						// Every private string field of the box is joined with " | ", so tests
						// match the shown text with Contains.
						Messages.Add(string.Join(" | ", f.GetType().GetFields(BindingFlags.Instance | BindingFlags.NonPublic).Where(x => x.FieldType == typeof(string)).Select(x => (string)x.GetValue(f))));
						f.Close();
					}
					else Dialog?.Invoke(f);
				}
			};
			_timer.Start();
		}

		public void Dispose()
		{
			_timer.Dispose();
			// A test may already have disposed the form, as the hidden start does.
			if (Form != null && !Form.IsDisposed) Form.Dispose();
			Directory.Delete(Folder, true);
		}

		internal string Write(string name, string html)
		{
			string path = Path.Combine(Folder, name);
			File.WriteAllText(path, html);
			return path;
		}

		/// <summary>
		/// The eight-field start: existing template, default template, result file, based-on
		/// file, map name, map size, hide, caller.
		/// </summary>
		internal MainForm Start(string existing, string defaultTemplate, string basedOn, bool hide, int caller, string catalogue = Catalogue)
		{
			string mapName = "otd" + Guid.NewGuid().ToString("N");
			byte[] bytes = Encoding.UTF8.GetBytes(catalogue);
			// The map exists only inside this using block, so MainForm's constructor must read the
			// catalogue before it returns.
			using (var map = MemoryMappedFile.CreateNew(mapName, bytes.Length))
			{
				using (var stream = map.CreateViewStream()) stream.Write(bytes, 0, bytes.Length);
				// All fields are joined into a single argument. For example, an empty existing
				// template with hide false and caller 1 gives
				// ";<template>;<result>;<based>;otd…;<byte count>;;1".
				Form = new MainForm(new[] { string.Join(";", existing, defaultTemplate, ResultFile, basedOn, mapName, bytes.Length, hide ? "1" : "", caller) });
			}
			return Form;
		}

		/// <summary>
		/// GetField returns null for an unknown name, so a misspelt field fails here with a null
		/// reference.
		/// </summary>
		internal T Field<T>(string name) => (T)typeof(MainForm).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(Form);

		internal UserControlObjectTree Tree => Field<UserControlObjectTree>("ObjectTree");

		/// <summary>
		/// Searches every level of the tree depth-first. Nodes whose Tag is not a SourceControl are
		/// passed over, and First throws when no node carries the bookmark.
		/// </summary>
		internal TreeNode Node(string bookmark) => Tree.Tree.Nodes.Cast<TreeNode>().SelectMany(Flatten).First(n => (n.Tag as SourceControl)?.Bookmark == bookmark);

		static IEnumerable<TreeNode> Flatten(TreeNode n) => new[] { n }.Concat(n.Nodes.Cast<TreeNode>().SelectMany(Flatten));

		internal void Drop(string bookmark) => Tree.DropNode(Node(bookmark));

		/// <summary>
		/// Puts the caret at the end of the document, as a click there would.
		/// </summary>
		internal void CaretToEnd()
		{
			// The range spans the whole body, then collapse(false) moves it to the end, and select
			// makes it the editor's selection.
			var range = (mshtml.IHTMLTxtRange)Form.HtmlEditor.document.selection.createRange();
			range.moveToElementText(Form.HtmlEditor.document.body);
			range.collapse(false);
			range.select();
		}

		internal string Body => Form.HtmlEditor.BodyInnerHTML;

		/// <summary>
		/// Shows the form and lets its Load run.
		/// </summary>
		internal void Show()
		{
			Form.Show();
			// DoEvents runs the queued messages, so Load and the first layout finish before the
			// test goes on.
			Application.DoEvents();
		}

		internal void Click(string button) => Field<ToolStripItem>(button).PerformClick();
	}
}
