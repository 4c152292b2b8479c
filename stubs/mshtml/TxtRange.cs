// Stand-in for MSHTML's text range and editing commands (see Document.cs): a range between two
// points of the body, and execCommand carried out on the nodes it covers.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using Clipboard = System.Windows.Forms.Clipboard;
using DataFormats = System.Windows.Forms.DataFormats;
using DataObject = System.Windows.Forms.DataObject;
using HtmlAgilityPack;

namespace mshtml
{
	public partial class HTMLDocument
	{
		internal readonly Stack<string> _undo = new Stack<string>();
		internal readonly Stack<string> _redo = new Stack<string>();

		/// <summary>
		/// Keeps the body before an editing step, for Undo.
		/// </summary>
		internal void Remember()
		{
			_undo.Push(Body.InnerHtml);
			_redo.Clear();
		}

		internal bool Step(Stack<string> from, Stack<string> to)
		{
			if (from.Count == 0) return false;
			to.Push(Body.InnerHtml);
			Body.InnerHtml = from.Pop();
			Range = new HTMLTxtRangeClass(this);
			return true;
		}
	}

	/// <summary>
	/// A point is a text node and a character offset, or a node and a child index.
	/// </summary>
	struct Point
	{
		internal HtmlNode Node;
		internal int Offset;
		internal Point(HtmlNode node, int offset) { Node = node; Offset = offset; }
		internal bool IsText => Node.NodeType == HtmlNodeType.Text;
		internal static Point Before(HtmlNode n) => new Point(n.ParentNode, n.ParentNode.ChildNodes.IndexOf(n));
		internal static Point After(HtmlNode n) => new Point(n.ParentNode, n.ParentNode.ChildNodes.IndexOf(n) + 1);
	}

	public class HTMLTxtRangeClass : IHTMLTxtRange
	{
		static readonly string[] Blocks = { "p", "div", "h1", "h2", "h3", "h4", "h5", "h6", "li", "blockquote", "td", "th", "pre", "address" };
		static readonly string[] Formats = { "b", "strong", "i", "em", "u", "strike", "s", "sub", "sup", "font", "span" };

		readonly HTMLDocument _doc;
		Point _start, _end;

		internal HTMLTxtRangeClass(HTMLDocument doc)
		{
			_doc = doc;
			_start = _end = new Point(doc.Body, doc.Body.ChildNodes.Count);
		}

		internal HTMLTxtRangeClass Clone() { Check(); return new HTMLTxtRangeClass(_doc) { _start = _start, _end = _end }; }

		HtmlNode Body => _doc.Body;

		bool IsCollapsed { get { Check(); return _start.Node == _end.Node && _start.Offset == _end.Offset; } }

		/// <summary>
		/// A range whose nodes left the body (the body was rewritten) goes to the end of the body.
		/// </summary>
		void Check()
		{
			if (!Valid(_start) || !Valid(_end)) _start = _end = new Point(Body, Body.ChildNodes.Count);
		}

		bool Valid(Point p)
		{
			if (p.Node == null || p.Offset < 0 || p.Offset > (p.IsText ? ((HtmlTextNode)p.Node).Text.Length : p.Node.ChildNodes.Count)) return false;
			for (var n = p.Node; n != null; n = n.ParentNode) if (n == Body) return true;
			return false;
		}

		static HtmlNode Container(Point p) => p.IsText ? p.Node.ParentNode : p.Node;

		/// <summary>
		/// Makes a point a place between nodes, splitting its text node when it lies inside.
		/// </summary>
		Point Split(Point p, ref Point other)
		{
			if (!p.IsText) return p;
			var text = (HtmlTextNode)p.Node;
			if (p.Offset == 0) return Point.Before(text);
			if (p.Offset >= text.Text.Length) return Point.After(text);
			var rest = _doc.Html.CreateTextNode(text.Text.Substring(p.Offset));
			text.Text = text.Text.Substring(0, p.Offset);
			text.ParentNode.InsertAfter(rest, text);
			if (other.Node == text && other.Offset >= p.Offset) other = new Point(rest, other.Offset - p.Offset);
			return Point.After(text);
		}

