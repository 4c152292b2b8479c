/*
 * Find or Replace dialog for the editor. Its buttons run the document's search through the
 * delegates passed in. _started records whether a search from the top of the document has found a
 * match.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace OutlookTemplateDesigner
{
  /// <summary>
  /// The editor's Find and Replace dialog; it works on the document through the find/replace
  /// delegates.
  /// </summary>
  class FindReplaceForm : Form
  {
    internal TextBox TextFind = new TextBox { Location = new Point(90, 8), Width = 200 };
    internal TextBox TextReplace = new TextBox { Location = new Point(90, 36), Width = 200 };
    internal CheckBox CheckWhole = new CheckBox { Text = "Match whole word", Location = new Point(8, 64), AutoSize = true };
    internal CheckBox CheckCase = new CheckBox { Text = "Match case", Location = new Point(150, 64), AutoSize = true };
    internal Button ButtonFindNext = new Button { Text = "Find Next", Location = new Point(8, 94), Width = 70 };
    internal Button ButtonReplace = new Button { Text = "Replace", Location = new Point(82, 94), Width = 70 };
    internal Button ButtonReplaceAll = new Button { Text = "Replace All", Location = new Point(156, 94), Width = 70 };
    internal Button ButtonClose = new Button { Text = "Close", DialogResult = DialogResult.Cancel, Location = new Point(230, 94), Width = 60 };
    internal Label LabelResult = new Label { Location = new Point(8, 124), AutoSize = true };
    /// <summary>
    /// True after a match; while it is set, Find Next and Replace go on from the current selection.
    /// </summary>
    bool _started;

    internal FindReplaceForm(bool replace, FindFirstDelegate findFirst, FindNextDelegate findNext, FindReplaceOneDelegate replaceOne, FindReplaceAllDelegate replaceAll, FindReplaceResetDelegate reset)
    {
      Text = replace ? "Replace" : "Find";
      FormBorderStyle = FormBorderStyle.FixedDialog;
      StartPosition = FormStartPosition.CenterParent;
      MinimizeBox = false;
      MaximizeBox = false;
      ClientSize = new Size(300, 146);
      Controls.Add(new Label { Text = "Find what", Location = new Point(8, 11), AutoSize = true });
      Controls.AddRange(new Control[] { TextFind, CheckWhole, CheckCase, ButtonFindNext, ButtonClose, LabelResult });
      // TextReplace and its two buttons are only added in Replace mode.
      if (replace)
      {
        Controls.Add(new Label { Text = "Replace with", Location = new Point(8, 39), AutoSize = true });
        Controls.AddRange(new Control[] { TextReplace, ButtonReplace, ButtonReplaceAll });
      }
      AcceptButton = ButtonFindNext;
      CancelButton = ButtonClose;

      // The first search starts at the top of the document, the next ones after the selection.
      ButtonFindNext.Click += (sender, e) =>
      {
        // Example: the first click runs findFirst from the top. A match sets _started, so later
        // clicks run findNext. A miss clears it, so the next click starts again from the top.
        bool found = _started ? findNext(TextFind.Text, CheckWhole.Checked, CheckCase.Checked) : findFirst(TextFind.Text, CheckWhole.Checked, CheckCase.Checked);
        _started = found;
        LabelResult.Text = found ? "" : "The text was not found.";
      };
      ButtonReplace.Click += (sender, e) =>
      {
        // A Replace before any match first puts the caret at the top of the document.
        if (!_started) reset();
        // _started follows whether replaceOne found a next match.
        _started = replaceOne(TextFind.Text, TextReplace.Text, CheckWhole.Checked, CheckCase.Checked);
        LabelResult.Text = _started ? "" : "The text was not found.";
      };
      ButtonReplaceAll.Click += (sender, e) =>
      {
        LabelResult.Text = replaceAll(TextFind.Text, TextReplace.Text, CheckWhole.Checked, CheckCase.Checked) + " replaced.";
        // After Replace All, the next search starts again from the top.
        _started = false;
      };
      // New search text always restarts the search from the top.
      TextFind.TextChanged += (sender, e) => _started = false;
    }
  }
}
