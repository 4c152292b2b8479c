/*
 * Captures a worksheet plus a row and column position, taken either from a workbook's active cell
 * or from a given range, so that cell can be fetched again later as a range through ActiveCell.
 */
using System;
using exc = Microsoft.Office.Interop.Excel;

namespace ExcelTemplateDesigner
{
	class ExcelHelper
	{
		internal exc.Worksheet Worksheet;
		internal int Row;
		internal int Column;

		internal ExcelHelper(exc.Workbook workbook)
		{
			if (workbook == null)
			{
				return;
			}
			// A chart sheet is no worksheet: Worksheet then stays null too.
			if (!(workbook.Application.ActiveSheet is exc.Worksheet))
			{
				return;
			}
			this.Worksheet = (exc.Worksheet)workbook.ActiveSheet;
			this.Row = workbook.Application.ActiveCell.Row;
			this.Column = workbook.Application.ActiveCell.Column;
		}

		exc.Range _activeCell = null;
		internal exc.Range ActiveCell()
		{
			// Worksheet is null when the constructor stopped early; Row and Column are then 0, and
			// the method returns null.
			if (this.Worksheet != null)
			{
				return this.Worksheet.Cells[this.Row, this.Column];
			}
			else
			{
				return null;
			}
		}

		internal ExcelHelper(exc.Range activeCell)
		{
			if (activeCell == null)
			{
				return;
			}
			_activeCell = activeCell;
			this.Worksheet = (exc.Worksheet)activeCell.Worksheet;
			this.Row = activeCell.Row;
			this.Column = activeCell.Column;
		}
	}
}