		/// <summary>
		/// The nodes without children (text, images, empty elements) inside the range, in document
		/// order; the range ends are moved between nodes first.
		/// </summary>
		List<HtmlNode> Leaves()
		{
			Check();
			_start = Split(_start, ref _end);
			var ignore = _start;
			_end = Split(_end, ref ignore);
			var all = new List<HtmlNode>();
			int from = -1, to = -1;
			void Walk(HtmlNode n)
			{
				for (int i = 0; i <= n.ChildNodes.Count; i++)
				{
					if (n == _start.Node && i == _start.Offset) from = all.Count;
					if (n == _end.Node && i == _end.Offset) to = all.Count;
					if (i == n.ChildNodes.Count) break;
					var child = n.ChildNodes[i];
					if (child.HasChildNodes) Walk(child);
					else if (child.NodeType != HtmlNodeType.Comment) all.Add(child);
				}
			}
			Walk(Body);
			return from < 0 || to < from ? new List<HtmlNode>() : all.GetRange(from, to - from);
		}

		List<HtmlNode> TextLeaves() => Leaves().Where(n => n.NodeType == HtmlNodeType.Text && ((HtmlTextNode)n).Text.Trim().Length > 0).ToList();

		List<HtmlTextNode> AllText() => Body.Descendants().OfType<HtmlTextNode>().ToList();

		/// <summary>
		/// The number of text characters of the body before the point.
		/// </summary>
		int CharPosition(Point p)
		{
			int count = 0;
			bool found = false;
			void Walk(HtmlNode n)
			{
				for (int i = 0; i <= n.ChildNodes.Count && !found; i++)
				{
					if (n == p.Node && i == p.Offset) { found = true; return; }
					if (i == n.ChildNodes.Count) break;
					var child = n.ChildNodes[i];
					if (child == p.Node && p.IsText) { count += p.Offset; found = true; return; }
					if (child is HtmlTextNode t) count += t.Text.Length;
					else Walk(child);
				}
			}
			Walk(Body);
			return count;
		}

		static bool Inside(HtmlNode n, HtmlNode ancestor)
		{
			for (; n != null; n = n.ParentNode) if (n == ancestor) return true;
			return false;
		}

		Point PointAt(int position, bool atEnd)
		{
			int count = 0;
			foreach (var t in AllText())
			{
				int length = t.Text.Length;
				if (atEnd ? position > count && position <= count + length : position >= count && position < count + length) return new Point(t, position - count);
				count += length;
			}
			return new Point(Body, Body.ChildNodes.Count);
		}

		void Around(IList<HtmlNode> nodes)
		{
			if (nodes.Count == 0) return;
			_start = Point.Before(nodes[0]);
			_end = Point.After(nodes[nodes.Count - 1]);
		}

		public string text
		{
			get => HtmlEntity.DeEntitize(string.Concat(Leaves().OfType<HtmlTextNode>().Select(t => t.Text)));
			set => pasteHTML(HtmlDocument.HtmlEncode(value ?? ""));
		}

		public string htmlText => string.Concat(Leaves().Select(n => n.OuterHtml));

		/// <summary>
		/// The element that holds the whole range.
		/// </summary>
		public IHTMLElement parentElement()
		{
			Check();
			var a = Container(_start);
			var b = Container(_end);
			while (!Inside(b, a)) a = a.ParentNode;
			return HTMLElementClass.Wrap(a);
		}

		/// <summary>
		/// Replaces the range with the HTML; the range then lies after what was inserted.
		/// </summary>
		public void pasteHTML(string html)
		{
			_doc.Remember();
			Delete();
			var ignore = _start;
			var at = Split(_start, ref ignore);
			var nodes = HTMLDocument.Parse(at.Node, html);
			int index = at.Offset;
			foreach (var n in nodes)
			{
				if (index < at.Node.ChildNodes.Count) at.Node.InsertBefore(n, at.Node.ChildNodes[index]);
				else at.Node.AppendChild(n);
				index++;
			}
			_start = _end = new Point(at.Node, index);
		}

		void Delete()
		{
			foreach (var n in Leaves()) n.Remove();
			_end = _start;
		}

