using System.Drawing;
using System.Windows.Forms;
using System.Xml.Linq;

namespace OutlookTemplateDesigner
{
	/// <summary>
	/// The fields of the catalogue as a tree. A field dragged from the tree and released over the
	/// editor is dropped there.
	/// </summary>
	public class UserControlObjectTree : UserControl
	{
		/// <summary>
		/// Icon keys of the catalogue (the Icon attribute) and the Table/Form fallbacks.
		/// </summary>
		static readonly string[] IconKeys = {
			"control-check-box", "control-bulleted-list", "control-plain-list", "format-date", "format-text", "format-general",
			"format-number", "format-percentage", "format-currency-dollar", "control-hyperlink", "type-image-web", "type-image",
			"type-image-local", "document-text", "document-spreadsheet-chart", "OptionGroup", "Table", "Form", "empty" };

		internal TreeView Tree = new TreeView { Dock = DockStyle.Fill, HideSelection = false };
		readonly ImageList _images = new ImageList();
		TreeNode _dragged;

		internal HtmlEditor HtmlEditorControl { get; set; }

		public UserControlObjectTree()
		{
			foreach (string key in IconKeys)
			{
				// Placeholder images: a blank square per key.
				_images.Images.Add(key, new Bitmap(16, 16));
			}
			Tree.ImageList = _images;
			Controls.Add(Tree);
			UseEvents(true);
		}

		internal void LoadXML(string xml)
		{
			Tree.Nodes.Clear();
			if (string.IsNullOrEmpty(xml)) return;
			var loader = new Xml2TreeView { Images = _images.Images };
			loader.PerformXmlElement(Tree.Nodes, XElement.Parse(xml));
			Tree.ExpandAll();
		}

		/// <summary>
		/// Turns the tree's own dragging into the editor on or off (the source view drags text).
		/// </summary>
		internal void UseEvents(bool value)
		{
			Tree.ItemDrag -= Tree_ItemDrag;
			Tree.MouseUp -= Tree_MouseUp;
			if (value)
			{
				Tree.ItemDrag += Tree_ItemDrag;
				Tree.MouseUp += Tree_MouseUp;
			}
		}

		void Tree_ItemDrag(object sender, ItemDragEventArgs e)
		{
			_dragged = (TreeNode)e.Item;
		}

		/// <summary>
		/// The tree keeps the mouse while the button is down, so the release over the editor comes
		/// back to it.
		/// </summary>
		void Tree_MouseUp(object sender, MouseEventArgs e)
		{
			TreeNode node = _dragged;
			_dragged = null;
			if (node != null && HtmlEditorControl != null && HtmlEditorControl.RectangleToScreen(HtmlEditorControl.ClientRectangle).Contains(Cursor.Position))
			{
				DropNode(node);
			}
		}

		internal void DropNode(TreeNode node)
		{
			new NodeDropper().NodeDrop(node, HtmlEditorControl);
		}
	}
}
