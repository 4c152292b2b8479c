/*
 * Runs the main editor window. The constructor reads a semicolon-separated first argument and
 * picks one of two modes: a plain single-file edit, or a template session whose XML arrives
 * through a named memory-mapped file. It then rescales the toolbar table for the screen's scaling
 * factor. Toolbar items carry their command name in Tag. These commands go to the WYSIWYG
 * HtmlEditor, or, while the HTML source view is shown, to the FastColoredTextBox through
 * ProcessCommand. Switching views, saving and closing copy the source text back into the editor
 * first, and in a template session the Output object is written when the form closes.
 */
using FastColoredTextBoxNS;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.IO.MemoryMappedFiles;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;
using System.Xml.Linq;
using mshtml;

namespace OutlookTemplateDesigner
{
  public partial class MainForm : Form
  {
    /// <summary>
    /// GDI call that returns one capability value for a device context; GetScalingFactor reads
    /// three of them with the DeviceCap indices.
    /// </summary>
    [DllImport("gdi32.dll")]
    private static extern int GetDeviceCaps(
        IntPtr hdc, // handle to DC
        int nIndex // index of capability
    );

    /// <summary>
    /// Positions of the fields in the semicolon-separated first argument, read as
    /// argList[(int)Argument.X]; a template session needs all eight fields, because a shorter list
    /// makes the indexing throw into the general handler.
    /// </summary>
    enum Argument
    {
      ExistingTemplate,
      DefaultTemplate,
      TemporaryFile,
      BasedOnFile,
      MemoryFileName,
      MemoryFileNameSize,
      Hide,
      Caller
    }

    /// <summary>
    /// Index values of Win32 GetDeviceCaps capabilities used by GetScalingFactor.
    /// </summary>
    public enum DeviceCap
    {
      /// <summary>
      /// Logical height of the screen in pixels.
      /// </summary>
      VERTRES = 10,
      /// <summary>
      /// Physical height of the desktop in pixels.
      /// </summary>
      DESKTOPVERTRES = 117,
      /// <summary>
      /// Pixels per logical inch along the screen height.
      /// </summary>
      LOGPIXELSY = 90
    }

    readonly OfficeColorPicker _foreColorPicker = new OfficeColorPicker();
    readonly OfficeColorPicker _backColorPicker = new OfficeColorPicker();
    /// <summary>
    /// Trimmed XML read from the memory-mapped file; it is traced and handed to the object tree.
    /// </summary>
    string _xml;
    /// <summary>
    /// Base window caption; FileNameChanged appends the file name to it.
    /// </summary>
    private string _title;
    /// <summary>
    /// Set while code changes the font selectors, so their SelectedIndexChanged handlers return
    /// without sending the value back to HtmlEditor.
    /// </summary>
    private bool _updatingFont;
    /// <summary>
    /// Handle of the window that had focus when the editor got focus or the form was first shown.
    /// </summary>
    internal IntPtr WbHwnd;
    /// <summary>
    /// Created only in a template session; FormClosed writes it, and null means plain file editing.
    /// </summary>
    internal Output Output;
    /// <summary>
    /// Set by a non-empty Hide field; the form then closes during Load and the output is filled
    /// from the loaded document.
    /// </summary>
    internal bool Hidden;
    /// <summary>
    /// True when the current file lies directly in the temp folder; FormClosed deletes that file.
    /// </summary>
    internal bool IsTempFile;
    /// <summary>
    /// Starts as the user's documents folder and is replaced by the preferences Document Path only
    /// when that folder exists and the program got arguments.
    /// </summary>
    internal string DocumentFolder = Environment.GetFolderPath(Environment.SpecialFolder.Personal);

    /// <summary>
    /// Maps a signature name, the file name without extension, to that file's HTML text;
    /// GetEmailSignatures fills it.
    /// </summary>
    Dictionary<string, string> _emailSignatures = new Dictionary<string, string>();

