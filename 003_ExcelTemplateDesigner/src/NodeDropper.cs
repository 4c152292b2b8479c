/*
 * Turns a tree node dropped onto Excel into workbook named ranges at the current cell from
 * Connect.ExcelHelper. NodeDrop reads the SourceControl in the node's Tag and applies a field
 * limit when there is no license key. It then names one cell, or writes a formula referring to an
 * existing name. For tables, it lets the user pick fields and lays them out as one header row in
 * which each cell gets its own name.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using exc = Microsoft.Office.Interop.Excel;

namespace ExcelTemplateDesigner
{
	internal class NodeDropper
	{
		const int MaxFieldsForFree = 10;
		private SourceControl _sourceControl;

		internal void NodeDrop(TreeNode node, exc.Workbook document)
		{
			if (node.Tag == null)
			{
				return;
			}

			if (Connect.IsTraceMode())
			{
				Connect.WriteTraceText(Connect.TraceTdaLogFile, node.Text);
			}
			if (!Connect.HasLicenseKey)
			{
				// Counts only workbook names listed in Connect.RootBookmarks; the drop is refused
				// when exactly 10 are present.
				int presentFields = 0;
				foreach (exc.Name aName in document.Names)
				{
					if (Connect.RootBookmarks.Contains(aName.Name))
					{
						presentFields += 1;
					}
				}
				if (presentFields == MaxFieldsForFree)
				{
					MessageBox.Show("In the free license the maximum number of fields that may be transferred to a document is " 
					+ MaxFieldsForFree.ToString() + ".",
					AppSettings.AppProduct,
					MessageBoxButtons.OK);
					return;
				}
			}
			_sourceControl = (SourceControl)node.Tag;

			if (Connect.IsTraceMode())
			{
				Connect.WriteTraceText(Connect.TraceTdaLogFile, _sourceControl.Name + ";" + _sourceControl.Bookmark);
			}

			// Lists and single-column sources get one name at the active cell. Names.Item throws
			// when the name is absent, hence the empty catch, and a name that is found stops a
			// second copy.
			if (_sourceControl.IsMultiSelectListBox || _sourceControl.Columns.Count == 1)
			{
				exc.Name aName = null;
				try
				{
					aName = document.Names.Item(_sourceControl.Bookmark);
				}
				catch
				{
					//this just means there was no named range
				}
				if (aName != null)
				{
					MessageBox.Show("Adding the same list multiple times in the same document is not supported");
					return;
				}

				document.Names.Add(Name: _sourceControl.Bookmark, RefersTo: Connect.ExcelHelper.ActiveCell());
				return;
			}

			if (_sourceControl.ControlType == NamedItems.XMLNodes.Table.ToString())
			{
				ExcelTableDrop(_sourceControl, document);
				return;
			}

			if (Connect.IsTraceMode())
			{
				Connect.WriteTraceText(Connect.TraceTdaLogFile, _sourceControl.Name + ";" + _sourceControl.Bookmark);
			}
			// A repeat drop of an ordinary field refers back instead of renaming: if "Total"
			// already names B2, dropping it on D7 writes "=Total" into D7.
			if (NamedRangeExists(document, _sourceControl.Bookmark))
			{
				Connect.ExcelHelper.ActiveCell().Formula = "=" + _sourceControl.Bookmark;
				return;
			}
			document.Names.Add(Name: _sourceControl.Bookmark, RefersTo: Connect.ExcelHelper.ActiveCell());

		}

		private bool NamedRangeExists(exc.Workbook document, string bookmarkName)
		{

			// Compares lowercased names, so "Total" matches "TOTAL".
			foreach (exc.Name aName in document.Names)
			{
				if (aName.Name.ToLower() == bookmarkName.ToLower())
				{
					return true;
				}
			}
			return false;
		}

		private void ExcelTableDrop(SourceControl sourceControl, exc.Workbook document)
		{
			string customBookmarkName = sourceControl.Bookmark;
			exc.Name existingName = null;
			try
			{
				existingName = document.Names.Item(customBookmarkName);
			}
			catch
			{
				//this just means there was no named range
			}
			if (existingName != null)
			{
				MessageBox.Show("Adding the same table multiple times in the same document is not supported");
				return;
			}
			if (string.IsNullOrEmpty(customBookmarkName) || sourceControl.Columns.Count <= 0)
			{
				return;
			}
			List<SourceControl> selectedFields = PickSelectedFields(sourceControl.Columns);
			// A cancelled dialog, or one with no field picked, adds nothing.
			if (selectedFields.Count == 0)
			{
				return;
			}
			exc.Range activeCell = Connect.ExcelHelper.ActiveCell();
			// Widens the target to one row spanning every picked field.
			activeCell = activeCell.Resize[1, selectedFields.Count];
			exc.Name innerNamedRange = document.Names.Add(Name: customBookmarkName, RefersTo: activeCell);
			innerNamedRange.RefersToRange.BorderAround(exc.XlLineStyle.xlContinuous, exc.XlBorderWeight.xlThin, exc.XlColorIndex.xlColorIndexAutomatic);
            innerNamedRange.RefersToRange.Borders.LineStyle = exc.XlLineStyle.xlContinuous;

			// With three picked fields dropped at C5, the name covers C5:E5. Captions go into C5,
			// D5 and E5, and each of those cells is named with its field's Bookmark.
			for (int i = 0; i < selectedFields.Count; i++)
			{
				innerNamedRange.RefersToRange.Cells[1, (i + 1)].Value2 = selectedFields[i].Caption;
				document.Names.Add(selectedFields[i].Bookmark, innerNamedRange.RefersToRange.Cells[1, (i + 1)]);
			}

		}

		private List<SourceControl> PickSelectedFields(List<SourceControl> allFields)
		{
			List<SourceControl> selectedFields = new List<SourceControl>();
			using (DialogFields dialogFields = new DialogFields())
			{
				foreach (SourceControl aField in allFields)
				{
					dialogFields.AddItem(aField);
				}
				// Returns an empty list on any result other than OK, which the caller treats as
				// nothing to add.
				if (dialogFields.ShowDialog() != DialogResult.OK)
				{
					return selectedFields;
				}
				selectedFields = dialogFields.GetSelectedFields();

				if (Connect.IsTraceMode())
				{
					Connect.WriteTraceText(Connect.TraceTdaLogFile, "PickSelectedFields selectedFields: " + selectedFields.Count.ToString());
				}
			}
			return selectedFields;
		}

	}
}
