/*
 * Walks an XML element tree and mirrors it as TreeView nodes, one node per element that has an "n"
 * attribute, with that element's attributes read into a SourceControl kept in the node's Tag.
 * PerformXmlElement recurses into the children after adding a node, so a skipped element also
 * hides its descendants. Along the way it adds bookmarks to shared collections on Program (root,
 * image, table, checkbox and column lists), which fill up across calls and are not cleared here.
 * The constructor uses Program.Caller to decide which tag names count as supported, and AddColumns
 * parses table columns from a CDATA list.
 */
using System;
using System.Windows.Forms;
using System.IO;
using System.Xml.Linq;
using System.Linq;
using System.Collections.Generic;

namespace OutlookTemplateDesigner
{
    internal class Xml2TreeView
    {
        /// <summary>
        /// Tag names are looked for as case-insensitive substrings of an element's Tag attribute,
        /// not as whole values.
        /// </summary>
        internal const string Picture = "Picture";
        internal const string PictureUrl = "PictureUrl";
        internal const string PictureLocal = "PictureLocal";
        internal const string DocumentFile = "File";
        internal const string HTMLFile = "HTMLFile";
        internal const string OleObject = "OleObject";
        internal const string Hyperlink = "Hyperlink";

        /// <summary>
        /// Node keys are this prefix plus a running count, giving k1, k2 and so on.
        /// </summary>
        internal const string NodeKeyPrefix = "k";
        /// <summary>
        /// May stay null, in which case no icons are set on the nodes.
        /// </summary>
        internal ImageList.ImageCollection Images;

        /// <summary>
        /// Counts the nodes this instance adds and is never reset, so keys stay unique over
        /// repeated calls.
        /// </summary>
        private int _counter = 0;
        /// <summary>
        /// Attribute holding the node text; elements without it are skipped along with everything
        /// below them.
        /// </summary>
        private readonly string XAttributeName = "n";
        private List<string> _supportedTags = new List<string>();
        /// <summary>
        /// A Tag that matches one of these clears the name, so no node is made for that element.
        /// </summary>
        private List<string> _unsupportedTags = new List<string> { OleObject, DocumentFile };
        private List<string> _unsupportedControlTypes = new List<string>();

        /// <summary>
        /// For MailItem callers every picture tag is supported; for any other caller the picture
        /// tags go to the unsupported list and Attachment controls are excluded outright.
        /// </summary>
        internal Xml2TreeView()
        {
            if (Program.Caller == Program.CallerId.MailItem)
            {
                _supportedTags = new List<string> { PictureUrl, PictureLocal, Picture, HTMLFile, Hyperlink };
            }
            else
            {
                _supportedTags = new List<string> { PictureUrl, HTMLFile, Hyperlink };
                _unsupportedTags.Add(PictureLocal);
                _unsupportedTags.Add(Picture);
                _unsupportedControlTypes.Add(NamedItems.XMLControlTypes.Attachment.ToString());
            }
        }