    public MainForm(string[] args)
    {
      InitializeComponent();

      // The toolbar is rescaled only when the factor differs from 1: the even columns holding
      // groups are divided by per-group factors, while the 2-pixel divider columns keep their
      // width.
      float s = GetScalingFactor();
      if (s != 1)
      {
        var widths = new List<float>() { 1.16f, 1.36f, 1.4f, 1.44f, 1.14f, 1.04f, 1.34f, 1.14f, 1.36f };
        var heights = 1.2f;
        // An exact 1.25 gets its own width set and a height factor of 1.02; any other factor
        // except 1 keeps the first set.
        if (s == 1.25)
        {
          widths = new List<float>() { 1.11f, 1.26f, 1.3f, 1.3f, 1.14f, 1.07f, 1.24f, 1.12f, 1.24f };
          heights = 1.02f;
        }

        // Integer math on the height: with 1.2 the designer height 106 becomes 10600 / 120 = 88,
        // and the row percentages 84 and 16 become 70 and about 13.3.
        tableLayoutPanel.Height = (int) (tableLayoutPanel.Height*100/(int)(heights * 100F));
        tableLayoutPanel.RowStyles[0].Height = tableLayoutPanel.RowStyles[0].Height / heights;
        tableLayoutPanel.RowStyles[1].Height = tableLayoutPanel.RowStyles[1].Height / heights;
        tableLayoutPanel.ColumnStyles[0].Width = tableLayoutPanel.ColumnStyles[0].Width / widths[0];
        tableLayoutPanel.ColumnStyles[2].Width = tableLayoutPanel.ColumnStyles[2].Width / widths[1];
        tableLayoutPanel.ColumnStyles[4].Width = tableLayoutPanel.ColumnStyles[4].Width / widths[2];
        tableLayoutPanel.ColumnStyles[6].Width = tableLayoutPanel.ColumnStyles[6].Width / widths[3];
        tableLayoutPanel.ColumnStyles[8].Width = tableLayoutPanel.ColumnStyles[8].Width / widths[4];
        tableLayoutPanel.ColumnStyles[10].Width = tableLayoutPanel.ColumnStyles[10].Width / widths[5];
        tableLayoutPanel.ColumnStyles[12].Width = tableLayoutPanel.ColumnStyles[12].Width / widths[6];
        tableLayoutPanel.ColumnStyles[14].Width = tableLayoutPanel.ColumnStyles[14].Width / widths[7];
        tableLayoutPanel.ColumnStyles[16].Width = tableLayoutPanel.ColumnStyles[16].Width / widths[8];
      }

      // Places the split container two pixels below the table and grows it by the amount its top
      // moved, so its bottom stays put; with the designer sizes at factor 1, top 102 becomes 108
      // and height 389 becomes 383.
      int diff = splitContainer.Top;
      splitContainer.Top = tableLayoutPanel.Height + 2;
      splitContainer.Height = splitContainer.Height + (diff - splitContainer.Top);

      // These drop-down buttons show their text under the image, so each label gets a second line
      // holding one extra character.
      toolStripDropDownButtonTable.Text = "Table\r\n" + char.ConvertFromUtf32(9013);
      toolStripDropDownButtonSignature.Text = "Signature\r\n" + char.ConvertFromUtf32(9013);
      toolStripDropDownButtonStyle.Text = "Style\r\n" + char.ConvertFromUtf32(9013);

      // Each strip gets its own CustomToolStripRenderer instance.
      toolStripQuick.Renderer = new CustomToolStripRenderer();
      toolStripClipboard1.Renderer = new CustomToolStripRenderer();
      toolStripClipboard2.Renderer = new CustomToolStripRenderer();
      toolStripFont1.Renderer = new CustomToolStripRenderer();
      toolStripFont2.Renderer = new CustomToolStripRenderer();
      toolStripParagraph1.Renderer = new CustomToolStripRenderer();
      toolStripParagraph2.Renderer = new CustomToolStripRenderer();
      toolStripInsertTable.Renderer = new CustomToolStripRenderer();
      toolStripInsert.Renderer = new CustomToolStripRenderer();
      toolStripInsertSignature.Renderer = new CustomToolStripRenderer();
      toolStripLinks.Renderer = new CustomToolStripRenderer();
      toolStripStyle.Renderer = new CustomToolStripRenderer();
      toolStripEditing.Renderer = new CustomToolStripRenderer();
      toolStripView.Renderer = new CustomToolStripRenderer();

      HtmlEditor.MainForm = this;
      // Holds the designer caption until a template session replaces it below.
      _title = Text;

      var argList = new List<string>();
      if (Program.IsTraceMode())
      {
        Program.WriteTraceText(Program.TraceTdaLogFile, "MainForm: " + string.Join(";", args), false);
      }

      try
      {
        // The same handler is also hooked to Shown, so WbHwnd is recorded on first display and
        // again on each later editor focus.
        HtmlEditor.GotFocus += HtmlEditor_GotFocus;

        HtmlEditor.FileNameChangedEvent += FileNameChanged;
        // With no arguments the editor starts blank, the tree panel is collapsed, and no Output
        // exists.
        if (args.Length == 0)
        {
          HideTreeView();
          HtmlEditor.SetSourceHTMLDocument(string.Empty);
        }
        else
        {
          // A missing Document Path element makes the chained lookup throw inside the inner try;
          // the exception is swallowed and the default folder stays.
          string preferenceFilepath = Path.Combine(Program.DataFolder, "preferences.xml");
          if (File.Exists(preferenceFilepath))
          {
            var config = XDocument.Load(preferenceFilepath).Root;
            string documentFolder = null;
            try
            {
              documentFolder = config.Descendants("textbox").FirstOrDefault(el => el.Attribute("name")?.Value == "Document Path")
                .Attribute("value").Value;
            }
            catch
            {
            }

            if (!string.IsNullOrEmpty(documentFolder) && Directory.Exists(documentFolder))
            {
              DocumentFolder = documentFolder;
            }
          }


          // Only args[0] is read; a single field is an HTML file to edit, while more fields start
          // a template session.
          argList = args[0].Split(';').ToList();
          if (argList.Count == 1)
          {
            HideTreeView();

            LoadFile(argList[0]);
          }
          else
          {
            _title = "Outlook Email HTML Body Template Designer";
            int iCaller;
            // An empty or non-numeric Caller field leaves Program.Caller unchanged.
            if (!string.IsNullOrEmpty(argList[(int)Argument.Caller]) && int.TryParse(argList[(int)Argument.Caller], out iCaller))
            {
              Program.Caller = (Program.CallerId)iCaller;
            }
            // For any caller other than the mail item, the signature strip is hidden and column 8
            // shrinks by its width, so the groups to its right move left.
            if (Program.Caller != Program.CallerId.MailItem)
            {
              _title = "HTML Template Designer";
              toolStripInsertSignature.Visible = false;
              tableLayoutPanel.ColumnStyles[8].Width = tableLayoutPanel.ColumnStyles[8].Width - toolStripInsertSignature.Width;
            }

            Output = new Output();
            // Set first, so that closing after a missing template or mapping still writes it.
            Output.FileName = argList[(int)Argument.TemporaryFile];
            // A missing mapping name throws FileNotFoundException here. The handler below shows
            // its message, and everything after this call is skipped, including the font selector
            // wiring.
            LoadXML(argList[(int)Argument.MemoryFileName], long.Parse(argList[(int)Argument.MemoryFileNameSize]));
            // An existing template takes priority over a based-on file, and only the second path
            // assigns the default template name afterwards.
            if (!string.IsNullOrEmpty(argList[(int)Argument.ExistingTemplate]))
            {
              LoadFile(argList[(int)Argument.ExistingTemplate]);
            }
            else
            {
              if (!string.IsNullOrEmpty(argList[(int)Argument.BasedOnFile]))
              {
                LoadFile(argList[(int)Argument.BasedOnFile]);
                // The based-on file supplies the content, but FileName is replaced just below by
                // the default template name, so the source file's name is not kept.
                HtmlEditor.IsBasedOn = true;
              }
              else
              {
                HtmlEditor.SetSourceHTMLDocument(string.Empty);
              }

              HtmlEditor.FileName = argList[(int)Argument.DefaultTemplate];

              if (Program.IsTraceMode())
              {
                Program.WriteTraceText(Program.TraceTdaLogFile, "MainForm argList: " + string.Join(";", argList), false);
              }
            }

            if (!string.IsNullOrEmpty(argList[(int)Argument.Hide]))
            {
              Hidden = true;
            }

            // The tree is linked to the editor only in a template session, and
            // Output.DocumentFileName is taken once the file name is final.
            ObjectTree.HtmlEditorControl = HtmlEditor;
            Output.DocumentFileName = HtmlEditor.FileName;
          }
        }

        // These handlers are attached only when every step above completes without an exception.
        controlFontInfo.FontNameSelector.SelectedIndexChanged += FontNameSelector_SelectedIndexChanged;
        controlFontInfo.FontSizeSelector.SelectedIndexChanged += FontSizeSelector_SelectedIndexChanged;
      }
      catch (FileNotFoundException ex)
      {
        MessageBox.Show(this, ex.Message, ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
      }
      catch (Exception ex)
      {
        // Any other failure is traced with both argument forms, shown in full and rethrown, so the
        // form is not created.
        if (Program.IsTraceMode())
        {
          Program.WriteTraceText(Program.TraceTdaLogFile, "MainForm: " + string.Join(";", argList) + Environment.NewLine +  string.Join(";", args), false);
        }

        MessageBox.Show(ex.ToString());

        throw ex;
      }
    }

    /// <summary>
    /// Drag source for object-tree nodes in HTML source view. Only a single-column,
    /// non-multi-select SourceControl with no Tag that is not a check box produces text: its
    /// bookmark in brackets, so bookmark Name drags as [Name]. Other SourceControl nodes show a
    /// warning, and nodes with any other Tag type are ignored.
    /// </summary>
    void TreeItemDrag(object sender, ItemDragEventArgs e)
    {
      if (e.Item != null)
      {
        TreeNode node = (TreeNode)e.Item;
        if (node.Tag != null && node.Tag.GetType() == typeof(SourceControl))
        {
          string cmdInsert = null;
          SourceControl sourceControl = node.Tag as SourceControl;
          if (sourceControl.Columns.Count <= 1 && !sourceControl.IsMultiSelectListBox)
          {
            if (sourceControl.Tag == null
              && sourceControl.ControlType.ToLower() != NamedItems.XMLControlTypes.CheckBox.ToString().ToLower())
            {
              cmdInsert = string.Format("[{0}]", sourceControl.Bookmark);
            }
          }

          if (!string.IsNullOrEmpty(cmdInsert))
          {
            textBoxHTML.DoDragDrop(cmdInsert, DragDropEffects.All);
          }
          else
          {
            MessageBox.Show(this, "This node can not be inserted in HTML mode", ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning);
          }
        }
      }
    }

    /// <summary>
    /// These internal setters only mirror editor state on the toolbar, as Enabled for undo and redo
    /// and as Checked for character formats; they raise no Click.
    /// </summary>
    internal void UndoEnabled(bool value)
    {
      toolStripButtonUndo.Enabled = value;
    }

    internal void RedoEnabled(bool value)
    {
      toolStripButtonRedo.Enabled = value;
    }

    internal void FontBold(bool value)
    {
      toolStripButtonFontBold.Checked = value;
    }

    internal void FontItalic(bool value)
    {
      toolStripButtonFontItalic.Checked = value;
    }

    internal void FontUnderline(bool value)
    {
      toolStripButtonFontUnderline.Checked = value;
    }

    internal void FontStrikeThrough(bool value)
    {
      toolStripButtonFontStrikeThrough.Checked = value;
    }

    internal void FontSubscript(bool value)
    {
      toolStripButtonFontSubscript.Checked = value;
    }

    internal void FontSuperscript(bool value)
    {
      toolStripButtonFontSuperscript.Checked = value;
    }

    private void SelectTable(object sender, System.EventArgs e)
    {
      HtmlEditor.SelectTable();
    }

    /// <summary>
    /// Hooked to both the color change and the button click, so clicking the button alone reapplies
    /// the current color.
    /// </summary>
    private void SelectedForeColorChanged(object sender, System.EventArgs e)
    {
      HtmlEditor.SetForeColor(toolStripColorPickerForeColor.Color);
    }

    private void SelectedBackColorChanged(object sender, System.EventArgs e)
    {
      HtmlEditor.SetBackColor(toolStripColorPickerBackColor.Color);
    }

    /// <summary>
    /// Moves the size selector without sending the size back to the editor, by raising
    /// _updatingFont around the assignment.
    /// </summary>
    internal void UpdateComboFontSize(int index)
    {
      _updatingFont = true;
      controlFontInfo.FontSizeSelector.SelectedIndex = index;
      _updatingFont = false;
    }

    /// <summary>
    /// A user pick sends the selector index, not a point size, to HtmlEditor.SetFontSize.
    /// </summary>
    private void FontSizeSelector_SelectedIndexChanged(object sender, System.EventArgs e)
    {
      if (_updatingFont) return;
      HtmlEditor.SetFontSize(controlFontInfo.FontSizeSelector.SelectedIndex);
    }

    /// <summary>
    /// A name that cannot build a FontFamily, or a null selection, reverts the selector text to the
    /// editor's current family name; that reset is guarded so it does not re-enter this handler.
    /// </summary>
    private void FontNameSelector_SelectedIndexChanged(object sender, System.EventArgs e)
    {
      if (_updatingFont) return;

      FontFamily fontWeTriedToSet;

      try
      {
        fontWeTriedToSet = new FontFamily(controlFontInfo.FontNameSelector.SelectedItem.ToString());
      }
      catch (Exception)
      {
        _updatingFont = true;
        controlFontInfo.FontNameSelector.Text = HtmlEditor.FontName.GetName(0);
        _updatingFont = false;
        return;
      }

      HtmlEditor.FontName = fontWeTriedToSet;
      // Focus returns to the editor, so typing continues there after a font is picked.
      HtmlEditor.Focus();
    }

    #region Methods

    /// <summary>
    /// Shows a font name in the selector without applying it to the editor.
    /// </summary>
    public void SetFontName(string fontName)
    {
      _updatingFont = true;
      controlFontInfo.FontName = fontName;
      _updatingFont = false;
    }

    /// <summary>
    /// GetTempPath ends with a separator and GetDirectoryName does not, so the separator is trimmed
    /// before a case-insensitive compare. IsTempFile decides whether the file is deleted on close.
    /// </summary>
    private void FileNameChanged(object sender, EventArgs e)
    {
      // An empty name shows only the base title and leaves IsTempFile as it was.
      if (string.IsNullOrEmpty(HtmlEditor.FileName))
      {
        Text = _title;
      }
      else if (Path.GetDirectoryName(HtmlEditor.FileName).ToLower() == Path.GetTempPath().TrimEnd(Path.DirectorySeparatorChar).ToLower())
      {
        Text = _title + " - " + Path.GetFileNameWithoutExtension(HtmlEditor.FileName);
        IsTempFile = true;
      }
      else
      {
        Text = _title + " - " + HtmlEditor.FileName;
        IsTempFile = false;
      }
    }

    private void LoadFile(string filename)
    {
      if (File.Exists(filename))
      {
        HtmlEditor.FileName = filename;
        // The whole file is read with Encoding.Default before being handed to the editor.
        using (var f = new StreamReader(filename, System.Text.Encoding.Default))
        {
          var s = f.ReadToEnd();
          HtmlEditor.SetSourceHTMLDocument(s);
          HtmlEditor.SetSavedDocument();
          f.Close();
        }
      }
      else
      {
        // Reported, and the editor starts empty under that name, so the rest of the start runs
        // and a save writes the file.
        MessageBox.Show(this, string.Format("File '{0}' not found!", filename), ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
        HtmlEditor.FileName = filename;
        HtmlEditor.SetSourceHTMLDocument(string.Empty);
      }
    }

    private void HtmlEditor_GotFocus(object sender, System.EventArgs e)
    {
      // Win32.GetFocus returns the handle of whichever window holds focus when the event fires.
      WbHwnd = Win32.GetFocus();
      if (Program.IsTraceMode())
        Program.WriteTraceText(Program.TraceTdaLogFile, "HtmlEditor_GotFocus: " + WbHwnd.ToString(), false);
    }

    /// <summary>
    /// Reads exactly size bytes from the start of the host's mapping, so size must not exceed it.
    /// OpenExisting throws FileNotFoundException when no mapping has that name; the constructor
    /// reports it.
    /// </summary>
    private void LoadXML(string memoryFileName, long size)
    {
      using (var memoryMappedFile = MemoryMappedFile.OpenExisting(memoryFileName))
      {
        using (var viewStream = memoryMappedFile.CreateViewStream(0, size))
        {
          using (var reader = new StreamReader(viewStream))
          {
            // The view stream is decoded by StreamReader's default encoding detection and trimmed
            // of surrounding whitespace.
            _xml = reader.ReadToEnd().Trim();
          }
        }
        memoryMappedFile.Dispose();
      }

      if (Program.IsTraceMode())
        Program.WriteTraceText(Program.TraceTdaLogFile, "LoadXML: " + _xml.ToString(), false);

      // The object tree is built from this XML.
      ObjectTree.LoadXML(_xml);
    }

    private void HideTreeView()
    {
      // Collapsing Panel2 lets the editor panel take the full width of the split container.
      splitContainer.Panel2.Hide();
      splitContainer.Panel2Collapsed = true;
    }

    #endregion Methods

    #region Events

    private void MainForm_FormClosing(object sender, FormClosingEventArgs e)
    {
      // In source view the editor still holds the text from the last switch, so the box is copied
      // back before the saved check; a false TestSaved cancels the close.
      if (textBoxHTML.Visible)
      {
        HtmlEditor.SetSourceHTMLDocument(textBoxHTML.Text);
      }
      e.Cancel = !HtmlEditor.TestSaved();
    }

    private void ToolstripMenuItem_Click(object sender, EventArgs e)
    {
      try
      {
        // Menu items carry their command in Tag, such as CreateLink or InsertTable; any exception
        // on the way to the editor is discarded.
        var command = (sender as ToolStripMenuItem).Tag as string;
        HtmlEditor.ProcessCommand(command);
      }
      catch { }
    }

    private void ToolbarButton_Click(object sender, EventArgs e)
    {
      try
      {
        var command = (sender as ToolStripButton).Tag as string;
        // Routes by view: source view uses the local ProcessCommand, otherwise
        // HtmlEditor.ProcessCommand; exceptions, including a sender that is not a ToolStripButton,
        // are discarded.
        if (textBoxHTML.Visible)
        {
          ProcessCommand(command);
        }
        else
        {
          HtmlEditor.ProcessCommand(command);
        }
      }
      catch { }
    }

    private void ProcessCommand(string command)
    {
      // Source-view commands are matched in lower case, and anything else, such as Paste or Bold,
      // does nothing here. Find, replace and select all are sent as Ctrl shortcuts to the control
      // with focus. Save copies the text into the editor before the editor's own save runs.
      switch (command.ToLower())
      {
        case "undo": textBoxHTML.Undo(); break;
        case "redo": textBoxHTML.Redo(); break;
        case "save":
          HtmlEditor.SetSourceHTMLDocument(textBoxHTML.Text);
          HtmlEditor.ProcessCommand(command);
          break;
        case "find": SendKeys.SendWait("^f"); break;
        case "replace": SendKeys.SendWait("^h"); break;
        case "selectall": SendKeys.SendWait("^a"); break;
      }
    }

    #endregion Events

    private void MainForm_Load(object sender, EventArgs e)
    {
      // Replaces the table drop-down with a size selector, then appends an Insert Table item that
      // goes through ToolstripMenuItem_Click.
      ToolStripTableSizeSelector ce = new ToolStripTableSizeSelector();
      ce.Opening += TableDropDown_Opening;
      ce.Selector.TableSizeSelected += Selector_TableSizeSelected;
      toolStripDropDownButtonTable.DropDown = ce;
      ToolStripMenuItem newItem = new ToolStripMenuItem
      {
        Image = Properties.Resources.table_16,
        Name = "tsmiInsertTable",
        Size = new System.Drawing.Size(152, 22),
        Text = "Insert Table",
        Tag = "InsertTable"
      };
      newItem.Click += ToolstripMenuItem_Click;
      toolStripDropDownButtonTable.DropDownItems.Add(newItem);

      // Adds one menu item per signature, named InsertSign1, InsertSign2 and so on, with the HTML
      // in Tag; with no signatures the button is disabled and no click handler is attached.
      GetEmailSignatures();
      if (_emailSignatures.Count > 0)
      {
        int i = 0;
        foreach (var signature in _emailSignatures.Keys)
        {
          i++;
          newItem = new ToolStripMenuItem
          {
            Name = "InsertSign" + i.ToString(),
            Size = new System.Drawing.Size(152, 22),
            Text = signature,
            Tag = _emailSignatures[signature]
          };
          toolStripDropDownButtonSignature.DropDownItems.Add(newItem);
        }

        toolStripDropDownButtonSignature.DropDownItemClicked += ToolStripDropDownButtonSignature_DropDownItemClicked;
      }
      else
      {
        toolStripDropDownButtonSignature.Enabled = false;
      }

      if (Program.IsTraceMode())
        Program.WriteTraceText(Program.TraceTdaLogFile, "Form load: " + Hidden.ToString(), false);

      // A hidden session closes at once, so FormClosing and FormClosed run and the output is
      // filled from the loaded document.
      if (Hidden)
      {
        Close();
      }
    }

    private void ToolStripDropDownButtonSignature_DropDownItemClicked(object sender, ToolStripItemClickedEventArgs e)
    {
      // The Tag holds the signature file's full HTML, which is pasted over the current selection.
      string sign = (string)e.ClickedItem.Tag;

      HtmlEditor.PasteIntoSelection(sign);
    }

    private void GetEmailSignatures()
    {
      // Looks only at the top level of the roaming AppData Microsoft\Signatures folder; the
      // EndsWith test accepts .htm in any case but not .html, so Work.htm becomes the key Work.
      string signaturesPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), @"Microsoft\Signatures");
      if (Directory.Exists(signaturesPath))
      {
        var dir = new DirectoryInfo(signaturesPath);

        foreach (var file in dir.GetFiles("*.*", SearchOption.TopDirectoryOnly).Where(f => f.Name.EndsWith(".htm", StringComparison.OrdinalIgnoreCase)))
        {
          _emailSignatures.Add(Path.GetFileNameWithoutExtension(file.Name), File.ReadAllText(file.FullName));
        }
      }
    }

