using System;
using System.Drawing;
using System.Windows.Forms;

namespace OutlookTemplateDesigner
{
  public enum ToolStripColorPickerDisplayType
  {
    NormalImage,
    UnderLineAndImage
  }

  /// <summary>
  /// A colour button: the button applies the current colour, the arrow opens the palette to
  /// choose another. With UnderLineAndImage the colour is drawn as a bar under the image.
  /// </summary>
  public class ToolStripColorPicker : ToolStripSplitButton
  {
    Color _color = Color.Black;

    public event EventHandler SelectedColorChanged;

    public ToolStripColorPicker()
    {
      var palette = new OfficeColorPicker();
      palette.ColorSelected += (sender, e) =>
      {
        Color = palette.SelectedColor;
        SelectedColorChanged?.Invoke(this, EventArgs.Empty);
      };
      DropDown = palette;
    }

    public ToolStripColorPickerDisplayType ButtonDisplayStyle { get; set; }

    public Color Color
    {
      get { return _color; }
      set
      {
        _color = value;
        Invalidate();
      }
    }

    protected override void OnPaint(PaintEventArgs e)
    {
      base.OnPaint(e);
      if (ButtonDisplayStyle == ToolStripColorPickerDisplayType.UnderLineAndImage)
      {
        using (var brush = new SolidBrush(_color))
        {
          e.Graphics.FillRectangle(brush, 3, ButtonBounds.Height - 6, ButtonBounds.Width - 6, 4);
        }
      }
    }
  }

  /// <summary>
  /// The palette of a colour button: one item per colour.
  /// </summary>
  public class OfficeColorPicker : ToolStripDropDownMenu
  {
    static readonly Color[] Colors = { Color.Black, Color.White, Color.Gray, Color.DarkRed, Color.Red, Color.Orange, Color.Yellow, Color.Green, Color.Blue, Color.DarkBlue, Color.Purple };

    public event EventHandler ColorSelected;

    public Color SelectedColor { get; private set; }

    public OfficeColorPicker()
    {
      foreach (var color in Colors)
      {
        var swatch = new Bitmap(16, 16);
        using (var g = Graphics.FromImage(swatch)) g.Clear(color);
        var item = new ToolStripMenuItem(color.Name, swatch) { Tag = color };
        item.Click += (sender, e) =>
        {
          SelectedColor = (Color)((ToolStripItem)sender).Tag;
          ColorSelected?.Invoke(this, EventArgs.Empty);
        };
        Items.Add(item);
      }
    }
  }
}
