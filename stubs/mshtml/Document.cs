// Stand-in for MSHTML (the document model of Internet Explorer's engine) as the HTML Template
// Designer uses it: a document parsed by HtmlAgilityPack, its elements and tables, a text
// selection (IHTMLTxtRange) and the editing commands of execCommand. Nothing is rendered.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using HtmlAgilityPack;

namespace mshtml
{
	public interface IHTMLElement
	{
		string tagName { get; }
		string id { get; }
		string innerText { get; set; }
		string innerHTML { get; set; }
		string outerHTML { get; }
		IHTMLElement parentElement { get; }
		void insertAdjacentHTML(string where, string html);
		object getAttribute(string strAttributeName, int lFlags = 0);
		void setAttribute(string strAttributeName, object AttributeValue, int lFlags = 1);
	}

	public interface IHTMLElementCollection : IEnumerable
	{
		int length { get; }
		dynamic item(object name);
	}

	public interface IHTMLTable : IHTMLElement
	{
		IHTMLElementCollection rows { get; }
		void refresh();
	}

	public interface HTMLTableRow : IHTMLElement
	{
		IHTMLElementCollection cells { get; }
	}

	public interface HTMLTableCell : IHTMLElement { }

	public interface DispHTMLTableCell : IHTMLElement { }

	public interface IHTMLDocument2
	{
		IHTMLElement body { get; }
		IHTMLSelectionObject selection { get; }
		void write(params object[] psarray);
		void close();
		bool execCommand(string cmdID, bool showUI = false, object value = null);
		bool queryCommandState(string cmdID);
		bool queryCommandEnabled(string cmdID);
		object queryCommandValue(string cmdID);
		IHTMLElement createElement(string eTag);
	}

	public interface IHTMLDocument3
	{
		IHTMLElement documentElement { get; }
		IHTMLElement getElementById(string v);
		IHTMLElementCollection getElementsByTagName(string v);
	}

	public interface IHTMLSelectionObject
	{
		object createRange();
	}

	public interface IHTMLTxtRange
	{
		string text { get; set; }
		string htmlText { get; }
		IHTMLElement parentElement();
		void pasteHTML(string html);
		void select();
		void collapse(bool Start = true);
		bool findText(string String, int count = int.MaxValue, int Flags = 0);
		void moveToElementText(IHTMLElement element);
		bool execCommand(string cmdID, bool showUI = false, object value = null);
		bool queryCommandState(string cmdID);
		object queryCommandValue(string cmdID);
	}

	/// <summary>
	/// An element of the document; tables, rows and cells have their own classes.
	/// </summary>
	public class HTMLElementClass : IHTMLElement
	{
		internal readonly HtmlNode Node;

		internal HTMLElementClass(HtmlNode node) { Node = node; }

		internal static IHTMLElement Wrap(HtmlNode node)
		{
			if (node == null || node.NodeType != HtmlNodeType.Element) return null;
			switch (node.Name)
			{
				case "table": return new HTMLTableClass(node);
				case "tr": return new HTMLTableRowClass(node);
				case "td":
				case "th": return new HTMLTableCellClass(node);
				default: return new HTMLElementClass(node);
			}
		}

		public string tagName => Node.Name.ToUpperInvariant();
		public string id => Node.GetAttributeValue("id", null);

		/// <summary>
		/// Null when the element holds no text, as MSHTML answers.
		/// </summary>
		public string innerText
		{
			get
			{
				string text = HtmlEntity.DeEntitize(Node.InnerText);
				return text.Length == 0 ? null : text;
			}
			set => Node.InnerHtml = HtmlDocument.HtmlEncode(value ?? "");
		}

		public string innerHTML { get => Node.InnerHtml; set => Node.InnerHtml = value ?? ""; }

		public string outerHTML => Node.OuterHtml;

		public IHTMLElement parentElement => Wrap(Node.ParentNode);

		public void insertAdjacentHTML(string where, string html)
		{
			var nodes = HTMLDocument.Parse(Node, html);
			switch (where.ToLowerInvariant())
			{
				case "beforebegin": foreach (var n in nodes) Node.ParentNode.InsertBefore(n, Node); break;
				case "afterbegin": foreach (var n in nodes.AsEnumerable().Reverse()) Node.PrependChild(n); break;
				case "beforeend": foreach (var n in nodes) Node.AppendChild(n); break;
				case "afterend": foreach (var n in nodes.AsEnumerable().Reverse()) Node.ParentNode.InsertAfter(n, Node); break;
				default: throw new ArgumentException("Invalid argument.", nameof(where));
			}
		}

		public object getAttribute(string strAttributeName, int lFlags = 0) => Node.GetAttributeValue(strAttributeName, null);

		public void setAttribute(string strAttributeName, object AttributeValue, int lFlags = 1) => Node.SetAttributeValue(strAttributeName, Convert.ToString(AttributeValue));
	}

	public class HTMLTableClass : HTMLElementClass, IHTMLTable
	{
		internal HTMLTableClass(HtmlNode node) : base(node) { }

		/// <summary>
		/// The rows of this table, also those inside thead, tbody and tfoot (MSHTML adds the tbody
		/// the parser leaves out).
		/// </summary>
		public IHTMLElementCollection rows => new HTMLElementCollection(Node.ChildNodes
			.SelectMany(n => n.Name == "thead" || n.Name == "tbody" || n.Name == "tfoot" ? n.ChildNodes.AsEnumerable() : new[] { n })
			.Where(n => n.Name == "tr"));

