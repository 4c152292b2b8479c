/*
 * A grid for choosing a table size by pointing at it, hosted as a drop-down menu.
 * TableSizeSelector turns the mouse position into a column and row count, repaints the marked
 * cells, and on a click raises TableSizeSelected with that size. ToolStripTableSizeSelector wraps
 * the grid in a menu item and closes once a size is picked.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace OutlookTemplateDesigner
{
  public class TableSizeEventArgs : EventArgs
  {
    /// <summary>
    /// Width: columns, Height: rows.
    /// </summary>
    public Size SelectedSize { get; }

    public TableSizeEventArgs(Size selectedSize)
    {
      SelectedSize = selectedSize;
    }
  }

  /// <summary>
  /// A grid of cells: moving over it marks columns and rows, a click picks that size.
  /// </summary>
  public class TableSizeSelector : Control
  {
    const int Cell = 16;
    Size _selectedSize;
    Size _visibleRange = new Size(10, 10);

    public event EventHandler<TableSizeEventArgs> TableSizeSelected;

    public TableSizeSelector()
    {
      DoubleBuffered = true;
      // The extra pixel fits the last right and bottom border lines, so a 10 by 10 range gives 161
      // by 161.
      Size = new Size(_visibleRange.Width * Cell + 1, _visibleRange.Height * Cell + 1);
    }

    public Size SelectedSize
    {
      get { return _selectedSize; }
      set { _selectedSize = value; Invalidate(); }
    }

    public Size VisibleRange
    {
      get { return _visibleRange; }
      set
      {
        _visibleRange = value;
        Size = new Size(value.Width * Cell + 1, value.Height * Cell + 1);
        Invalidate();
      }
    }

    protected override void OnMouseMove(MouseEventArgs e)
    {
      // For example, X = 40 gives 40 / 16 + 1 = 3 columns, and Math.Min caps the count at the
      // visible range.
      SelectedSize = new Size(Math.Min(e.X / Cell + 1, _visibleRange.Width), Math.Min(e.Y / Cell + 1, _visibleRange.Height));
      base.OnMouseMove(e);
    }

    protected override void OnMouseClick(MouseEventArgs e)
    {
      // Recomputes the size from the click point, so the event reports where the click landed even
      // with no earlier move.
      OnMouseMove(e);
      TableSizeSelected?.Invoke(this, new TableSizeEventArgs(SelectedSize));
      base.OnMouseClick(e);
    }

    protected override void OnPaint(PaintEventArgs e)
    {
      for (int x = 0; x < _visibleRange.Width; x++)
        for (int y = 0; y < _visibleRange.Height; y++)
        {
          var cell = new Rectangle(x * Cell, y * Cell, Cell - 2, Cell - 2);
          // Cells whose indices fall below the selected size are filled, so a 3 by 2 size fills
          // the top-left 3 columns of 2 rows.
          if (x < _selectedSize.Width && y < _selectedSize.Height) e.Graphics.FillRectangle(Brushes.Orange, cell);
          e.Graphics.DrawRectangle(Pens.Gray, cell);
        }
      base.OnPaint(e);
    }
  }

  /// <summary>
  /// The drop-down of the Table button: the size grid, then any items added below it.
  /// </summary>
  public class ToolStripTableSizeSelector : ToolStripDropDownMenu
  {
    public TableSizeSelector Selector { get; } = new TableSizeSelector();

    public ToolStripTableSizeSelector()
    {
      // With AutoSize off, the host keeps the grid's pixel size.
      Items.Add(new ToolStripControlHost(Selector) { AutoSize = false, Size = Selector.Size });
      Selector.TableSizeSelected += (sender, e) => Close(ToolStripDropDownCloseReason.ItemClicked);
    }
  }
}
