/*
 * Turns a tree node dropped onto the HTML editor into a placeholder in the document, choosing the
 * form from the SourceControl kept in the node's Tag. Plain fields and hyperlinks become a
 * bookmark text such as "[Name]". That text is not pasted here but left in Program.DroppedControl
 * (and, to start a bullet list, Program.Command) before a simulated mouse click. Images,
 * attachments and checkboxes are pasted directly, with the bookmark as the element id. Tables go
 * through TableDrop, which asks the user for columns in a dialog, builds the table and fills its
 * header via FillTable; Output later reads these ids and bracketed names back.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.IO;
using mshtml;

namespace OutlookTemplateDesigner
{
    class NodeDropper
    {
        /// <summary>
        /// Set from the dropped node on each NodeDrop call and read only within that call;
        /// TableDrop receives it as an argument instead.
        /// </summary>
        private SourceControl _sourceControl;
        /// <summary>
        /// Wraps a bookmark in square brackets, so "Cust.Name" becomes "[Cust.Name]"; Output finds
        /// root bookmarks by looking for text between such brackets.
        /// </summary>
        const string bookMarkPattern = "[{0}]";

        internal void NodeDrop(TreeNode node, HtmlEditor editor)
        {
            // A node with no Tag inserts nothing; any other Tag type makes the cast below throw.
            if (node.Tag != null)
            {
                _sourceControl = (SourceControl)node.Tag;

                if (Program.IsTraceMode())
                {
                    Program.WriteTraceText(Program.TraceTdaLogFile, _sourceControl.Name + ";" + _sourceControl.Bookmark + ";" + _sourceControl.IsMultiSelectListBox.ToString(), false);
                }

                // Compared lowercased against the enum name, so "checkbox" and "CheckBox" both
                // count.
                var checkbox = (_sourceControl.ControlType.ToLower() == NamedItems.XMLControlTypes.CheckBox.ToString().ToLower());
                var bookMark = String.Format(bookMarkPattern, _sourceControl.Bookmark);

                // Multi-select list boxes and single-column sources go into a bullet list; every
                // path in this block returns, so the branches below never run for them.
                if (_sourceControl.IsMultiSelectListBox || _sourceControl.Columns.Count==1)
                {
                    var commandName = "InsertUnorderedList";

                    var parentElement = editor.GetTextRangeParentElement();

                    if (Program.IsTraceMode() && parentElement != null)
                    {
                        Program.WriteTraceText(Program.TraceTdaLogFile, "Parent: " + parentElement.tagName+";"+(parentElement.innerText==null).ToString(), false);
                    }

                    // Caret already in a list item: an empty item receives the bookmark through
                    // the click drop, while a filled one gets a new li carrying the bookmark.
                    if (parentElement != null && parentElement.tagName.ToLower() == "li")
                    {

                        if (parentElement.innerText == null)
                        {
                            Program.DroppedControl = bookMark;
                            Win32.DoMouseClick();
                        }
                        else
                        {
                            var newLi = editor.document.createElement("li");
                            newLi.innerText = bookMark;
                            // beforeEnd on the li's parent list puts the new item after the last
                            // item of that list, not right after the current one.
                            parentElement.parentElement.insertAdjacentHTML("beforeEnd", newLi.outerHTML);
                        }

                        return;
                    }

                    // Outside a list, a new list is started only where the current element is
                    // empty or whitespace, with Command carrying "InsertUnorderedList" along with
                    // the bookmark; in any other case nothing is inserted.
                    if (parentElement != null)
                    {
                        if (parentElement.innerText == null || string.IsNullOrEmpty(parentElement.innerText.Trim()))
                        {
                            Program.DroppedControl = bookMark;
                            Program.Command = commandName;
                            Win32.DoMouseClick();
                            return;
                        }
                    }

                    return;
                }

                // Attachments always show the "picture" dummy image; if that file is missing under
                // AppSettings.AppPath, nothing is inserted.
                if (_sourceControl.ControlType.ToLower() == NamedItems.XMLControlTypes.Attachment.ToString().ToLower())
                {
                    var imagePath = Path.Combine(AppSettings.AppPath, DummyFiles["picture"]);
                    if (File.Exists(imagePath))
                    {
                        string imgDimensions=string.Empty;

                        // The bookmark becomes the img id without brackets; Output collects img
                        // ids that are found in Program.ImageBookmarks.
                        editor.PasteIntoSelection(string.Format("<img src=\"{0}\" id={1}{2}>", imagePath, _sourceControl.Bookmark,imgDimensions));
                        return;
                    }

                } else if (!string.IsNullOrEmpty(_sourceControl.Tag))
                {
                    // Exact-case match, so "hyperlink" falls through to the image lookup, finds no
                    // key and inserts nothing.
                    if (_sourceControl.Tag == "Hyperlink")
                    {
                        Program.DroppedControl = bookMark;
                        Win32.DoMouseClick();
                        return;
                    }
                    
                    string imagePath = null;
                    // The tag is lowercased to match the lowercased keys, so "PictureUrl" maps to
                    // dummy-image.png; an unknown tag leaves imagePath null, File.Exists then
                    // returns false and nothing is pasted.
                    if (DummyFiles.ContainsKey(_sourceControl.Tag.ToLower()))
                    {
                        imagePath = Path.Combine(AppSettings.AppPath, DummyFiles[_sourceControl.Tag.ToLower()]);
                    }
                    if (File.Exists(imagePath))
                    {
                        editor.PasteIntoSelection(string.Format("<img src=\"{0}\" id={1}>", imagePath, _sourceControl.Bookmark));
                        return;
                    }
                }
                else
                {
                    // Unlike the checks above, this comparison is case-sensitive against "Table".
                    if (_sourceControl.ControlType == NamedItems.XMLNodes.Table.ToString())
                    {
                        TableDrop(_sourceControl, editor);
                        return;
                    }

                    if (checkbox)
                    {
                        // The label falls back to the control name when Caption is empty; the
                        // input id carries the bookmark so Output can match it against
                        // Program.CheckBoxBookmarks.
                        var checkBoxName = _sourceControl.Name;

                        if (!string.IsNullOrEmpty(_sourceControl.Caption))
                        {
                            checkBoxName = _sourceControl.Caption;
                        }

                        editor.PasteIntoSelection(string.Format("<input id={0} type=checkbox checked>&nbsp;{1}", _sourceControl.Bookmark, checkBoxName));
                        return;
                    }

                    // Failures of the click drop are only written to the trace file when tracing
                    // is on; the user sees nothing.
                    try {
                        if (Program.IsTraceMode())
                        {
                            Program.WriteTraceText(Program.TraceTdaLogFile, "NodeDrop: " + String.Format(bookMarkPattern, _sourceControl.Bookmark), false);
                        }

                        //.... drop control by setting drop control into program class and execute mouse click...
                        Program.DroppedControl = bookMark;
                        Win32.DoMouseClick();
                    } catch (Exception ex) {
                        if (Program.IsTraceMode())
                        {
                            Program.WriteTraceText(Program.TraceTdaLogFile, "NodeDrop: " + ex.ToString(), false);
                        }
                    }
                    
                }


            }
        }

        /// <summary>
        /// Inserts a table whose id is the table bookmark and whose header cells carry the column
        /// bookmarks. The id must be unique, because both this method and Output find the table
        /// with getElementById, so a second drop of the same table is refused with a message. Any
        /// exception is swallowed silently.
        /// </summary>
        private void TableDrop(SourceControl sourceControl, HtmlEditor editor)
        {
            try
            {
                string bookmark = sourceControl.Bookmark;

                if (editor.GetElementById(bookmark)!=null) {
                    MessageBox.Show("Adding the same table multiple times in the same document is not supported", AppSettings.AppProduct, MessageBoxButtons.OK);
                    return;
                }

                if (!string.IsNullOrEmpty(bookmark) && sourceControl.Columns.Count > 0)
                {
                    // An empty list, from cancelling the dialog or choosing nothing, ends the drop
                    // without creating a table.
                    var selectedFields = PickSelectedFields(sourceControl.Columns);
                    if (selectedFields.Count!=0)
                    {
                        string tableAttributes = "id=\"" + bookmark + "\" cellSpacing=1 cellPadding=1 width=75% border=1";
                        // Sized with 2 and the number of selected fields; FillTable depends on
                        // this, needing at least two rows and one selected field per header cell.
                        editor.CreateTable(2, selectedFields.Count, tableAttributes, null, null, true);

                        var table = (IHTMLTable)editor.GetElementById(bookmark);
                        if (table != null)
                        {
                            FillTable(table, selectedFields);
                        }
                    }
                }
           
            }
            catch { }
        }

        /// <summary>
        /// Writes each selected column's caption and bookmark id into the header row, cell by cell
        /// in list order, and leaves the second row empty. Errors are shown in a message box, and
        /// the table is refreshed afterwards either way.
        /// </summary>
        private void FillTable(IHTMLTable table, List<SourceControl> selectedColumns)
        {
            try
            {
                if (table.rows.length< 2)
                {
                    MessageBox.Show("Incorrect table!");
                    return;
                }

                HTMLTableRow row = table.rows.item(0);
                int i = 0;

                foreach (HTMLTableCell cell in row.cells)
                {
                    DispHTMLTableCell c = (DispHTMLTableCell)cell;
                    c.innerText = selectedColumns[i].Caption;
                    c.setAttribute("id", selectedColumns[i].Bookmark, 1);
                    i++;
                }
            } catch (Exception ex)
            {
                MessageBox.Show(ex.ToString());
            }
             table.refresh();
        }

        /// <summary>
        /// Lists every column in a DialogFields dialog and returns the user's choice; cancelling
        /// returns an empty list. The dialog is disposed when the method returns.
        /// </summary>
        private List<SourceControl> PickSelectedFields(List<SourceControl> allFields)
        {
            List<SourceControl> selectedFields = new List<SourceControl>();

            using (var df = new DialogFields())
            {
                foreach (SourceControl fld in allFields)
                {
                    df.AddItem(fld);
                }

                if (df.ShowDialog() != DialogResult.OK)
                {
                    return selectedFields;
                }

                selectedFields = df.GetSelectedFields();
                if (Program.IsTraceMode())
                {
                    Program.WriteTraceText(Program.TraceTdaLogFile, "PickSelectedFields selectedFields: " + selectedFields.Count.ToString(), false);
                }
            }

            return selectedFields;
        }

        /// <summary>
        /// Keys are lowercased so that lookups with a lowercased tag match; values are file names
        /// resolved against AppSettings.AppPath, and the "picture" entry also serves attachments.
        /// </summary>
        internal static Dictionary<string, string> DummyFiles =
        new Dictionary<string, string>()
        {
                    {"PictureUrl".ToLower(), "dummy-image.png"},
                    {"PictureLocal".ToLower(), "dummy-image.png"},
                    {"Picture".ToLower(), "dummy-image.png"},
                    {"HTMLFile".ToLower(), "dummy-text.png"},
                    {"File".ToLower(), "dummy-text.png"},
                    {"OleObject".ToLower(), "dummy-oleobject.png"},
        };

    }
}
