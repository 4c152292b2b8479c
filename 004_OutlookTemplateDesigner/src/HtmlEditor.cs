using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using mshtml;

namespace OutlookTemplateDesigner
{
  /// <summary>
  /// The editing control: an MSHTML document in design mode, shown in its web browser. The
  /// document keeps the body being edited; SourceHTMLDocument keeps the whole page (head and all)
  /// as it was loaded, and takes the edited body when the page is saved or shown as source.
  /// Commands work on the document's selection and report their state to the main form.
  /// </summary>
  public class HtmlEditor : UserControl
  {
    /// <summary>
    /// The editor of the main form, which a simulated click reaches when there is no Windows
    /// mouse to send it.
    /// </summary>
    internal static HtmlEditor Current;

    readonly Common.SubWebBrowser _browser = new Common.SubWebBrowser { Dock = DockStyle.Fill };
    MainForm _mainForm;
    string _fileName;
    string _savedHtml;

    public event EventHandler FileNameChangedEvent;

    public HtmlEditor()
    {
      Controls.Add(_browser);
      // On Windows the simulated click arrives in the browser's page.
      _browser.DocumentCompleted += (sender, e) => _browser.Document.MouseUp += (page, click) => DocumentClick();
      SetSourceHTMLDocument(string.Empty);
      _savedHtml = DocumentHtml();
    }

    internal MainForm MainForm
    {
      get { return _mainForm; }
      set
      {
        _mainForm = value;
        Current = this;
      }
    }

    internal string FileName
    {
      get { return _fileName; }
      set
      {
        _fileName = value;
        FileNameChangedEvent?.Invoke(this, EventArgs.Empty);
      }
    }

    /// <summary>
    /// The content came from a base file, so it is not saved anywhere yet.
    /// </summary>
    internal bool IsBasedOn { get; set; }

    internal HTMLDocument SourceHTMLDocument { get; private set; }

    internal HTMLDocument document { get; private set; }

    [DefaultValue(null)]
    public string BodyInnerHTML
    {
      get { return document.body.innerHTML; }
      set { if (value != null) document.body.innerHTML = value; }
    }

    [DefaultValue(null)]
    public string BodyInnerText
    {
      get { return document.body.innerText; }
      set { if (value != null) document.body.innerText = value; }
    }

    /// <summary>
    /// Enter starts a line break rather than a new paragraph.
    /// </summary>
    public bool EnterToBR { get; set; }

    public FontSize FontSize { get; set; }

    public bool ShowStatusBar { get; set; }

    public bool ShowToolBar { get; set; }

    public bool ShowWb
    {
      get { return _browser.Visible; }
      set { _browser.Visible = value; }
    }

    public bool WebBrowserShortcutsEnabled
    {
      get { return _browser.WebBrowserShortcutsEnabled; }
      set { _browser.WebBrowserShortcutsEnabled = value; }
    }

    /// <summary>
    /// Parses the page ("" for a blank one) and puts its body into the editor.
    /// </summary>
    internal void SetSourceHTMLDocument(string html)
    {
      SourceHTMLDocument = new HTMLDocument();
      SourceHTMLDocument.write(html);
      SourceHTMLDocument.close();
      document = new HTMLDocument();
      document.write(html);
      document.close();
      document.onselectionchange += ReportState;
      Changed();
    }

    /// <summary>
    /// The whole page with the edited body.
    /// </summary>
    string DocumentHtml()
    {
      SourceHTMLDocument.body.innerHTML = BodyInnerHTML;
      return ((IHTMLDocument3)SourceHTMLDocument).documentElement.outerHTML;
    }

    internal void SetSavedDocument()
    {
      _savedHtml = DocumentHtml();
    }

    /// <summary>
    /// Asks whether to save a changed page; false when the user cancels (closing stops then).
    /// </summary>
    internal bool TestSaved()
    {
      if (MainForm != null && MainForm.Hidden) return true;
      if (!IsBasedOn && DocumentHtml() == _savedHtml) return true;

      switch (MessageBox.Show(this, "Do you want to save the changes?", AppSettings.AppProduct, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question))
      {
        case DialogResult.Yes:
          return Save();
        case DialogResult.No:
          return true;
        default:
          return false;
      }
    }

    /// <summary>
    /// Writes the page to FileName (asked for when there is none) and reports its fields to the
    /// main form's output.
    /// </summary>
    bool Save()
    {
      if (string.IsNullOrEmpty(FileName))
      {
        using (var dialog = new SaveFileDialog { Filter = "HTML files (*.html;*.htm)|*.html;*.htm", InitialDirectory = MainForm?.DocumentFolder })
        {
          if (dialog.ShowDialog(this) != DialogResult.OK) return false;
          FileName = dialog.FileName;
        }
      }
      File.WriteAllText(FileName, DocumentHtml(), Encoding.UTF8);
      SetSavedDocument();
      IsBasedOn = false;
      MainForm?.Output?.FillOutput(document);
      return true;
    }