		public void select()
		{
			Check();
			_doc.Range = Clone();
			_doc.SelectionChanged();
		}

		public void collapse(bool Start = true)
		{
			Check();
			if (Start) _end = _start; else _start = _end;
		}

		/// <summary>
		/// Searches forward from the start of the range (flags: 2 whole word, 4 match case) and puts
		/// the range around the text found.
		/// </summary>
		public bool findText(string String, int count = int.MaxValue, int Flags = 0)
		{
			if (string.IsNullOrEmpty(String)) return false;
			Check();
			string all = string.Concat(AllText().Select(t => t.Text));
			var comparison = (Flags & 4) != 0 ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase;
			for (int at = all.IndexOf(String, Math.Min(CharPosition(_start), all.Length), comparison); at >= 0; at = all.IndexOf(String, at + 1, comparison))
			{
				bool word(int i) => i >= 0 && i < all.Length && char.IsLetterOrDigit(all[i]);
				if ((Flags & 2) != 0 && (word(at - 1) || word(at + String.Length))) continue;
				_start = PointAt(at, false);
				_end = PointAt(at + String.Length, true);
				return true;
			}
			return false;
		}

		public void moveToElementText(IHTMLElement element)
		{
			var node = ((HTMLElementClass)element).Node;
			_start = new Point(node, 0);
			_end = new Point(node, node.ChildNodes.Count);
		}

		// ----- Commands -----

		/// <summary>
		/// The MSHTML command identifiers the editor sends; false for one it does not know.
		/// </summary>
		public bool execCommand(string cmdID, bool showUI = false, object value = null)
		{
			string command = cmdID.ToLowerInvariant();
			switch (command)
			{
				case "undo": return _doc.Step(_doc._undo, _doc._redo);
				case "redo": return _doc.Step(_doc._redo, _doc._undo);
				case "selectall":
					_start = new Point(Body, 0);
					_end = new Point(Body, Body.ChildNodes.Count);
					select();
					return true;
				case "copy":
				case "cut":
					string copied = htmlText;
					if (copied.Length == 0) return false;
					var data = new DataObject();
					data.SetData(DataFormats.Html, copied);
					data.SetData(DataFormats.Text, text);
					Clipboard.SetDataObject(data, true);
					if (command == "cut")
					{
						_doc.Remember();
						Delete();
					}
					return true;
				case "paste":
					var pasted = Clipboard.GetDataObject();
					if (pasted == null) return false;
					string html = pasted.GetData(DataFormats.Html) as string ?? HtmlDocument.HtmlEncode(pasted.GetData(DataFormats.Text) as string ?? "");
					pasteHTML(html);
					return true;
				case "delete": _doc.Remember(); Delete(); return true;
				case "inserthorizontalrule": pasteHTML("<hr>"); return true;
				case "insertimage": pasteHTML("<img src=\"" + value + "\">"); return true;
			}
			_doc.Remember();
			switch (command)
			{
				case "bold": return Toggle("b", "strong");
				case "italic": return Toggle("i", "em");
				case "underline": return Toggle("u");
				case "strikethrough": return Toggle("strike", "s");
				case "subscript": return Toggle("sub");
				case "superscript": return Toggle("sup");
				case "removeformat": return Unwrap(Formats);
				case "fontname": return Wrap("font", "face", value);
				case "fontsize": return Wrap("font", "size", value);
				case "forecolor": return Wrap("font", "color", value);
				case "backcolor": return Wrap("font", "style", "background-color: " + value);
				case "createlink": return IsCollapsed ? Paste("<a href=\"" + value + "\">" + value + "</a>") : Wrap("a", "href", value);
				case "createbookmark": return IsCollapsed ? Paste("<a name=\"" + value + "\"></a>") : Wrap("a", "name", value);
				case "unlink": return Unwrap("a");
				case "justifyleft": return Align("left");
				case "justifycenter": return Align("center");
				case "justifyright": return Align("right");
				case "justifyfull": return Align("justify");
				case "formatblock": return Format(Convert.ToString(value).Trim('<', '>').ToLowerInvariant());
				case "indent": return Indent();
				case "outdent": return Outdent();
				case "insertunorderedlist": return List("ul");
				case "insertorderedlist": return List("ol");
			}
			_doc._undo.Pop();
			return false;
		}