    private void Selector_TableSizeSelected(object sender, TableSizeEventArgs e)
    {
      // Passes the size picked in the grid straight to the editor.
      HtmlEditor.Selector_TableSizeSelected(sender, e);
    }

    private void TableDropDown_Opening(object sender, CancelEventArgs e)
    {
      var dropDown = toolStripDropDownButtonTable.DropDown as ToolStripTableSizeSelector;
      if (dropDown != null)
      {
        // Each opening clears the previous pick to 0 by 0 and shows a 10 by 10 grid.
        dropDown.Selector.SelectedSize = new Size(0, 0);
        dropDown.Selector.VisibleRange = new Size(10, 10);
      }
    }

    private void InsertTable(object sender, EventArgs e)
    {
      ToolbarButton_Click(sender, null);
    }

    private void MainForm_FormClosed(object sender, FormClosedEventArgs e)
    {
      if (Program.IsTraceMode() && Output != null)
        Program.WriteTraceText(Program.TraceTdaLogFile, "Form closed: " + Output.FileName, false);

      // A hidden session first fills the output from the editor's document, then any Output is
      // written, and last a temp file is deleted.
      if (Hidden && Output != null)
      {
        Output.FillOutput(HtmlEditor.document);
      }

      if (Output != null)
      {
        Output.WriteOutput();
      }

      if (IsTempFile)
        File.Delete(HtmlEditor.FileName);
    }

