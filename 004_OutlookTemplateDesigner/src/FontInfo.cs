using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace OutlookTemplateDesigner
{
  /// <summary>
  /// The font name and size boxes of the ribbon. The sizes are the seven HTML font sizes.
  /// </summary>
  public class FontInfo : UserControl
  {
    internal ComboBox FontNameSelector = new ComboBox { Width = 110, DropDownStyle = ComboBoxStyle.DropDown };
    internal ComboBox FontSizeSelector = new ComboBox { Width = 45, DropDownStyle = ComboBoxStyle.DropDownList };

    public FontInfo()
    {
      FontNameSelector.Items.AddRange(FontFamily.Families.Select(f => f.Name).Distinct().Cast<object>().ToArray());
      // HTML sizes 1 to 7, shown as their points.
      FontSizeSelector.Items.AddRange(new object[] { "8", "10", "12", "14", "18", "24", "36" });
      FontSizeSelector.Left = FontNameSelector.Right + 3;
      Controls.Add(FontNameSelector);
      Controls.Add(FontSizeSelector);
    }

    /// <summary>
    /// A name that is not installed here is added to the list, so it is still the choice shown.
    /// </summary>
    public string FontName
    {
      get { return FontNameSelector.Text; }
      set
      {
        if (value != null && !FontNameSelector.Items.Contains(value)) FontNameSelector.Items.Add(value);
        FontNameSelector.SelectedItem = value;
      }
    }

    /// <summary>
    /// A size that is not in the list leaves the choice as it is.
    /// </summary>
    public string FontSize
    {
      get { return FontSizeSelector.Text; }
      set
      {
        int index = FontSizeSelector.Items.IndexOf(value);
        if (index >= 0) FontSizeSelector.SelectedIndex = index;
      }
    }
  }
}
