/*
 * Builds a TreeView from an XML description of source controls, walking elements recursively. Each
 * element that has an "n" attribute and is not filtered out becomes a node with key "k1", "k2" and
 * so on, and the same key maps to the element in xElements. Control and table elements get a
 * SourceControl in the node's Tag. Their bookmarks, and the columns parsed from a CDATA block, are
 * also added to the shared static collections on Connect. Each call catches its own exceptions and
 * writes them to the trace log.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

using System.Xml.Linq;




namespace ExcelTemplateDesigner
{
    class Xml2TreeView
    {

        #region Private Fields
        /// <summary>
        /// Elements without this attribute are skipped together with all their descendants.
        /// </summary>
        private readonly string XAttributeName = "n";

        /// <summary>
        /// Matched as a case-insensitive substring of the Tag attribute. When several entries
        /// match, the last one wins.
        /// </summary>
        private readonly List<string> _supportedTags = new List<string> { "Hyperlink"};

        /// <summary>
        /// Checked only when no supported tag matched. For example, a Tag of "Hyperlink;Picture"
        /// keeps the element, but "PictureUrl" alone drops the element and its whole subtree.
        /// </summary>
        private readonly List<string> _unsupportedTags = new List<string>
        {PictureUrl, PictureLocal, Picture, OleObject, DocumentFile, HTMLFile};

        /// <summary>
        /// An element with one of these control types gets no node and is not descended into.
        /// </summary>
        private readonly List<string> _unsupportedControlTypes = new List<string> { "Attachment" };

        internal const string PictureUrl = "PictureUrl";
        internal const string PictureLocal = "PictureLocal";
        internal const string Picture = "Picture";
        internal const string DocumentFile = "File";
        internal const string HTMLFile = "HTMLFile";
        internal const string OleObject = "OleObject";
        internal const string Hyperlink = "Hyperlink";

        #endregion //Private Fields

        #region Internal Properties

        /// <summary>
        /// Keys are "k" followed by Count+1. Entries are only ever added here, so each key is new;
        /// the third element added gets "k3". The TreeNode uses the same key, which lets a node be
        /// mapped back to its element.
        /// </summary>
        internal Dictionary<string, XElement> xElements = new Dictionary<string, XElement>();
        /// <summary>
        /// Optional; when it is null, nodes get no icons.
        /// </summary>
        internal ImageList.ImageCollection Images;

        #endregion //Internal Properties

        #region Internal Methods
        internal void PerformXmlElement(TreeNodeCollection nodes, XElement element)
        {
            try
            {
            // The Bookmark attribute is required on control and table elements. If it is missing,
            // reading .Value throws, and the handler at the end of this method stops processing
            // this element.
            if (element == null) return;

            // Only elements with a valid name attribute are processed.
            if (element.Attribute(XAttributeName) == null)
                return;

            TreeNode node = null;
            var elementType = string.Empty;

            // store element values before the element pointer is changed...
            string elementName = element.Attribute(XAttributeName).Value;

            // Used for list controls
            SourceControl ctl = null;

            if (element.Attribute("ControlType") != null && !_unsupportedControlTypes.Contains(element.Attribute("ControlType").Value, StringComparer.InvariantCultureIgnoreCase))
                                                          
            {
                elementType = element.Attribute("ControlType").Value;
                ctl = new SourceControl { Name = elementName, ControlType = elementType, Bookmark = element.Attribute("Bookmark").Value };

                if (element.Attribute("MultiSelect") != null)
                {
                    // Only the exact value "1" turns on multi-select.
                    if (element.Attribute("MultiSelect").Value == "1")
                    {
                        ctl.IsMultiSelectListBox = true;
                    }
                }
                if (element.Attribute("Caption") != null)
                {
                    ctl.Caption = element.Attribute("Caption").Value;
                }


                if (element.Attribute("Tag") != null)
                {
                    foreach(string tag in _supportedTags)
                    {
                        if (element.Attribute("Tag").Value.IndexOf(tag,StringComparison.InvariantCultureIgnoreCase) != -1)
                        {
                            ctl.Tag = tag;
                        }
                    }
                    if (string.IsNullOrEmpty(ctl.Tag))
                    {
                        foreach (string tag in _unsupportedTags)
                        {
                            if (element.Attribute("Tag").Value.IndexOf(tag, StringComparison.InvariantCultureIgnoreCase) != -1)
                            {
                                return;
                            }
                        }
                    }
                       
                }

                // A control whose name is empty is built but not registered, and it gets no node
                // further down.
                if (!string.IsNullOrEmpty(elementName))
                {
                    Connect.RootBookmarks.Add(ctl.Bookmark);

                    // Adjust subforms to tables...
                    if (elementType == NamedItems.XMLControlTypes.Subform.ToString())
                    {
                        elementType = NamedItems.XMLNodes.Table.ToString();
                        ctl.ControlType = elementType;
                        if (element.Element("Columns") != null)
                        {
                            AddColumns(ref ctl, element);
                            Connect.TableBookmarks.Add(ctl.Bookmark);
                        }
                    }
                }
            }
            else // Now process tables
            {
                // Reached when ControlType is missing or is an unsupported type.
                if (element.Attribute("ControlType") != null && 
                    _unsupportedControlTypes.Contains(element.Attribute("ControlType").Value,
                        StringComparer.InvariantCultureIgnoreCase))
                {
                    elementName = null; // Do not consider that item as node to include in the TreeView nor as column
                }
                else if (element.Element("Columns") != null)
                {
                    elementType = NamedItems.XMLNodes.Table.ToString();
                    ctl = new SourceControl { Name = elementName, ControlType = elementType, Bookmark = element.Attribute("Bookmark").Value };
                    Connect.RootBookmarks.Add(ctl.Bookmark);
                    Connect.TableBookmarks.Add(ctl.Bookmark);
                    AddColumns(ref ctl, element);
                }
                else // It's a Form...
                {
                    // A plain form gets no SourceControl, so its node's Tag is null, but its
                    // children are still walked.
                    elementType = NamedItems.XMLNodes.Form.ToString();
                }
            }

            if (!string.IsNullOrEmpty(elementName))
            {
                string nodeKey = "k" + (xElements.Count+1).ToString();
                xElements.Add(nodeKey, element);
                node = nodes.Add(nodeKey, elementName);
                string imageKey = "empty";

                // An Icon attribute overrides the icon derived from the element type.
                if (element.Attribute("Icon") != null)
                {
                    imageKey = element.Attribute("Icon").Value;
                }
                else
                {
                    imageKey = elementType;
                }

                // The icon is applied only when elementType is non-empty, even if an Icon
                // attribute was given.
                if ((Images != null) &&
                    (!string.IsNullOrEmpty(elementType)) && // Key cannot be blank
                    Images.ContainsKey(imageKey)) // Try to find icon and set up node
                {
                    node.ImageKey = imageKey;
                    node.SelectedImageKey = imageKey;
                }

                // Assign columns to node (for lists and tables)
                node.Tag = ctl;

                // Recursively search the rest of the nodes
                if (element.HasElements)
                {
                    // Recursion happens only below elements that became nodes, and each child's
                    // nodes go under this node.
                    foreach (XElement childElement in element.Elements())
                    {
                        PerformXmlElement(node.Nodes, childElement);
                    }
                }
            }

            }
            catch(Exception err)
            {
                // Because each call catches its own exception, a failing child stops only its own
                // subtree, and the parent carries on with the next child. Nodes and xElements
                // entries added before the failure remain.
                Connect.WriteTraceText(Connect.TraceTdaLogFile, "PerformXmlElement exception: " + err.ToString(), false);
            }

        }

       #endregion //Internal Methods

        #region Private Methods
        
        private void AddColumns(ref SourceControl ctl, XElement element)
        {
            string columnsInfo = null;
            try
            {
                // If the first node of Columns is not CDATA, the cast throws and the exception is
                // swallowed, so no columns are added.
                columnsInfo = ((XCData)element.Element("Columns").FirstNode).Value;
                if (Connect.IsTraceMode())
                {
                    Connect.WriteTraceText(Connect.TraceTdaLogFile, "columnsInfo: " + columnsInfo, false);
                }
            }
            catch
            {
               
            }
            if (columnsInfo != null)
            {
                // For example, "Qty,Quantity,b1;Note,,b2;A,x,y,b3" yields captions "Quantity", ""
                // and "x,y", with bookmarks b1, b2 and b3. "A,b" yields an empty caption and
                // bookmark b.
                var columns = columnsInfo.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries);

                foreach (var col in columns)
                {
                    // Entries without a comma are ignored. The name comes first, the bookmark
                    // last and between them the caption, which may be empty or hold commas.
                    if (col.Contains(","))
                    {
                        var parts = col.Split(',');
                        var column = new SourceControl { Name = parts[0], Caption = string.Join(",", parts, 1, parts.Length - 2), Bookmark = parts[parts.Length - 1] };
                        ctl.Columns.Add(column);
                        Connect.ColumnBookmarks.Add(column.Bookmark);
                        Connect.ColumnControls.Add(column);
                    }
                }
            }
        }
        #endregion // Private Methods
    }

    /// <summary>
    /// Describes one source control or one table column. Columns is filled only for tables.
    /// </summary>
    class SourceControl
    {
        internal string Name;
        internal string Bookmark;
        internal string ControlType;
        internal string Caption;
        internal bool IsMultiSelectListBox = false;
        internal string Tag;
        internal List<SourceControl> Columns = new List<SourceControl>();

        /// <summary>
        /// Caption is used as the display text; it is null when no caption was read.
        /// </summary>
        public override string ToString()
        {
            return Caption;
        }
    }
}