		bool Paste(string html)
		{
			_doc._undo.Pop();
			pasteHTML(html);
			return true;
		}

		/// <summary>
		/// Whether every text of the range (or the place of the caret) is inside one of the tags.
		/// </summary>
		bool Within(params string[] tags)
		{
			bool inTag(HtmlNode n)
			{
				for (; n != null && n != Body; n = n.ParentNode) if (tags.Contains(n.Name)) return true;
				return false;
			}
			Check();
			if (IsCollapsed) return inTag(Container(_start));
			var texts = TextLeaves();
			return texts.Count > 0 && texts.All(inTag);
		}

		bool Toggle(params string[] tags) => Within(tags) ? Unwrap(tags) : Wrap(tags[0], null, null);

		/// <summary>
		/// Puts each text of the range into the tag (with one attribute when given).
		/// </summary>
		bool Wrap(string tag, string attribute, object value)
		{
			var wrapped = new List<HtmlNode>();
			foreach (var leaf in TextLeaves())
			{
				var element = _doc.Html.CreateElement(tag);
				if (attribute != null) element.SetAttributeValue(attribute, Convert.ToString(value));
				leaf.ParentNode.ReplaceChild(element, leaf);
				element.AppendChild(leaf);
				wrapped.Add(element);
			}
			Around(wrapped);
			return true;
		}

		/// <summary>
		/// Takes the texts of the range out of the enclosing elements with these tags.
		/// </summary>
		bool Unwrap(params string[] tags)
		{
			var leaves = IsCollapsed ? new List<HtmlNode>() : TextLeaves();
			var elements = IsCollapsed ? new List<HtmlNode> { Container(_start) } : leaves;
			foreach (var leaf in elements.ToList())
			{
				for (var n = leaf.NodeType == HtmlNodeType.Text ? leaf.ParentNode : leaf; n != null && n != Body;)
				{
					var parent = n.ParentNode;
					if (tags.Contains(n.Name))
					{
						foreach (var child in n.ChildNodes.ToList())
						{
							child.Remove();
							parent.InsertBefore(child, n);
						}
						n.Remove();
					}
					n = parent;
				}
			}
			Around(leaves);
			return true;
		}

		/// <summary>
		/// The paragraphs (block elements) the range touches; text straight in the body gets a
		/// paragraph of its own.
		/// </summary>
		List<HtmlNode> Paragraphs()
		{
			var starts = IsCollapsed ? new List<HtmlNode> { Container(_start) } : TextLeaves();
			var blocks = new List<HtmlNode>();
			foreach (var leaf in starts)
			{
				if (leaf == Body) continue;
				var n = leaf;
				while (n.ParentNode != Body && !Blocks.Contains(n.Name)) n = n.ParentNode;
				if (!Blocks.Contains(n.Name))
				{
					var p = _doc.Html.CreateElement("p");
					Body.ReplaceChild(p, n);
					p.AppendChild(n);
					n = p;
				}
				if (!blocks.Contains(n)) blocks.Add(n);
			}
			return blocks;
		}

		bool Align(string align)
		{
			foreach (var block in Paragraphs()) block.SetAttributeValue("align", align);
			return true;
		}

		bool Format(string tag)
		{
			var formatted = new List<HtmlNode>();
			foreach (var block in Paragraphs())
			{
				if (block.Name == "li" || block.Name == "td" || block.Name == "th")
				{
					var inner = _doc.Html.CreateElement(tag);
					foreach (var child in block.ChildNodes.ToList()) { child.Remove(); inner.AppendChild(child); }
					block.AppendChild(inner);
					formatted.Add(inner);
				}
				else formatted.Add(Rename(block, tag));
			}
			Around(formatted);
			return true;
		}

		/// <summary>
		/// Puts a new element of the tag, with the attributes and children, in place of the node.
		/// </summary>
		HtmlNode Rename(HtmlNode node, string tag)
		{
			var renamed = _doc.Html.CreateElement(tag);
			foreach (var a in node.Attributes) renamed.SetAttributeValue(a.Name, a.Value);
			foreach (var child in node.ChildNodes.ToList()) { child.Remove(); renamed.AppendChild(child); }
			node.ParentNode.ReplaceChild(renamed, node);
			return renamed;
		}