    /// <summary>
    /// The command tags of the form's buttons: MSHTML's own commands, and those that need the
    /// user's input first.
    /// </summary>
    internal void ProcessCommand(string command)
    {
      switch (command.ToLower())
      {
        case "save":
          Save();
          break;
        case "createlink":
          string url = Ask("Hyperlink", new[] { "URL" }, new[] { "http://" })?[0];
          if (!string.IsNullOrEmpty(url)) document.execCommand("CreateLink", false, url);
          break;
        case "createlinklocal":
          string file = AskFile("All files (*.*)|*.*");
          if (file != null) document.execCommand("CreateLink", false, new Uri(file).AbsoluteUri);
          break;
        case "createbookmark":
          string name = Ask("Bookmark", new[] { "Name" }, new[] { "" })?[0];
          if (!string.IsNullOrEmpty(name)) document.execCommand("CreateBookmark", false, name);
          break;
        case "insertimage":
          string image = AskFile("Images (*.png;*.jpg;*.jpeg;*.gif;*.bmp)|*.png;*.jpg;*.jpeg;*.gif;*.bmp");
          if (image != null) document.execCommand("InsertImage", false, image);
          break;
        case "inserttable":
          var size = Ask("Insert Table", new[] { "Rows", "Columns" }, new[] { "2", "2" });
          if (size != null && int.TryParse(size[0], out int rows) && int.TryParse(size[1], out int cols) && rows > 0 && cols > 0)
          {
            CreateTable(rows, cols, TableAttributes, null, null, true);
          }
          break;
        case "find":
        case "replace":
          using (var dialog = new FindReplaceForm(command.ToLower() == "replace", FindFirst, FindNext, FindReplaceOne, FindReplaceAll, FindReplaceReset))
          {
            dialog.ShowDialog(this);
          }
          break;
        default:
          document.execCommand(command, false, null);
          break;
      }
      Changed();
    }

    const string TableAttributes = "cellSpacing=1 cellPadding=1 width=75% border=1";

    IHTMLTxtRange Selection => (IHTMLTxtRange)document.selection.createRange();

    internal void PasteIntoSelection(string html)
    {
      var range = Selection;
      range.pasteHTML(html);
      range.select();
      Changed();
    }

    internal IHTMLElement GetTextRangeParentElement() => Selection.parentElement();

    internal IHTMLElement GetElementById(string id) => document.getElementById(id);

    /// <summary>
    /// Inserts a table at the selection; with fillCells each cell holds a space, so it can take
    /// the caret.
    /// </summary>
    internal void CreateTable(int rows, int cols, string tableAttributes, string rowAttributes, string cellAttributes, bool fillCells)
    {
      var html = new StringBuilder("<table " + tableAttributes + "><tbody>");
      for (int r = 0; r < rows; r++)
      {
        html.Append("<tr " + rowAttributes + ">");
        for (int c = 0; c < cols; c++) html.Append("<td " + cellAttributes + ">" + (fillCells ? "&nbsp;" : "") + "</td>");
        html.Append("</tr>");
      }
      PasteIntoSelection(html.Append("</tbody></table>").ToString());
    }

    internal void Selector_TableSizeSelected(object sender, TableSizeEventArgs e)
    {
      CreateTable(e.SelectedSize.Height, e.SelectedSize.Width, TableAttributes, null, null, true);
    }

    /// <summary>
    /// Selects the whole table the selection is in.
    /// </summary>
    internal void SelectTable()
    {
      var element = GetTextRangeParentElement();
      while (element != null && element.tagName != "TABLE") element = element.parentElement;
      if (element == null) return;
      var range = Selection;
      range.moveToElementText(element);
      range.select();
    }

    /// <summary>
    /// What a click in the document does after a field was dropped: the command first (a new
    /// list), then the dropped text at the caret.
    /// </summary>
    internal void DocumentClick()
    {
      if (Program.DroppedControl == null) return;
      if (Program.Command != null)
      {
        document.execCommand(Program.Command, false, null);
      }
      PasteIntoSelection(Program.DroppedControl);
      Program.DroppedControl = null;
      Program.Command = null;
    }

    internal void SetForeColor(Color color)
    {
      document.execCommand("ForeColor", false, ColorTranslator.ToHtml(color));
      Changed();
    }

    internal void SetBackColor(Color color)
    {
      document.execCommand("BackColor", false, ColorTranslator.ToHtml(color));
      Changed();
    }

    /// <summary>
    /// index is the position in the size list, for the HTML sizes 1 to 7.
    /// </summary>
    internal void SetFontSize(int index)
    {
      document.execCommand("FontSize", false, index + 1);
      Changed();
    }

    internal FontFamily FontName
    {
      get
      {
        try
        {
          return new FontFamily((string)document.queryCommandValue("FontName"));
        }
        catch (ArgumentException)
        {
          return FontFamily.GenericSerif;
        }
      }
      set
      {
        document.execCommand("FontName", false, value.GetName(0));
        Changed();
      }
    }

