using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace OutlookTemplateDesigner
{
	/// <summary>
	/// Lets the user pick the columns of a table, all checked at first; they come back in list
	/// order, which is the column order.
	/// </summary>
	public class DialogFields : Form
	{
		internal CheckedListBox ListFields = new CheckedListBox { Dock = DockStyle.Fill, CheckOnClick = true };
		internal Button ButtonOK = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Right };
		internal Button ButtonCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Dock = DockStyle.Right };

		public DialogFields()
		{
			Text = "Select the columns";
			FormBorderStyle = FormBorderStyle.FixedDialog;
			StartPosition = FormStartPosition.CenterScreen;
			MinimizeBox = false;
			MaximizeBox = false;
			ClientSize = new System.Drawing.Size(300, 260);
			var buttons = new Panel { Dock = DockStyle.Bottom, Height = 30 };
			buttons.Controls.AddRange(new Control[] { ButtonOK, ButtonCancel });
			Controls.Add(ListFields);
			Controls.Add(buttons);
			AcceptButton = ButtonOK;
			CancelButton = ButtonCancel;
		}

		internal void AddItem(SourceControl field)
		{
			ListFields.Items.Add(field, true);
		}

		internal List<SourceControl> GetSelectedFields()
		{
			return ListFields.CheckedItems.Cast<SourceControl>().ToList();
		}
	}
}
