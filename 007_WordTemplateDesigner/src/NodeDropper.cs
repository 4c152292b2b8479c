/*
 * Inserts a field chosen in the tree into a Word document at the current selection. NodeDrop reads
 * the SourceControl in the node's tag and refuses a drop beyond the free limit or a list that is
 * already present. Otherwise it writes a bookmarked placeholder itself, or hands a table to
 * TableDrop, which asks for the columns through PickSelectedFields. Each successful drop leaves
 * the selection collapsed after what it inserted, so the next drop follows it.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Office.Interop.Word;

namespace WordTemplateDesigner
{
	/// <summary>
	/// Puts a dropped field into the document at the selection, as the Word filler of the
	/// generated code fills it: a bookmark named after the field around "[Bookmark]", a list as a
	/// bulleted item, a check box as a box before its caption, a table of the chosen columns with
	/// caption headers inside a bookmark named after the table.
	/// </summary>
	internal class NodeDropper
	{
		const int MaxFieldsForFree = 10;
		internal const char StartBookmark = '[';
		internal const char EndBookmark = ']';

		internal void NodeDrop(TreeNode node, Document document)
		{
			if (node.Tag == null || document == null)
			{
				return;
			}
			// Only bookmarks named in Connect.RootBookmarks are counted. With ten of them already
			// present, the next drop is refused, so an unlicensed document holds at most ten.
			if (!Connect.HasLicenseKey && document.Bookmarks.Cast<Bookmark>().Count(b => Connect.RootBookmarks.Contains(b.Name)) >= MaxFieldsForFree)
			{
				MessageBox.Show(Connect.LimitMessage, AppSettings.AppProduct, MessageBoxButtons.OK);
				return;
			}
			SourceControl sourceControl = (SourceControl)node.Tag;
			Range selection = document.Application.Selection.Range;

			if (sourceControl.ControlType == NamedItems.XMLNodes.Table.ToString())
			{
				TableDrop(sourceControl, document, selection);
				return;
			}
			// A control with exactly one column counts as a list too, so it gets bullets and the
			// duplicate check.
			bool isList = sourceControl.IsMultiSelectListBox || sourceControl.Columns.Count == 1;
			if (isList && document.Bookmarks.Exists(sourceControl.Bookmark))
			{
				MessageBox.Show("Adding the same list multiple times in the same document is not supported");
				return;
			}
			bool isCheckBox = sourceControl.ControlType == NamedItems.XMLControlTypes.CheckBox.ToString();
			// Setting Text replaces the selection and widens the range to the new text. The
			// bookmark added next therefore spans exactly "[FirstName]" for bookmark FirstName, or
			// only the box for a check box.
			selection.Text = isCheckBox ? "\u2610" : StartBookmark + sourceControl.Bookmark + EndBookmark;
			document.Bookmarks.Add(sourceControl.Bookmark, selection);
			if (isList) selection.ListFormat.ApplyBulletDefault();
			Range after = document.Range(selection.End, selection.End);
			// The caption goes after the bookmark's end, so the bookmark keeps only the box,
			// followed by " Active".
			if (isCheckBox) after.InsertAfter(" " + sourceControl.Name);
			document.Application.Selection.SetRange(after.End, after.End);
		}

		private void TableDrop(SourceControl sourceControl, Document document, Range selection)
		{
			if (document.Bookmarks.Exists(sourceControl.Bookmark))
			{
				MessageBox.Show("Adding the same table multiple times in the same document is not supported");
				return;
			}
			if (string.IsNullOrEmpty(sourceControl.Bookmark) || sourceControl.Columns.Count <= 0)
			{
				return;
			}
			List<SourceControl> selectedFields = PickSelectedFields(sourceControl.Columns);
			if (selectedFields.Count == 0)
			{
				return;
			}
			// Row 1 holds the captions and the first cell of row 2 holds the marker. Two chosen
			// columns give a 2 by 2 table, and the bookmark covers the whole table.
			Table table = document.Tables.Add(selection, 2, selectedFields.Count);
			for (int i = 0; i < selectedFields.Count; i++)
			{
				table.Cell(1, i + 1).Range.Text = selectedFields[i].Caption;
			}
			table.Cell(2, 1).Range.Text = StartBookmark + sourceControl.Bookmark + EndBookmark;
			document.Bookmarks.Add(sourceControl.Bookmark, table.Range);
			document.Application.Selection.SetRange(table.Range.End, table.Range.End);
		}

		private List<SourceControl> PickSelectedFields(List<SourceControl> allFields)
		{
			using (DialogFields dialogFields = new DialogFields())
			{
				foreach (SourceControl aField in allFields)
				{
					dialogFields.AddItem(aField);
				}
				// Cancelling gives an empty list, and TableDrop then inserts nothing.
				if (dialogFields.ShowDialog() != DialogResult.OK)
				{
					return new List<SourceControl>();
				}
				return dialogFields.GetSelectedFields();
			}
		}
	}
}
