using System;
using System.Drawing;
using System.Windows.Forms;
using System.Xml.Linq;
using Microsoft.Office.Interop.Word;

namespace WordTemplateDesigner
{
	/// <summary>
	/// The task pane's content: the fields of the catalogue as a tree. A field dragged from the
	/// tree and released over the document is dropped at the Word selection.
	/// </summary>
	public class UserControlObjectTree : UserControl
	{
		/// <summary>
		/// Icon keys of the catalogue (the Icon attribute) and the Table/Form fallbacks.
		/// </summary>
		static readonly string[] IconKeys = {
			"control-check-box", "control-bulleted-list", "control-plain-list", "format-date", "format-text",
			"format-number", "format-currency-dollar", "control-hyperlink", "type-image-web", "type-image",
			"type-image-local", "document-text", "document-spreadsheet-chart", "OptionGroup", "Table", "Form", "empty" };

		internal TreeView Tree = new TreeView { Dock = DockStyle.Fill, HideSelection = false };
		readonly ImageList _images = new ImageList();
		TreeNode _dragged;

		public UserControlObjectTree()
		{
			foreach (string key in IconKeys)
			{
				// Placeholder images: a blank square per key.
				_images.Images.Add(key, new Bitmap(16, 16));
			}
			Tree.ImageList = _images;
			// The tree keeps the mouse while the button is down, so the release over the document
			// comes back to it; the document is not a drop target.
			Tree.ItemDrag += (sender, e) => _dragged = (TreeNode)e.Item;
			Tree.MouseUp += Tree_MouseUp;
			Controls.Add(Tree);
		}

		/// <summary>
		/// Shows the catalogue's fields; the bookmark lists are cleared by the caller first.
		/// </summary>
		internal void LoadXML(string xml)
		{
			Tree.Nodes.Clear();
			if (string.IsNullOrEmpty(xml)) return;
			var loader = new Xml2TreeView { Images = _images.Images };
			loader.PerformXmlElement(Tree.Nodes, XElement.Parse(xml));
			Tree.ExpandAll();
		}

		/// <summary>
		/// A node dragged out of the pane is dropped where the button is released.
		/// </summary>
		void Tree_MouseUp(object sender, MouseEventArgs e)
		{
			TreeNode node = _dragged;
			_dragged = null;
			Point pointer = Cursor.Position;
			if (node != null && !RectangleToScreen(ClientRectangle).Contains(pointer))
			{
				DropNode(node, pointer);
			}
		}

		/// <summary>
		/// Drops the node at the selection of the active document.
		/// </summary>
		internal void DropNode(TreeNode node, Point screenPoint)
		{
			new NodeDropper().NodeDrop(node, Connect.office.GetWord().ActiveDocument);
		}
	}
}