		bool Indent()
		{
			foreach (var block in Paragraphs())
			{
				var quote = _doc.Html.CreateElement("blockquote");
				block.ParentNode.ReplaceChild(quote, block);
				quote.AppendChild(block);
			}
			return true;
		}

		bool Outdent()
		{
			foreach (var block in Paragraphs())
			{
				var quote = block.Name == "blockquote" ? block : block.ParentNode;
				if (quote.Name != "blockquote") continue;
				foreach (var child in quote.ChildNodes.ToList()) { child.Remove(); quote.ParentNode.InsertBefore(child, quote); }
				quote.Remove();
			}
			return true;
		}

		/// <summary>
		/// Makes the paragraphs items of a list, or takes them out of such a list again; at an empty
		/// place it starts a list whose first item takes the caret.
		/// </summary>
		bool List(string tag)
		{
			var blocks = Paragraphs();
			if (blocks.Count == 0)
			{
				_doc._undo.Pop();
				pasteHTML("<" + tag + "><li></li></" + tag + ">");
				var item = _start.Node.ChildNodes[_start.Offset - 1].FirstChild;
				_start = _end = new Point(item, 0);
				return true;
			}
			if (blocks.All(b => b.Name == "li" && b.ParentNode.Name == tag))
			{
				var paragraphs = new List<HtmlNode>();
				foreach (var item in blocks)
				{
					var list = item.ParentNode;
					var p = Rename(item, "p");
					p.Remove();
					list.ParentNode.InsertBefore(p, list);
					if (!list.HasChildNodes) list.Remove();
					paragraphs.Add(p);
				}
				Around(paragraphs);
				return true;
			}
			var first = blocks[0];
			var newList = _doc.Html.CreateElement(tag);
			first.ParentNode.InsertBefore(newList, first);
			foreach (var block in blocks)
			{
				var item = _doc.Html.CreateElement("li");
				foreach (var child in block.ChildNodes.ToList()) { child.Remove(); item.AppendChild(child); }
				newList.AppendChild(item);
				if (block != first || block.Name == "td" || block.Name == "th") { if (block.Name != "td" && block.Name != "th") block.Remove(); }
			}
			if (first.Name == "td" || first.Name == "th")
			{
				newList.Remove();
				first.AppendChild(newList);
			}
			else first.Remove();
			_start = new Point(newList, 0);
			_end = new Point(newList, newList.ChildNodes.Count);
			return true;
		}

		/// <summary>
		/// Bold and the other character formats: whether the range has them.
		/// </summary>
		public bool queryCommandState(string cmdID)
		{
			switch (cmdID.ToLowerInvariant())
			{
				case "bold": return Within("b", "strong");
				case "italic": return Within("i", "em");
				case "underline": return Within("u");
				case "strikethrough": return Within("strike", "s");
				case "subscript": return Within("sub");
				case "superscript": return Within("sup");
				default: return false;
			}
		}

		/// <summary>
		/// The font name, the HTML size (1-7, 3 by default) and the colours (as Windows colour
		/// numbers) at the start of the range.
		/// </summary>
		public object queryCommandValue(string cmdID)
		{
			Check();
			string attribute(string name)
			{
				var from = _start.IsText || IsCollapsed ? Container(_start) : TextLeaves().Select(t => t.ParentNode).FirstOrDefault() ?? Container(_start);
				for (var n = from; n != null && n != Body.ParentNode; n = n.ParentNode)
				{
					string v = n.Name == "font" ? n.GetAttributeValue(name, null) : null;
					if (v != null) return v;
				}
				return null;
			}
			switch (cmdID.ToLowerInvariant())
			{
				case "fontname": return attribute("face") ?? "Times New Roman";
				case "fontsize": return int.TryParse(attribute("size"), out int size) ? size : 3;
				case "forecolor":
					string color = attribute("color");
					return color == null ? 0 : ColorTranslator.ToWin32(ColorTranslator.FromHtml(color));
				default: return null;
			}
		}
	}
}