    /// <summary>
    /// Returns physical over logical screen height when they differ, else the vertical DPI over 96.
    /// For example, a physical height of 1080 seen as 864 logical gives 1.25, and with equal
    /// heights 120 DPI also gives 1.25.
    /// </summary>
    internal static float GetScalingFactor()
    {
      var g = Graphics.FromHwnd(IntPtr.Zero);
      // Without gdi32 the factor is the screen's DPI over 96, as LOGPIXELSY gives it below.
      if (!Win32.IsWindows) using (g) return g.DpiY / 96.0F;
      IntPtr desktop = g.GetHdc();

      int LogicalScreenHeight = GetDeviceCaps(desktop, Convert.ToInt32(DeviceCap.VERTRES));
      int PhysicalScreenHeight = GetDeviceCaps(desktop, Convert.ToInt32(DeviceCap.DESKTOPVERTRES));
      int LogicalScreenHeight1 = GetDeviceCaps(desktop, Convert.ToInt32(DeviceCap.LOGPIXELSY));
      // The device context is released before the Graphics object is disposed.
      g.ReleaseHdc(desktop);
      g.Dispose();

      float screenScalingFactor = (float)PhysicalScreenHeight / (float)LogicalScreenHeight;

      float dpiFactor = (float)LogicalScreenHeight1 / 96.0F;

      if (screenScalingFactor != 1)
      {
        return screenScalingFactor;
      }
      else
      {
        return dpiFactor;
      }
    }

