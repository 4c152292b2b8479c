/*
 * Walks a form XML element and its descendants depth first, adding one tree node per element with
 * a non-empty n attribute and attaching a SourceControl as that node's Tag. Elements with
 * ControlType become fields. Subform controls and elements with a Columns child become tables,
 * whose column list AddColumns parses from CDATA text. Each added node's element is kept in
 * xElements under the node's key. Every call has its own handler, so an element that throws before
 * its node is added is left out while its siblings still load.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;

namespace PowerPointTemplateDesigner
{
    /// <summary>
    /// Builds tree nodes from form XML and records bookmarks in Connect's shared lists: fields as
    /// the bracketed text FillOutput looks for, tables by name.
    /// </summary>
    class Xml2TreeView
    {
        /// <summary>
        /// The n attribute holds the element's display name; an element without it is skipped
        /// together with its whole subtree.
        /// </summary>
        readonly string XAttributeName = "n";
        /// <summary>
        /// Each key is "k" plus one more than the count at the time, so the first node added gets
        /// k1 and the third gets k3.
        /// </summary>
        internal Dictionary<string, XElement> xElements = new Dictionary<string, XElement>();
        /// <summary>
        /// Optional; when it is null or lacks a key, the node gets no image key of its own.
        /// </summary>
        internal ImageList.ImageCollection Images;

        internal void PerformXmlElement(TreeNodeCollection nodes, XElement element)
        {
            try
            {
                if (element == null)
                    return;
                if (element.Attribute(XAttributeName) == null)
                    return;

                TreeNode node = null;
                string iconKey = null;
                string elementName = element.Attribute(XAttributeName).Value;
                SourceControl ctl = null;
                if (element.Attribute("ControlType") != null)
                {
                    iconKey = element.Attribute("ControlType").Value;
                    // A field must carry a Bookmark attribute; without one this line throws, and
                    // the catch below leaves the element and its subtree out of the tree and out
                    // of the bookmark lists.
                    ctl = new SourceControl { Name = elementName, ControlType = iconKey, Bookmark = element.Attribute("Bookmark").Value };
                    if (element.Attribute("MultiSelect") != null && element.Attribute("MultiSelect").Value == "1")
                        ctl.IsMultiSelectListBox = true;
                    if (element.Attribute("Tag") != null)
                        ctl.Tag = element.Attribute("Tag").Value;
                    // Parsed with the invariant culture, so "12.5" is 12.5 on any system; text
                    // that does not parse leaves the size at 0.
                    if (element.Attribute("Width") != null)
                        Single.TryParse(element.Attribute("Width").Value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out ctl.Width);
                    if (element.Attribute("Height") != null)
                        Single.TryParse(element.Attribute("Height").Value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out ctl.Height);
                    Connect.RootBookmarks.Add(NodeDropper.StartBookmark + ctl.Bookmark + NodeDropper.EndBookmark);
                    // A subform is shown and dropped as a table. It stays in RootBookmarks as
                    // well, and it is listed as a table only when it has a Columns child.
                    if (iconKey == NamedItems.XMLControlTypes.Subform.ToString())
                    {
                        iconKey = NamedItems.XMLNodes.Table.ToString();
                        ctl.ControlType = iconKey;
                        if (element.Element("Columns") != null)
                        {
                            AddColumns(ref ctl, element);
                            Connect.TableBookmarks.Add(ctl.Bookmark);
                        }
                    }
                }
                else //table columns
                {
                    // Without ControlType, an element with Columns is a table, and any other
                    // element becomes a Form node whose Tag stays null.
                    if (element.Element("Columns") != null)
                    {
                        iconKey = NamedItems.XMLNodes.Table.ToString();
                        ctl = new SourceControl { Name = elementName, ControlType = iconKey, Bookmark = element.Attribute("Bookmark").Value };
                        Connect.TableBookmarks.Add(ctl.Bookmark);
                        Connect.RootBookmarks.Add(NodeDropper.StartBookmark + ctl.Bookmark + NodeDropper.EndBookmark);
                        AddColumns(ref ctl, element);
                    }
                    else
                        iconKey = NamedItems.XMLNodes.Form.ToString();
                }
                // An empty name adds no node and skips the children, although a field's bookmarks
                // above are already recorded.
                if (!string.IsNullOrEmpty(elementName))
                {
                    string nodeKey = "k" + (xElements.Count + 1).ToString();
                    xElements.Add(nodeKey, element);
                    node = nodes.Add(nodeKey, elementName);

                    string imageKey = "empty";
                    // The Icon attribute wins over the control type. The key is used only if the
                    // image list holds it, so an unknown Icon leaves the node without an image
                    // key.
                    if (element.Attribute("Icon") != null)
                        imageKey = element.Attribute("Icon").Value;
                    else
                        imageKey = iconKey;
                    if (Images != null && !string.IsNullOrEmpty(imageKey) && Images.ContainsKey(imageKey))
                    {
                        node.ImageKey = imageKey;
                        node.SelectedImageKey = imageKey;
                    }
                    node.Tag = ctl;
                    if (element.HasElements)
                        foreach (XElement subElement in element.Elements())
                        {
                            // A Columns child adds no node unless it carries an n attribute.
                            PerformXmlElement(node.Nodes, subElement);
                        }
                }
            }
            catch (Exception ex)
            {
                // Errors are swallowed here and written out only when trace mode is on.
                if (Connect.IsTraceMode())
                    Connect.WriteTraceText(Connect.TraceTdaLogFile, "TDA: PerformXmlElement exception: " + ex.ToString(), false);
            }

        }

        private void AddColumns(ref SourceControl ctl, XElement element)
        {
            string columnsInfo = null;
            try
            {
                // The column list must be the first node of Columns and a CDATA section; otherwise
                // the cast or access throws, is ignored, and the table gets no columns.
                columnsInfo = ((XCData)element.Element("Columns").FirstNode).Value;
                if (Connect.IsTraceMode())
                    Connect.WriteTraceText(Connect.TraceTdaLogFile, "columnsInfo: " + columnsInfo, false);
            }
            catch { }
            if (columnsInfo != null)
            {
                // Empty entries from ";;" or a trailing ";" are dropped, and entries without a
                // comma are skipped below.
                string[] columns = columnsInfo.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries);
                foreach (string col in columns)
                {
                    if (col.Contains(","))
                    {
                        // Each entry is "name,caption,bookmark": the name first, the bookmark last
                        // and between them the caption, which may be empty or hold commas.
                        // Example: "Id,No,bm1;Qty,Amount,bm2" gives two columns.
                        string[] info = col.Split(',');
                        // With a single comma, "Id,bm1" gives name Id, bookmark bm1 and an empty
                        // caption, since Join then takes zero parts.
                        SourceControl subCtl = new SourceControl { Name = info[0], Caption = string.Join(",", info, 1, info.Length - 2), Bookmark = info[info.Length - 1] };
                        ctl.Columns.Add(subCtl);
                    }
                }
            }
        }
    }

    /// <summary>
    /// One catalogue entry: a field, a table or a table column. Columns is filled only for tables.
    /// </summary>
    class SourceControl
    {
        internal string Name;
        internal string Bookmark;
        internal string ControlType;
        internal string Caption;
        internal List<SourceControl> Columns = new List<SourceControl>();
        internal bool IsMultiSelectListBox;
        internal string Tag;
        internal float Width;
        internal float Height;
        /// <summary>
        /// The column dialog's list shows items by this text, so a column appears under its
        /// caption, and an entry without a caption appears blank.
        /// </summary>
        public override string ToString()
        {
            return Caption;
        }
    }//class SourceControl
}//ns