    internal Color GetFontColor() => ColorTranslator.FromWin32((int)document.queryCommandValue("ForeColor"));

    internal void Heading(string tag)
    {
      document.execCommand("FormatBlock", false, "<" + tag + ">");
      Changed();
    }

    /// <summary>
    /// The names of the anchors (a name=...) in the document.
    /// </summary>
    internal List<string> GetBookmarks()
    {
      return document.getElementsByTagName("a").Cast<IHTMLElement>()
        .Select(a => (string)a.getAttribute("name", 0)).Where(n => !string.IsNullOrEmpty(n)).ToList();
    }

    internal void LinkToBookmark(string name)
    {
      document.execCommand("CreateLink", false, "#" + name);
      Changed();
    }

    /// <summary>
    /// Shows the changed page and tells the main form the state of the selection.
    /// </summary>
    void Changed()
    {
      if (_browser.Visible) _browser.DocumentText = DocumentHtml();
      ReportState();
    }

    /// <summary>
    /// Tells the main form the state of the selection; runs on each selection change too.
    /// </summary>
    void ReportState()
    {
      if (MainForm == null) return;
      MainForm.UndoEnabled(document.queryCommandEnabled("Undo"));
      MainForm.RedoEnabled(document.queryCommandEnabled("Redo"));
      MainForm.FontBold(document.queryCommandState("Bold"));
      MainForm.FontItalic(document.queryCommandState("Italic"));
      MainForm.FontUnderline(document.queryCommandState("Underline"));
      MainForm.FontStrikeThrough(document.queryCommandState("StrikeThrough"));
      MainForm.FontSubscript(document.queryCommandState("Subscript"));
      MainForm.FontSuperscript(document.queryCommandState("Superscript"));
      MainForm.UpdateComboFontSize((int)document.queryCommandValue("FontSize") - 1);
      MainForm.SetFontName((string)document.queryCommandValue("FontName"));
    }

    #region Find and replace

    bool FindFirst(string findText, bool matchWhole, bool matchCase)
    {
      FindReplaceReset();
      return FindNext(findText, matchWhole, matchCase);
    }

    bool FindNext(string findText, bool matchWhole, bool matchCase)
    {
      var range = Selection;
      range.collapse(false);
      if (!range.findText(findText, int.MaxValue, (matchWhole ? 2 : 0) | (matchCase ? 4 : 0))) return false;
      range.select();
      return true;
    }

    /// <summary>
    /// Replaces the selection when it is the text searched for, then finds the next one.
    /// </summary>
    bool FindReplaceOne(string findText, string replaceText, bool matchWhole, bool matchCase)
    {
      var range = Selection;
      if (string.Equals(range.text, findText, matchCase ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase))
      {
        range.text = replaceText;
        range.select();
        Changed();
      }
      return FindNext(findText, matchWhole, matchCase);
    }

    int FindReplaceAll(string findText, string replaceText, bool matchWhole, bool matchCase)
    {
      int count = 0;
      FindReplaceReset();
      while (FindNext(findText, matchWhole, matchCase))
      {
        var range = Selection;
        range.text = replaceText;
        range.select();
        count++;
      }
      Changed();
      return count;
    }

    /// <summary>
    /// Puts the caret at the start of the document.
    /// </summary>
    void FindReplaceReset()
    {
      var range = Selection;
      range.moveToElementText(document.body);
      range.collapse(true);
      range.select();
    }

    #endregion

    #region Dialogs

    string AskFile(string filter)
    {
      using (var dialog = new OpenFileDialog { Filter = filter, InitialDirectory = MainForm?.DocumentFolder })
      {
        return dialog.ShowDialog(this) == DialogResult.OK ? dialog.FileName : null;
      }
    }

    /// <summary>
    /// A small dialog with one text box per label; null when cancelled.
    /// </summary>
    internal static string[] Ask(string title, string[] labels, string[] values)
    {
      using (var form = new Form { Text = title, FormBorderStyle = FormBorderStyle.FixedDialog, StartPosition = FormStartPosition.CenterParent, MinimizeBox = false, MaximizeBox = false, ClientSize = new Size(300, 36 + 28 * labels.Length) })
      {
        var boxes = new TextBox[labels.Length];
        for (int i = 0; i < labels.Length; i++)
        {
          form.Controls.Add(new Label { Text = labels[i], Location = new Point(8, 11 + 28 * i), AutoSize = true });
          form.Controls.Add(boxes[i] = new TextBox { Text = values[i], Location = new Point(90, 8 + 28 * i), Width = 200 });
        }
        var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(134, 8 + 28 * labels.Length) };
        var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(215, 8 + 28 * labels.Length) };
        form.Controls.AddRange(new Control[] { ok, cancel });
        form.AcceptButton = ok;
        form.CancelButton = cancel;
        return form.ShowDialog() == DialogResult.OK ? boxes.Select(b => b.Text).ToArray() : null;
      }
    }

    #endregion
  }
}