    /// <summary>
    /// Before the style menu opens, each item is previewed in the selected font family and the
    /// editor's current font color, at 12, 24, 18, 14 and 12 points, with the headings bold.
    /// </summary>
    private void toolStripDropDownButtonStyle_DropDownOpening(object sender, EventArgs e)
    {
      // The fonts of the previous opening are released once the new ones are set.
      var previousFonts = _styleFontsSet ? new[] { toolStripMenuItemNormal.Font, toolStripMenuItemH1.Font, toolStripMenuItemH2.Font, toolStripMenuItemH3.Font, toolStripMenuItemH4.Font } : new Font[0];
      var foreColor = HtmlEditor.GetFontColor();
      var font = new Font(controlFontInfo.FontNameSelector.SelectedItem.ToString(), 12.0F);

      toolStripMenuItemNormal.Font = font;
      toolStripMenuItemNormal.ForeColor = foreColor;
      toolStripMenuItemH1.Font = new Font(font.Name, 24.0F, FontStyle.Bold);
      toolStripMenuItemH1.ForeColor = foreColor;
      toolStripMenuItemH2.Font = new Font(font.Name, 18.0F, FontStyle.Bold);
      toolStripMenuItemH2.ForeColor = foreColor;
      toolStripMenuItemH3.Font = new Font(font.Name, 14.0F, FontStyle.Bold);
      toolStripMenuItemH3.ForeColor = foreColor;
      toolStripMenuItemH4.Font = new Font(font.Name, 12.0F, FontStyle.Bold);
      toolStripMenuItemH4.ForeColor = foreColor;
      // On the first opening the list is empty, so the designer-created fonts are left on the
      // items and not disposed.
      foreach (var previousFont in previousFonts) previousFont.Dispose();
      _styleFontsSet = true;
    }