        internal void PerformXmlElement(TreeNodeCollection nodes, XElement element)
        {
            try
            {
                if (element == null)
                    return;

                if (element.Attribute(XAttributeName) == null)
                    return;

                TreeNode node = null;
                string cType = null;
                string name = (element.Attribute(XAttributeName).Value);
                string caption = null;
                SourceControl ctl = null;

                // Elements whose control type is not excluded get a SourceControl. The Bookmark
                // attribute is read without a check, so if it is missing, the exception lands in
                // the catch below and no node is added.
                if (element.Attribute("ControlType") != null && !_unsupportedControlTypes.Contains(element.Attribute("ControlType").Value, StringComparer.InvariantCultureIgnoreCase))
                {
                    cType = element.Attribute("ControlType").Value;
                    ctl = new SourceControl()
                    {
                        Name = name,
                        ControlType = cType,
                        Bookmark = element.Attribute("Bookmark").Value
                    };
                    // Multi-select is set only when the value is exactly "1".
                    if (element.Attribute("MultiSelect") != null && element.Attribute("MultiSelect").Value == "1") ctl.IsMultiSelectListBox = true;
                    if (element.Attribute("Caption") != null)
                    {
                        caption = element.Attribute("Caption").Value;
                        ctl.Caption = caption;
                    }

                    if (element.Attribute("Tag") != null)
                    {
                        // Each supported tag found in the Tag text overwrites the previous one, so
                        // the last match in list order is kept, and each match adds the bookmark
                        // to ImageBookmarks.
                        foreach (var t in _supportedTags)
                        {
                            if (element.Attribute("Tag").Value.IndexOf(t, StringComparison.InvariantCultureIgnoreCase) != -1)
                            {
                                ctl.Tag = t;
                                Program.ImageBookmarks.Add(ctl.Bookmark);
                            }
                        }
                        // Unsupported tags are checked only when no supported tag matched; a match
                        // still lets Width and Height be parsed but drops the node.
                        if (string.IsNullOrEmpty(ctl.Tag))
                        {
                            foreach (var t in _unsupportedTags)
                            {
                                if (element.Attribute("Tag").Value.IndexOf(t, StringComparison.InvariantCultureIgnoreCase) != -1)
                                {
                                    name = null;
                                }
                            }
                        }
                    }

                    if (element.Attribute("Width") != null)
                    {
                        float d;
                        // Read as XML writes numbers, whatever the culture; a value that fails to parse
                        // leaves d at 0, so the size becomes 0.
                        float.TryParse(element.Attribute("Width").Value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out d);
                        ctl.Width = PointToPixelX(d);
                    }
                    if (element.Attribute("Height") != null)
                    {
                        float d;
                        float.TryParse(element.Attribute("Height").Value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out d);
                        ctl.Height = PointToPixelY(d);
                    }

                    // Only elements that will become nodes are registered as root bookmarks.
                    if (!string.IsNullOrEmpty(name))
                    {
                        Program.RootBookmarks.Add(ctl.Bookmark);

                        if (cType == NamedItems.XMLControlTypes.Attachment.ToString()) Program.ImageBookmarks.Add(ctl.Bookmark);

                        // A Subform is turned into a Table control, and it is listed in
                        // TableBookmarks and Tables only if a Columns child exists.
                        if (cType == NamedItems.XMLControlTypes.Subform.ToString())
                        {
                            cType = NamedItems.XMLNodes.Table.ToString();
                            ctl.ControlType = cType;
                            if (element.Element("Columns") != null)
                            {
                                AddColumns(ref ctl, element);
                                Program.TableBookmarks.Add(ctl.Bookmark);
                                Program.Tables.Add(ctl);
                            }
                        }
                    }
                }
                else if (element.Attribute("ControlType") != null && _unsupportedControlTypes.Contains(element.Attribute("ControlType").Value, StringComparer.InvariantCultureIgnoreCase))
                {
                    name = null;
                }
                else
                {
                    // Without a ControlType, a Columns child makes a table entry; otherwise the
                    // element is treated as a Form and its node's Tag stays null.
                    if (element.Element("Columns") != null)
                    {
                        cType = NamedItems.XMLNodes.Table.ToString();
                        ctl = new SourceControl()
                        {
                            Name = name,
                            ControlType = cType,
                            Bookmark = element.Attribute("Bookmark").Value
                        };
                        Program.TableBookmarks.Add(ctl.Bookmark);
                        Program.RootBookmarks.Add(ctl.Bookmark);
                        AddColumns(ref ctl, element);
                    }
                    else cType = NamedItems.XMLNodes.Form.ToString();
                }

                if (!string.IsNullOrEmpty(name))
                {
                    // The key is computed before the increment, so with _counter at 0 the first
                    // node gets k1.
                    var nodeKey = NodeKeyPrefix + (_counter + 1).ToString();
                    _counter++;
                    node = nodes.Add(nodeKey, name);
                    var imageKey = "empty";
                    // The Icon attribute takes precedence; otherwise the control type name, such
                    // as Table or Form, is tried as the image key.
                    if (element.Attribute("Icon") != null)
                    {
                        imageKey = element.Attribute("Icon").Value;
                    }
                    else
                    {
                        imageKey = cType;
                    }
                    // An image key missing from Images leaves the node's image keys unset.
                    if (Images != null && !string.IsNullOrEmpty(imageKey) && Images.ContainsKey(imageKey))
                    {
                        node.ImageKey = imageKey;
                        node.SelectedImageKey = imageKey;
                    }
                    if (ctl != null)
                    {
                        // The comparison ignores case, so both checkbox and CheckBox register.
                        if (ctl.ControlType.ToLower() == NamedItems.XMLControlTypes.CheckBox.ToString().ToLower()) Program.CheckBoxBookmarks.Add(ctl.Bookmark);
                    }

                    node.Tag = ctl;

                    // Children are added under this node; an exception in one child is caught in
                    // that child's own call, so its siblings are still processed.
                    if (element.HasElements)
                    {
                        foreach (XElement e in element.Elements())
                        {
                            PerformXmlElement(node.Nodes, e);
                        }
                    }
                }
            }
            catch (Exception Ex)
            {
                if (Program.IsTraceMode())
                {
                    Program.WriteTraceText(Program.TraceTdaLogFile, "TDA: PerformXmlElement exception: " + Ex.ToString(), false);
                }
            }
        }