		public void refresh() { }
	}

	public class HTMLTableRowClass : HTMLElementClass, HTMLTableRow
	{
		internal HTMLTableRowClass(HtmlNode node) : base(node) { }

		public IHTMLElementCollection cells => new HTMLElementCollection(Node.ChildNodes.Where(n => n.Name == "td" || n.Name == "th"));
	}

	public class HTMLTableCellClass : HTMLElementClass, HTMLTableCell, DispHTMLTableCell
	{
		internal HTMLTableCellClass(HtmlNode node) : base(node) { }
	}

	public class HTMLElementCollection : IHTMLElementCollection
	{
		readonly List<IHTMLElement> _items;

		internal HTMLElementCollection(IEnumerable<HtmlNode> nodes) { _items = nodes.Select(HTMLElementClass.Wrap).ToList(); }

		public int length => _items.Count;

		/// <summary>
		/// By position, or the first element of that id.
		/// </summary>
		public dynamic item(object name)
		{
			if (name is string id) return _items.FirstOrDefault(e => e.id == id);
			int index = Convert.ToInt32(name);
			return index >= 0 && index < _items.Count ? _items[index] : null;
		}

		public IEnumerator GetEnumerator() => _items.GetEnumerator();
	}

	/// <summary>
	/// A document: written as HTML text, always with html, head and body. Its selection is one
	/// text range, at the end of the body until something moves it.
	/// </summary>
	public partial class HTMLDocument : IHTMLDocument2, IHTMLDocument3
	{
		internal HtmlDocument Html = new HtmlDocument();
		internal HTMLTxtRangeClass Range;

		public HTMLDocument() { write(""); }

		/// <summary>
		/// Raised when a range becomes the selection.
		/// </summary>
		public event Action onselectionchange;

		internal void SelectionChanged() => onselectionchange?.Invoke();

		internal HtmlNode Body => Html.DocumentNode.Descendants("body").First();

		/// <summary>
		/// Parses HTML in the document of the given node; the nodes are not placed yet.
		/// </summary>
		internal static List<HtmlNode> Parse(HtmlNode owner, string html)
		{
			var holder = owner.OwnerDocument.CreateElement("div");
			holder.InnerHtml = html ?? "";
			var nodes = holder.ChildNodes.ToList();
			holder.RemoveAllChildren();
			return nodes;
		}

		/// <summary>
		/// Replaces the whole document; a fragment is placed into a body of its own.
		/// </summary>
		public void write(params object[] psarray)
		{
			string html = string.Concat(psarray ?? new object[0]);
			Html = new HtmlDocument();
			Html.LoadHtml(html);
			if (!Html.DocumentNode.Descendants("body").Any())
			{
				var root = Html.DocumentNode.Descendants("html").FirstOrDefault();
				if (root == null)
				{
					Html.LoadHtml("<html><head></head><body>" + html + "</body></html>");
				}
				else
				{
					var body = Html.CreateElement("body");
					foreach (var n in root.ChildNodes.Where(n => n.Name != "head").ToList())
					{
						n.Remove();
						body.AppendChild(n);
					}
					root.AppendChild(body);
				}
			}
			_undo.Clear();
			_redo.Clear();
			Range = new HTMLTxtRangeClass(this);
		}

		public void close() { }

		public IHTMLElement body => HTMLElementClass.Wrap(Body);

		public IHTMLElement documentElement => HTMLElementClass.Wrap(Html.DocumentNode.Descendants("html").First());

		public IHTMLSelectionObject selection => new HTMLSelectionObject(this);

		public IHTMLElement createElement(string eTag) => HTMLElementClass.Wrap(Html.CreateElement(eTag.ToLowerInvariant()));

		public IHTMLElement getElementById(string v) => HTMLElementClass.Wrap(Html.DocumentNode.Descendants().FirstOrDefault(n => n.NodeType == HtmlNodeType.Element && n.GetAttributeValue("id", null) == v));

		public IHTMLElementCollection getElementsByTagName(string v) => new HTMLElementCollection(Html.DocumentNode.Descendants(v.ToLowerInvariant()));

		public bool execCommand(string cmdID, bool showUI = false, object value = null) => Range.execCommand(cmdID, showUI, value);

		public bool queryCommandState(string cmdID) => Range.queryCommandState(cmdID);

		public object queryCommandValue(string cmdID) => Range.queryCommandValue(cmdID);

		/// <summary>
		/// Undo and Redo are enabled when there is a step to take; the other commands always.
		/// </summary>
		public bool queryCommandEnabled(string cmdID)
		{
			switch (cmdID.ToLowerInvariant())
			{
				case "undo": return _undo.Count > 0;
				case "redo": return _redo.Count > 0;
				default: return true;
			}
		}
	}

	public class HTMLSelectionObject : IHTMLSelectionObject
	{
		readonly HTMLDocument _document;

		internal HTMLSelectionObject(HTMLDocument document) { _document = document; }

		/// <summary>
		/// A copy of the selection; select() makes a range the selection again.
		/// </summary>
		public object createRange() => _document.Range.Clone();
	}
}