    /// <summary>
    /// False until the first style opening, so only fonts created by that handler are ever
    /// disposed.
    /// </summary>
    private bool _styleFontsSet;

    private void Heading_Click(object sender, EventArgs e)
    {
      try
      {
        // Tag holds the block tag, P or H1 to H4; failures are discarded.
        HtmlEditor.Heading((sender as ToolStripMenuItem).Tag.ToString());
      }
      catch (Exception) { }
    }

    private void ViewModeChanged(object sender, EventArgs e)
    {
      // Toggles between the WYSIWYG editor and the source box. The font, paragraph, insert, link
      // and style panels are enabled only while the editor is visible, while the clipboard, quick,
      // editing and view strips stay active.
      HtmlEditor.Visible = !HtmlEditor.Visible;
      textBoxHTML.Visible = !textBoxHTML.Visible;
      toolStripButtonViewHTML.Checked = textBoxHTML.Visible;

      flowLayoutPanelFont0.Enabled = HtmlEditor.Visible;
      flowLayoutPanelParagraph0.Enabled = HtmlEditor.Visible;
      flowLayoutPanelInsert1.Enabled = HtmlEditor.Visible;
      flowLayoutPanelInsert2.Enabled = HtmlEditor.Visible;
      flowLayoutPanelStyles.Enabled = HtmlEditor.Visible;

      if (textBoxHTML.Visible)
      {
        // In a template session the tree's own events are turned off, and its drags produce
        // bracketed bookmark text for the source box instead.
        if (Output != null)
        {
          ObjectTree.UseEvents(false);
          ObjectTree.Tree.ItemDrag += TreeItemDrag;
        }

        // Copies the editor body into the source document, then serializes the whole document
        // element; about:blank# prefixes become a plain #, so in-page links show as #name.
        HtmlEditor.SourceHTMLDocument.body.innerHTML = HtmlEditor.BodyInnerHTML;
        textBoxHTML.Text = ((IHTMLDocument3)HtmlEditor.SourceHTMLDocument).documentElement.outerHTML.Replace("about:blank#", "#");
        textBoxHTML.SelectionLength = 0;
        textBoxHTML.SelectionStart = 0;

        // After the change, so the buttons show the new undo state.
        textBoxHTML.TextChanged += TextBoxHTML_TextChanging;
        toolStripButtonUndo.Enabled = false;
        toolStripButtonRedo.Enabled = false;
        textBoxHTML.Focus();
      }
      else
      {
        if (Output != null)
        {
          ObjectTree.UseEvents(true);
          ObjectTree.Tree.ItemDrag -= TreeItemDrag;
        }

        // Leaving source view parses the text back into the editor and detaches the change
        // handler, so each entry attaches it only once.
        HtmlEditor.SetSourceHTMLDocument(textBoxHTML.Text);
        textBoxHTML.TextChanged -= TextBoxHTML_TextChanging;
      }
      // Both directions clear the box's undo history, so undo never reaches text from an earlier
      // source session.
      textBoxHTML.ClearUndo();
    }