        /// <summary>
        /// Reads a semicolon-separated column list from the CDATA that must be the first node of
        /// the Columns child, adding each column to ctl.Columns and to the shared column lists on
        /// Program.
        /// </summary>
        private void AddColumns(ref SourceControl ctl, XElement element)
        {
            string strXml = null;
            try
            {
                // A missing Columns child, an empty one, or a first node that is not CDATA throws
                // here, leaving strXml null so no columns are added.
                strXml = ((System.Xml.Linq.XCData)element.Element("Columns").FirstNode).Value;
            }
            catch
            {
            }

            if (strXml != null)
            {
                // Empty entries, such as the one after a trailing semicolon, are dropped.
                string[] aryColumns = strXml.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries);
                foreach (string column in aryColumns)
                {
                    // Parts without a comma are skipped. The name comes first, the bookmark last
                    // and between them the caption, which may be empty or hold commas.
                    if (column.Contains(","))
                    {
                        // Example: "Qty,Unit, price,b7" gives name Qty, caption "Unit, price" and
                        // bookmark b7, while "Qty,b7" gives an empty caption.
                        string[] columnItems = column.Split(',');
                        SourceControl cCol = new SourceControl()
                        {
                            Name = columnItems[0],
                            Caption = string.Join(",", columnItems, 1, columnItems.Length - 2),
                            Bookmark = columnItems[columnItems.Length - 1]
                        };
                        ctl.Columns.Add(cCol);
                        Program.ColumnBookmarks.Add(cCol.Bookmark);
                        Program.ColumnControls.Add(cCol);
                    }
                }
            }
        }

        /// <summary>
        /// Converts points to pixels at 72 points per inch, using the screen DPI from a temporary
        /// form; the result is truncated, so 10 points at 96 DPI gives 13.
        /// </summary>
        private int PointToPixelX(float points)
        {
            using (Form f = new Form())
            using (var g = f.CreateGraphics())
                return (int)(points * (float)g.DpiX / 72);
        }

        /// <summary>
        /// Same conversion for height, but the fraction is kept, so 10 points at 96 DPI gives about
        /// 13.33.
        /// </summary>
        private float PointToPixelY(float points)
        {
            using (Form f = new Form())
            using (var g = f.CreateGraphics())
                return points * (float)g.DpiY / 72;
        }
    }

    /// <summary>
    /// Field holder for one control, table or column read from the XML; ToString returns Caption,
    /// which is null when no caption was read.
    /// </summary>
    internal class SourceControl
    {
        internal string Name;
        internal string Bookmark;
        internal string ControlType;
        internal string Caption;
        internal bool IsMultiSelectListBox;
        internal string Tag;
        internal float Width;
        internal float Height;

        /// <summary>
        /// Filled only by AddColumns for table entries, and stays empty for other controls.
        /// </summary>
        internal List<SourceControl> Columns = new List<SourceControl>();

        public SourceControl() { }
        public override string ToString()
        {
            return Caption;
        }
    }
}
