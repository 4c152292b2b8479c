using System;
using System.Drawing;
using System.Windows.Forms;
using System.Xml.Linq;
using Microsoft.Office.Interop.PowerPoint;

namespace PowerPointTemplateDesigner
{
	/// <summary>
	/// The task pane's content: the fields of the catalogue as a tree. A field dragged from the
	/// tree and released over the slide is dropped at that place on the slide.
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
		/// <summary>
		/// A place on the slide, in points from its top left corner.
		/// </summary>
		internal struct POINT
		{
			public float X;
			public float Y;
		}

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
			// The tree keeps the mouse while the button is down, so the release over the workbook
			// comes back to it; the slide is not a drop target.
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
		/// Drops the node on the active slide at the pointer's place in the host window's
		/// document area (96 pixels are 72 points).
		/// </summary>
		internal void DropNode(TreeNode node, Point screenPoint)
		{
			Presentation presentation = Connect.office.GetPowerPoint().ActivePresentation;
			Control documentArea = Control.FromHandle(new IntPtr(presentation.Application.ActiveWindow.Hwnd));
			Point onArea = documentArea == null ? Point.Empty : documentArea.PointToClient(screenPoint);
			var point = new POINT { X = Math.Max(0, onArea.X) * 0.75f, Y = Math.Max(0, onArea.Y) * 0.75f };
			new NodeDropper().NodeDrop(node, presentation, point);
		}
	}
}