    /// <summary>
    /// Mirrors the box's undo and redo state onto the quick toolbar after each change.
    /// </summary>
    private void TextBoxHTML_TextChanging(object sender, EventArgs e)
    {
      toolStripButtonUndo.Enabled = textBoxHTML.UndoEnabled;
      toolStripButtonRedo.Enabled = textBoxHTML.RedoEnabled;
    }

    /// <summary>
    /// Moves the size selector one entry up or down and stops at either end. The index change
    /// reaches HtmlEditor.SetFontSize through FontSizeSelector_SelectedIndexChanged, so index 3
    /// becomes 4 on Increase, and the last index stays where it is.
    /// </summary>
    private void FontSizeChange(object sender, EventArgs e)
    {
      if(sender.GetType() == typeof(ToolStripButton) && ((ToolStripButton)sender).Tag != null && ((ToolStripButton)sender).Tag.ToString() == "Increase")
      { 
        if(controlFontInfo.FontSizeSelector.SelectedIndex != controlFontInfo.FontSizeSelector.Items.Count - 1)
        {
          controlFontInfo.FontSizeSelector.SelectedIndex = controlFontInfo.FontSizeSelector.SelectedIndex + 1;
        }
      }
      if (sender.GetType() == typeof(ToolStripButton) && ((ToolStripButton)sender).Tag != null && ((ToolStripButton)sender).Tag.ToString() == "Decrease")
      {
        if(controlFontInfo.FontSizeSelector.SelectedIndex != 0)
        {
          controlFontInfo.FontSizeSelector.SelectedIndex = controlFontInfo.FontSizeSelector.SelectedIndex - 1;
        }
      } 
    }

    private void ToolStripSplitButtonHyperlink_DropDownOpening(object sender, EventArgs e)
    {
      // Rebuilds the To Bookmark submenu from the editor's bookmarks each time the Link menu
      // opens; with no bookmarks the submenu is disabled and its old items are left in place.
      var bookmarks = HtmlEditor.GetBookmarks();
      toolStripMenuItemToBookmark.Enabled = bookmarks.Count > 0;

      if (bookmarks.Count > 0)
      {
        toolStripMenuItemToBookmark.DropDownItems.Clear();
      }

      foreach(string bookmark in bookmarks)
      {
        ToolStripMenuItem newItem = new ToolStripMenuItem(bookmark);
        newItem.Click += LinkToBookmark_Click;
        toolStripMenuItemToBookmark.DropDownItems.Add(newItem);
      }
    }

    private void LinkToBookmark_Click(object sender, EventArgs e)
    {
      // The item text is the bookmark name passed to the editor.
      HtmlEditor.LinkToBookmark((sender as ToolStripMenuItem).Text);
    }
  }
}
