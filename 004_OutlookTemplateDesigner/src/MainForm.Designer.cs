namespace OutlookTemplateDesigner
{
  partial class MainForm
  {
    private System.ComponentModel.IContainer components = null;

    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    #region Windows Form Designer generated code

    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
      this.toolTip = new System.Windows.Forms.ToolTip(this.components);
      this.tableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
      this.divider0 = new System.Windows.Forms.Label();
      this.divider_s0 = new System.Windows.Forms.Label();
      this.divider1 = new System.Windows.Forms.Label();
      this.divider_s1 = new System.Windows.Forms.Label();
      this.divider2 = new System.Windows.Forms.Label();
      this.divider_s2 = new System.Windows.Forms.Label();
      this.divider3 = new System.Windows.Forms.Label();
      this.divider_s3 = new System.Windows.Forms.Label();
      this.divider4 = new System.Windows.Forms.Label();
      this.divider_s4 = new System.Windows.Forms.Label();
      this.divider5 = new System.Windows.Forms.Label();
      this.divider_s5 = new System.Windows.Forms.Label();
      this.divider6 = new System.Windows.Forms.Label();
      this.divider_s6 = new System.Windows.Forms.Label();
      this.divider7 = new System.Windows.Forms.Label();
      this.divider_s7 = new System.Windows.Forms.Label();
      this.divider8 = new System.Windows.Forms.Label();
      this.divider_s8 = new System.Windows.Forms.Label();
      this.labelView = new System.Windows.Forms.Label();
      this.labelEditing = new System.Windows.Forms.Label();
      this.labelStyles = new System.Windows.Forms.Label();
      this.labelInsert = new System.Windows.Forms.Label();
      this.labelLinks = new System.Windows.Forms.Label();
      this.labelParagraph = new System.Windows.Forms.Label();
      this.flowLayoutPanelClipboard = new System.Windows.Forms.FlowLayoutPanel();
      this.toolStripClipboard1 = new System.Windows.Forms.ToolStrip();
      this.toolStripButtonPaste = new System.Windows.Forms.ToolStripButton();
      this.toolStripClipboard2 = new System.Windows.Forms.ToolStrip();
      this.toolStripButtonCut = new System.Windows.Forms.ToolStripButton();
      this.toolStripButtonCopy = new System.Windows.Forms.ToolStripButton();
      this.labelFont = new System.Windows.Forms.Label();
      this.labelClipboard = new System.Windows.Forms.Label();
      this.flowLayoutPanelFont0 = new System.Windows.Forms.FlowLayoutPanel();
      this.flowLayoutPanelFont1 = new System.Windows.Forms.FlowLayoutPanel();
      this.controlFontInfo = new FontInfo();
      this.toolStripFont1 = new System.Windows.Forms.ToolStrip();
      this.toolStripButtonFontIncrease = new System.Windows.Forms.ToolStripButton();
      this.toolStripButtonFontDecrease = new System.Windows.Forms.ToolStripButton();
      this.flowLayoutPanelFont2 = new System.Windows.Forms.FlowLayoutPanel();
      this.toolStripFont2 = new System.Windows.Forms.ToolStrip();
      this.toolStripButtonFontBold = new System.Windows.Forms.ToolStripButton();
      this.toolStripButtonFontItalic = new System.Windows.Forms.ToolStripButton();
      this.toolStripButtonFontUnderline = new System.Windows.Forms.ToolStripButton();
      this.toolStripButtonFontStrikeThrough = new System.Windows.Forms.ToolStripButton();
      this.toolStripButtonFontSubscript = new System.Windows.Forms.ToolStripButton();
      this.toolStripButtonFontSuperscript = new System.Windows.Forms.ToolStripButton();
      this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
      this.toolStripColorPickerForeColor = new ToolStripColorPicker();
      this.toolStripColorPickerBackColor = new ToolStripColorPicker();
      this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
      this.toolStripButtonClear = new System.Windows.Forms.ToolStripButton();
      this.flowLayoutPanelParagraph0 = new System.Windows.Forms.FlowLayoutPanel();
      this.flowLayoutPanelParagraph1 = new System.Windows.Forms.FlowLayoutPanel();
      this.toolStripParagraph1 = new System.Windows.Forms.ToolStrip();
      this.toolStripButtonJustifyLeft = new System.Windows.Forms.ToolStripButton();
      this.toolStripButtonJustifyCenter = new System.Windows.Forms.ToolStripButton();
      this.toolStripButtonJustifyRight = new System.Windows.Forms.ToolStripButton();
      this.toolStripButtonJustifyFull = new System.Windows.Forms.ToolStripButton();
      this.flowLayoutPanelParagraph2 = new System.Windows.Forms.FlowLayoutPanel();
      this.toolStripParagraph2 = new System.Windows.Forms.ToolStrip();
      this.toolStripButtonOutdent = new System.Windows.Forms.ToolStripButton();
      this.toolStripButtonIndent = new System.Windows.Forms.ToolStripButton();
      this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
      this.toolStripButtonUnorderedList = new System.Windows.Forms.ToolStripButton();
      this.toolStripButtonOrderedList = new System.Windows.Forms.ToolStripButton();
      this.flowLayoutPanelInsert1 = new System.Windows.Forms.FlowLayoutPanel();
      this.toolStripInsertTable = new System.Windows.Forms.ToolStrip();
      this.toolStripDropDownButtonTable = new System.Windows.Forms.ToolStripDropDownButton();
      this.firstToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
      this.toolStripInsert = new System.Windows.Forms.ToolStrip();
      this.toolStripButtonInsertImage = new System.Windows.Forms.ToolStripButton();
      this.toolStripButtonInsertLine = new System.Windows.Forms.ToolStripButton();
      this.toolStripInsertSignature = new System.Windows.Forms.ToolStrip();
      this.toolStripDropDownButtonSignature = new System.Windows.Forms.ToolStripDropDownButton();
      this.flowLayoutPanelInsert2 = new System.Windows.Forms.FlowLayoutPanel();
      this.toolStripLinks = new System.Windows.Forms.ToolStrip();
      this.toolStripSplitButtonHyperlink = new System.Windows.Forms.ToolStripDropDownButton();
      this.toolStripMenuItemHyperlink = new System.Windows.Forms.ToolStripMenuItem();
      this.toolStripMenuItemLocal = new System.Windows.Forms.ToolStripMenuItem();
      this.toolStripMenuItemToBookmark = new System.Windows.Forms.ToolStripMenuItem();
      this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
      this.toolStripButtonRemoveLink = new System.Windows.Forms.ToolStripButton();
      this.toolStripButtonInsertBookmark = new System.Windows.Forms.ToolStripButton();
      this.toolStripQuick = new System.Windows.Forms.ToolStrip();
      this.toolStripButtonUndo = new System.Windows.Forms.ToolStripButton();
      this.toolStripButtonRedo = new System.Windows.Forms.ToolStripButton();
      this.toolStripButtonSave = new System.Windows.Forms.ToolStripButton();
      this.flowLayoutPanelStyles = new System.Windows.Forms.FlowLayoutPanel();
      this.toolStripStyle = new System.Windows.Forms.ToolStrip();
      this.toolStripDropDownButtonStyle = new System.Windows.Forms.ToolStripDropDownButton();
      this.toolStripMenuItemNormal = new System.Windows.Forms.ToolStripMenuItem();
      this.toolStripMenuItemH1 = new System.Windows.Forms.ToolStripMenuItem();
      this.toolStripMenuItemH2 = new System.Windows.Forms.ToolStripMenuItem();
      this.toolStripMenuItemH3 = new System.Windows.Forms.ToolStripMenuItem();
      this.toolStripMenuItemH4 = new System.Windows.Forms.ToolStripMenuItem();
      this.flowLayoutPanelEditing = new System.Windows.Forms.FlowLayoutPanel();
      this.toolStripEditing = new System.Windows.Forms.ToolStrip();
      this.toolStripButtonFind = new System.Windows.Forms.ToolStripButton();
      this.toolStripButtonReplace = new System.Windows.Forms.ToolStripButton();
      this.toolStripButtonSelectAll = new System.Windows.Forms.ToolStripButton();
      this.flowLayoutPanelView = new System.Windows.Forms.FlowLayoutPanel();
      this.toolStripView = new System.Windows.Forms.ToolStrip();
      this.toolStripButtonViewHTML = new System.Windows.Forms.ToolStripButton();
      this.splitContainer = new System.Windows.Forms.SplitContainer();
      this.HtmlEditor = new HtmlEditor();
      this.textBoxHTML = new FastColoredTextBoxNS.FastColoredTextBox();
      this.ObjectTree = new UserControlObjectTree();
      this.tableLayoutPanel.SuspendLayout();
      this.flowLayoutPanelClipboard.SuspendLayout();
      this.toolStripClipboard1.SuspendLayout();
      this.toolStripClipboard2.SuspendLayout();
      this.flowLayoutPanelFont0.SuspendLayout();
      this.flowLayoutPanelFont1.SuspendLayout();
      this.toolStripFont1.SuspendLayout();
      this.flowLayoutPanelFont2.SuspendLayout();
      this.toolStripFont2.SuspendLayout();
      this.flowLayoutPanelParagraph0.SuspendLayout();
      this.flowLayoutPanelParagraph1.SuspendLayout();
      this.toolStripParagraph1.SuspendLayout();
      this.flowLayoutPanelParagraph2.SuspendLayout();
      this.toolStripParagraph2.SuspendLayout();
      this.flowLayoutPanelInsert1.SuspendLayout();
      this.toolStripInsertTable.SuspendLayout();
      this.toolStripInsert.SuspendLayout();
      this.toolStripInsertSignature.SuspendLayout();
      this.flowLayoutPanelInsert2.SuspendLayout();
      this.toolStripLinks.SuspendLayout();
      this.toolStripQuick.SuspendLayout();
      this.flowLayoutPanelStyles.SuspendLayout();
      this.toolStripStyle.SuspendLayout();
      this.flowLayoutPanelEditing.SuspendLayout();
      this.toolStripEditing.SuspendLayout();
      this.flowLayoutPanelView.SuspendLayout();
      this.toolStripView.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.splitContainer)).BeginInit();
      this.splitContainer.Panel1.SuspendLayout();
      this.splitContainer.Panel2.SuspendLayout();
      this.splitContainer.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.textBoxHTML)).BeginInit();
      this.SuspendLayout();
      // 
      // tableLayoutPanel
      // 
      this.tableLayoutPanel.BackColor = System.Drawing.SystemColors.ControlLightLight;
      this.tableLayoutPanel.ColumnCount = 18;
      this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30F));
      this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 2F));
      this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 86F));
      this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 2F));
      this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 290F));
      this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 2F));
      this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 131F));
      this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 2F));
      this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 244F));
      this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 2F));
      this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 105F));
      this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 2F));
      this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 62F));
      this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 2F));
      this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90F));
      this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 2F));
      this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 58F));
      this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 57F));
      this.tableLayoutPanel.Controls.Add(this.divider0, 1, 0);
      this.tableLayoutPanel.Controls.Add(this.divider_s0, 1, 1);
      this.tableLayoutPanel.Controls.Add(this.divider1, 3, 0);
      this.tableLayoutPanel.Controls.Add(this.divider_s1, 3, 1);
      this.tableLayoutPanel.Controls.Add(this.divider2, 5, 0);
      this.tableLayoutPanel.Controls.Add(this.divider_s2, 5, 1);
      this.tableLayoutPanel.Controls.Add(this.divider3, 7, 0);
      this.tableLayoutPanel.Controls.Add(this.divider_s3, 7, 1);
      this.tableLayoutPanel.Controls.Add(this.divider4, 9, 0);
      this.tableLayoutPanel.Controls.Add(this.divider_s4, 9, 1);
      this.tableLayoutPanel.Controls.Add(this.divider5, 11, 0);
      this.tableLayoutPanel.Controls.Add(this.divider_s5, 11, 1);
      this.tableLayoutPanel.Controls.Add(this.divider6, 13, 0);
      this.tableLayoutPanel.Controls.Add(this.divider_s6, 13, 1);
      this.tableLayoutPanel.Controls.Add(this.divider7, 15, 0);
      this.tableLayoutPanel.Controls.Add(this.divider_s7, 15, 1);
      this.tableLayoutPanel.Controls.Add(this.divider8, 17, 0);
      this.tableLayoutPanel.Controls.Add(this.divider_s8, 17, 1);
      this.tableLayoutPanel.Controls.Add(this.labelView, 16, 1);
      this.tableLayoutPanel.Controls.Add(this.labelEditing, 14, 1);
      this.tableLayoutPanel.Controls.Add(this.labelStyles, 12, 1);
      this.tableLayoutPanel.Controls.Add(this.labelInsert, 8, 1);
      this.tableLayoutPanel.Controls.Add(this.labelLinks, 10, 1);
      this.tableLayoutPanel.Controls.Add(this.labelParagraph, 6, 1);
      this.tableLayoutPanel.Controls.Add(this.flowLayoutPanelClipboard, 2, 0);
      this.tableLayoutPanel.Controls.Add(this.labelFont, 4, 1);
      this.tableLayoutPanel.Controls.Add(this.labelClipboard, 2, 1);
      this.tableLayoutPanel.Controls.Add(this.flowLayoutPanelFont0, 4, 0);
      this.tableLayoutPanel.Controls.Add(this.flowLayoutPanelParagraph0, 6, 0);
      this.tableLayoutPanel.Controls.Add(this.flowLayoutPanelInsert1, 8, 0);
      this.tableLayoutPanel.Controls.Add(this.flowLayoutPanelInsert2, 10, 0);
      this.tableLayoutPanel.Controls.Add(this.toolStripQuick, 0, 0);
      this.tableLayoutPanel.Controls.Add(this.flowLayoutPanelStyles, 12, 0);
      this.tableLayoutPanel.Controls.Add(this.flowLayoutPanelEditing, 14, 0);
      this.tableLayoutPanel.Controls.Add(this.flowLayoutPanelView, 16, 0);
      this.tableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Top;
      this.tableLayoutPanel.Location = new System.Drawing.Point(0, 0);
      this.tableLayoutPanel.Name = "tableLayoutPanel";
      this.tableLayoutPanel.RowCount = 2;
      this.tableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 84F));
      this.tableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16F));
      this.tableLayoutPanel.Size = new System.Drawing.Size(1037, 106);
      this.tableLayoutPanel.TabIndex = 4;
      // 
      // divider0
      // 
      this.divider0.BackColor = System.Drawing.SystemColors.ActiveBorder;
      this.divider0.Dock = System.Windows.Forms.DockStyle.Left;
      this.divider0.Font = new System.Drawing.Font("Segoe UI", 9F);
      this.divider0.Location = new System.Drawing.Point(33, 0);
      this.divider0.Name = "divider0";
      this.divider0.Size = new System.Drawing.Size(1, 89);
      this.divider0.TabIndex = 14;
      this.divider0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // divider_s0
      // 
      this.divider_s0.BackColor = System.Drawing.SystemColors.ActiveBorder;
      this.divider_s0.Dock = System.Windows.Forms.DockStyle.Left;
      this.divider_s0.Font = new System.Drawing.Font("Segoe UI", 9F);
      this.divider_s0.Location = new System.Drawing.Point(33, 89);
      this.divider_s0.Name = "divider_s0";
      this.divider_s0.Size = new System.Drawing.Size(1, 17);
      this.divider_s0.TabIndex = 14;
      this.divider_s0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // divider1
      // 
      this.divider1.BackColor = System.Drawing.SystemColors.ActiveBorder;
      this.divider1.Dock = System.Windows.Forms.DockStyle.Left;
      this.divider1.Font = new System.Drawing.Font("Segoe UI", 9F);
      this.divider1.Location = new System.Drawing.Point(121, 0);
      this.divider1.Name = "divider1";
      this.divider1.Size = new System.Drawing.Size(1, 89);
      this.divider1.TabIndex = 15;
      this.divider1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // divider_s1
      // 
      this.divider_s1.BackColor = System.Drawing.SystemColors.ActiveBorder;
      this.divider_s1.Dock = System.Windows.Forms.DockStyle.Left;
      this.divider_s1.Font = new System.Drawing.Font("Segoe UI", 9F);
      this.divider_s1.Location = new System.Drawing.Point(121, 89);
      this.divider_s1.Name = "divider_s1";
      this.divider_s1.Size = new System.Drawing.Size(1, 17);
      this.divider_s1.TabIndex = 14;
      this.divider_s1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // divider2
      // 
      this.divider2.BackColor = System.Drawing.SystemColors.ActiveBorder;
      this.divider2.Dock = System.Windows.Forms.DockStyle.Left;
      this.divider2.Font = new System.Drawing.Font("Segoe UI", 9F);
      this.divider2.Location = new System.Drawing.Point(413, 0);
      this.divider2.Name = "divider2";
      this.divider2.Size = new System.Drawing.Size(1, 89);
      this.divider2.TabIndex = 9;
      this.divider2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // divider_s2
      // 
      this.divider_s2.BackColor = System.Drawing.SystemColors.ActiveBorder;
      this.divider_s2.Dock = System.Windows.Forms.DockStyle.Left;
      this.divider_s2.Font = new System.Drawing.Font("Segoe UI", 9F);
      this.divider_s2.Location = new System.Drawing.Point(413, 89);
      this.divider_s2.Name = "divider_s2";
      this.divider_s2.Size = new System.Drawing.Size(1, 17);
      this.divider_s2.TabIndex = 14;
      this.divider_s2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // divider3
      // 
      this.divider3.BackColor = System.Drawing.SystemColors.ActiveBorder;
      this.divider3.Dock = System.Windows.Forms.DockStyle.Left;
      this.divider3.Font = new System.Drawing.Font("Segoe UI", 9F);
      this.divider3.Location = new System.Drawing.Point(546, 0);
      this.divider3.Name = "divider3";
      this.divider3.Size = new System.Drawing.Size(1, 89);
      this.divider3.TabIndex = 11;
      this.divider3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // divider_s3
      // 
      this.divider_s3.BackColor = System.Drawing.SystemColors.ActiveBorder;
      this.divider_s3.Dock = System.Windows.Forms.DockStyle.Left;
      this.divider_s3.Font = new System.Drawing.Font("Segoe UI", 9F);
      this.divider_s3.Location = new System.Drawing.Point(546, 89);
      this.divider_s3.Name = "divider_s3";
      this.divider_s3.Size = new System.Drawing.Size(1, 17);
      this.divider_s3.TabIndex = 14;
      this.divider_s3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // divider4
      // 
      this.divider4.BackColor = System.Drawing.SystemColors.ActiveBorder;
      this.divider4.Dock = System.Windows.Forms.DockStyle.Left;
      this.divider4.Font = new System.Drawing.Font("Segoe UI", 9F);
      this.divider4.Location = new System.Drawing.Point(792, 0);
      this.divider4.Name = "divider4";
      this.divider4.Size = new System.Drawing.Size(1, 89);
      this.divider4.TabIndex = 17;
      this.divider4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // divider_s4
      // 
      this.divider_s4.BackColor = System.Drawing.SystemColors.ActiveBorder;
      this.divider_s4.Dock = System.Windows.Forms.DockStyle.Left;
      this.divider_s4.Font = new System.Drawing.Font("Segoe UI", 9F);
      this.divider_s4.Location = new System.Drawing.Point(792, 89);
      this.divider_s4.Name = "divider_s4";
      this.divider_s4.Size = new System.Drawing.Size(1, 17);
      this.divider_s4.TabIndex = 14;
      this.divider_s4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // divider5
      // 
      this.divider5.BackColor = System.Drawing.SystemColors.ActiveBorder;
      this.divider5.Dock = System.Windows.Forms.DockStyle.Left;
      this.divider5.Font = new System.Drawing.Font("Segoe UI", 9F);
      this.divider5.Location = new System.Drawing.Point(899, 0);
      this.divider5.Name = "divider5";
      this.divider5.Size = new System.Drawing.Size(1, 89);
      this.divider5.TabIndex = 20;
      this.divider5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // divider_s5
      // 
      this.divider_s5.BackColor = System.Drawing.SystemColors.ActiveBorder;
      this.divider_s5.Dock = System.Windows.Forms.DockStyle.Left;
      this.divider_s5.Font = new System.Drawing.Font("Segoe UI", 9F);
      this.divider_s5.Location = new System.Drawing.Point(899, 89);
      this.divider_s5.Name = "divider_s5";
      this.divider_s5.Size = new System.Drawing.Size(1, 17);
      this.divider_s5.TabIndex = 20;
      this.divider_s5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // divider6
      // 
      this.divider6.BackColor = System.Drawing.SystemColors.ActiveBorder;
      this.divider6.Dock = System.Windows.Forms.DockStyle.Left;
      this.divider6.Font = new System.Drawing.Font("Segoe UI", 9F);
      this.divider6.Location = new System.Drawing.Point(963, 0);
      this.divider6.Name = "divider6";
      this.divider6.Size = new System.Drawing.Size(1, 89);
      this.divider6.TabIndex = 20;
      this.divider6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // divider_s6
      // 
      this.divider_s6.BackColor = System.Drawing.SystemColors.ActiveBorder;
      this.divider_s6.Dock = System.Windows.Forms.DockStyle.Left;
      this.divider_s6.Font = new System.Drawing.Font("Segoe UI", 9F);
      this.divider_s6.Location = new System.Drawing.Point(963, 89);
      this.divider_s6.Name = "divider_s6";
      this.divider_s6.Size = new System.Drawing.Size(1, 17);
      this.divider_s6.TabIndex = 20;
      this.divider_s6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // divider7
      // 
      this.divider7.BackColor = System.Drawing.SystemColors.ActiveBorder;
      this.divider7.Dock = System.Windows.Forms.DockStyle.Left;
      this.divider7.Font = new System.Drawing.Font("Segoe UI", 9F);
      this.divider7.Location = new System.Drawing.Point(1055, 0);
      this.divider7.Name = "divider7";
      this.divider7.Size = new System.Drawing.Size(1, 89);
      this.divider7.TabIndex = 20;
      this.divider7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // divider_s7
      // 
      this.divider_s7.BackColor = System.Drawing.SystemColors.ActiveBorder;
      this.divider_s7.Dock = System.Windows.Forms.DockStyle.Left;
      this.divider_s7.Font = new System.Drawing.Font("Segoe UI", 9F);
      this.divider_s7.Location = new System.Drawing.Point(1055, 89);
      this.divider_s7.Name = "divider_s7";
      this.divider_s7.Size = new System.Drawing.Size(1, 17);
      this.divider_s7.TabIndex = 20;
      this.divider_s7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // divider8
      // 
      this.divider8.BackColor = System.Drawing.SystemColors.ActiveBorder;
      this.divider8.Dock = System.Windows.Forms.DockStyle.Left;
      this.divider8.Font = new System.Drawing.Font("Segoe UI", 9F);
      this.divider8.Location = new System.Drawing.Point(1115, 0);
      this.divider8.Name = "divider8";
      this.divider8.Size = new System.Drawing.Size(1, 89);
      this.divider8.TabIndex = 20;
      this.divider8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // divider_s8
      // 
      this.divider_s8.BackColor = System.Drawing.SystemColors.ActiveBorder;
      this.divider_s8.Dock = System.Windows.Forms.DockStyle.Left;
      this.divider_s8.Font = new System.Drawing.Font("Segoe UI", 9F);
      this.divider_s8.Location = new System.Drawing.Point(1115, 89);
      this.divider_s8.Name = "divider_s8";
      this.divider_s8.Size = new System.Drawing.Size(1, 17);
      this.divider_s8.TabIndex = 20;
      this.divider_s8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // labelView
      // 
      this.labelView.AutoSize = true;
      this.labelView.Dock = System.Windows.Forms.DockStyle.Bottom;
      this.labelView.Font = new System.Drawing.Font("Segoe UI", 8F);
      this.labelView.Location = new System.Drawing.Point(1057, 89);
      this.labelView.Name = "labelView";
      this.labelView.Size = new System.Drawing.Size(52, 17);
      this.labelView.TabIndex = 21;
      this.labelView.Text = "View";
      this.labelView.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // labelEditing
      // 
      this.labelEditing.AutoSize = true;
      this.labelEditing.Dock = System.Windows.Forms.DockStyle.Bottom;
      this.labelEditing.Font = new System.Drawing.Font("Segoe UI", 8F);
      this.labelEditing.Location = new System.Drawing.Point(965, 89);
      this.labelEditing.Name = "labelEditing";
      this.labelEditing.Size = new System.Drawing.Size(84, 17);
      this.labelEditing.TabIndex = 21;
      this.labelEditing.Text = "Editing";
      this.labelEditing.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // labelStyles
      // 
      this.labelStyles.AutoSize = true;
      this.labelStyles.Dock = System.Windows.Forms.DockStyle.Bottom;
      this.labelStyles.Font = new System.Drawing.Font("Segoe UI", 8F);
      this.labelStyles.Location = new System.Drawing.Point(901, 89);
      this.labelStyles.Name = "labelStyles";
      this.labelStyles.Size = new System.Drawing.Size(56, 17);
      this.labelStyles.TabIndex = 18;
      this.labelStyles.Text = "Styles";
      this.labelStyles.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // labelInsert
      // 
      this.labelInsert.AutoSize = true;
      this.labelInsert.Dock = System.Windows.Forms.DockStyle.Bottom;
      this.labelInsert.Font = new System.Drawing.Font("Segoe UI", 8F);
      this.labelInsert.Location = new System.Drawing.Point(548, 89);
      this.labelInsert.Name = "labelInsert";
      this.labelInsert.Size = new System.Drawing.Size(238, 17);
      this.labelInsert.TabIndex = 12;
      this.labelInsert.Text = "Insert";
      this.labelInsert.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // labelLinks
      // 
      this.labelLinks.AutoSize = true;
      this.labelLinks.Dock = System.Windows.Forms.DockStyle.Bottom;
      this.labelLinks.Font = new System.Drawing.Font("Segoe UI", 8F);
      this.labelLinks.Location = new System.Drawing.Point(794, 89);
      this.labelLinks.Name = "labelLinks";
      this.labelLinks.Size = new System.Drawing.Size(99, 17);
      this.labelLinks.TabIndex = 12;
      this.labelLinks.Text = "Links";
      this.labelLinks.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // labelParagraph
      // 
      this.labelParagraph.AutoSize = true;
      this.labelParagraph.Dock = System.Windows.Forms.DockStyle.Bottom;
      this.labelParagraph.Font = new System.Drawing.Font("Segoe UI", 8F);
      this.labelParagraph.Location = new System.Drawing.Point(415, 89);
      this.labelParagraph.Name = "labelParagraph";
      this.labelParagraph.Size = new System.Drawing.Size(125, 17);
      this.labelParagraph.TabIndex = 8;
      this.labelParagraph.Text = "Paragraph";
      this.labelParagraph.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // flowLayoutPanelClipboard
      // 
      this.flowLayoutPanelClipboard.Controls.Add(this.toolStripClipboard1);
      this.flowLayoutPanelClipboard.Controls.Add(this.toolStripClipboard2);
      this.flowLayoutPanelClipboard.Dock = System.Windows.Forms.DockStyle.Fill;
      this.flowLayoutPanelClipboard.Location = new System.Drawing.Point(33, 1);
      this.flowLayoutPanelClipboard.Margin = new System.Windows.Forms.Padding(1, 1, 0, 0);
      this.flowLayoutPanelClipboard.Name = "flowLayoutPanelClipboard";
      this.flowLayoutPanelClipboard.Padding = new System.Windows.Forms.Padding(3, 0, 0, 0);
      this.flowLayoutPanelClipboard.Size = new System.Drawing.Size(85, 88);
      this.flowLayoutPanelClipboard.TabIndex = 6;
      // 
      // toolStripClipboard1
      // 
      this.toolStripClipboard1.BackColor = System.Drawing.SystemColors.ControlLightLight;
      this.toolStripClipboard1.Dock = System.Windows.Forms.DockStyle.None;
      this.toolStripClipboard1.GripMargin = new System.Windows.Forms.Padding(0);
      this.toolStripClipboard1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
      this.toolStripClipboard1.ImageScalingSize = new System.Drawing.Size(20, 20);
      this.toolStripClipboard1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonPaste});
      this.toolStripClipboard1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow;
      this.toolStripClipboard1.Location = new System.Drawing.Point(3, 0);
      this.toolStripClipboard1.Name = "toolStripClipboard1";
      this.toolStripClipboard1.Padding = new System.Windows.Forms.Padding(0);
      this.toolStripClipboard1.Size = new System.Drawing.Size(52, 55);
      this.toolStripClipboard1.TabIndex = 0;
      // 
      // toolStripButtonPaste
      // 
      this.toolStripButtonPaste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripButtonPaste.Image = global::OutlookTemplateDesigner.Properties.Resources.clipboard_paste_48;
      this.toolStripButtonPaste.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonPaste.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonPaste.Margin = new System.Windows.Forms.Padding(0, 1, 0, 0);
      this.toolStripButtonPaste.Name = "toolStripButtonPaste";
      this.toolStripButtonPaste.Size = new System.Drawing.Size(51, 52);
      this.toolStripButtonPaste.Tag = "Paste";
      this.toolStripButtonPaste.Text = "Paste";
      this.toolStripButtonPaste.ToolTipText = "Pastes the contents of the clipboard in the control";
      this.toolStripButtonPaste.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // toolStripClipboard2
      // 
      this.toolStripClipboard2.BackColor = System.Drawing.SystemColors.ControlLightLight;
      this.toolStripClipboard2.Dock = System.Windows.Forms.DockStyle.None;
      this.toolStripClipboard2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
      this.toolStripClipboard2.ImageScalingSize = new System.Drawing.Size(20, 20);
      this.toolStripClipboard2.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonCut,
            this.toolStripButtonCopy});
      this.toolStripClipboard2.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow;
      this.toolStripClipboard2.Location = new System.Drawing.Point(55, 0);
      this.toolStripClipboard2.Name = "toolStripClipboard2";
      this.toolStripClipboard2.Padding = new System.Windows.Forms.Padding(0, 0, 2, 0);
      this.toolStripClipboard2.Size = new System.Drawing.Size(29, 64);
      this.toolStripClipboard2.Stretch = true;
      this.toolStripClipboard2.TabIndex = 2;
      // 
      // toolStripButtonCut
      // 
      this.toolStripButtonCut.AutoSize = false;
      this.toolStripButtonCut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripButtonCut.Image = global::OutlookTemplateDesigner.Properties.Resources.clipboard_cut_24;
      this.toolStripButtonCut.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonCut.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonCut.Name = "toolStripButtonCut";
      this.toolStripButtonCut.Size = new System.Drawing.Size(27, 28);
      this.toolStripButtonCut.Tag = "Cut";
      this.toolStripButtonCut.Text = "Cut";
      this.toolStripButtonCut.ToolTipText = "Removes the contents of the pane and copies the contents to the clipboard.";
      this.toolStripButtonCut.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // toolStripButtonCopy
      // 
      this.toolStripButtonCopy.AutoSize = false;
      this.toolStripButtonCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripButtonCopy.Image = global::OutlookTemplateDesigner.Properties.Resources.clipboard_copy_24;
      this.toolStripButtonCopy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonCopy.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonCopy.Name = "toolStripButtonCopy";
      this.toolStripButtonCopy.Size = new System.Drawing.Size(27, 28);
      this.toolStripButtonCopy.Tag = "Copy";
      this.toolStripButtonCopy.Text = "Copy";
      this.toolStripButtonCopy.ToolTipText = "Copies the contents to the clipboard.";
      this.toolStripButtonCopy.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // labelFont
      // 
      this.labelFont.AutoSize = true;
      this.labelFont.Dock = System.Windows.Forms.DockStyle.Bottom;
      this.labelFont.Font = new System.Drawing.Font("Segoe UI", 8F);
      this.labelFont.Location = new System.Drawing.Point(123, 89);
      this.labelFont.Name = "labelFont";
      this.labelFont.Size = new System.Drawing.Size(284, 17);
      this.labelFont.TabIndex = 1;
      this.labelFont.Text = "Font";
      this.labelFont.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // labelClipboard
      // 
      this.labelClipboard.AutoSize = true;
      this.labelClipboard.Dock = System.Windows.Forms.DockStyle.Bottom;
      this.labelClipboard.Font = new System.Drawing.Font("Segoe UI", 8F);
      this.labelClipboard.Location = new System.Drawing.Point(32, 89);
      this.labelClipboard.Margin = new System.Windows.Forms.Padding(0);
      this.labelClipboard.Name = "labelClipboard";
      this.labelClipboard.Size = new System.Drawing.Size(86, 17);
      this.labelClipboard.TabIndex = 0;
      this.labelClipboard.Text = "Clipboard";
      this.labelClipboard.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // flowLayoutPanelFont0
      // 
      this.flowLayoutPanelFont0.Controls.Add(this.flowLayoutPanelFont1);
      this.flowLayoutPanelFont0.Controls.Add(this.flowLayoutPanelFont2);
      this.flowLayoutPanelFont0.Dock = System.Windows.Forms.DockStyle.Fill;
      this.flowLayoutPanelFont0.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
      this.flowLayoutPanelFont0.Location = new System.Drawing.Point(123, 3);
      this.flowLayoutPanelFont0.Margin = new System.Windows.Forms.Padding(3, 3, 0, 0);
      this.flowLayoutPanelFont0.Name = "flowLayoutPanelFont0";
      this.flowLayoutPanelFont0.Size = new System.Drawing.Size(287, 86);
      this.flowLayoutPanelFont0.TabIndex = 7;
      // 
      // flowLayoutPanelFont1
      // 
      this.flowLayoutPanelFont1.AutoSize = true;
      this.flowLayoutPanelFont1.Controls.Add(this.controlFontInfo);
      this.flowLayoutPanelFont1.Controls.Add(this.toolStripFont1);
      this.flowLayoutPanelFont1.Dock = System.Windows.Forms.DockStyle.Top;
      this.flowLayoutPanelFont1.Location = new System.Drawing.Point(0, 0);
      this.flowLayoutPanelFont1.Margin = new System.Windows.Forms.Padding(0);
      this.flowLayoutPanelFont1.Name = "flowLayoutPanelFont1";
      this.flowLayoutPanelFont1.Size = new System.Drawing.Size(287, 31);
      this.flowLayoutPanelFont1.TabIndex = 0;
      // 
      // controlFontInfo
      // 
      this.controlFontInfo.BackColor = System.Drawing.Color.Transparent;
      this.controlFontInfo.FontName = "Times New Roman";
      this.controlFontInfo.FontSize = "12";
      this.controlFontInfo.Location = new System.Drawing.Point(0, 2);
      this.controlFontInfo.Margin = new System.Windows.Forms.Padding(0, 2, 3, 0);
      this.controlFontInfo.Name = "controlFontInfo";
      this.controlFontInfo.Size = new System.Drawing.Size(160, 26);
      this.controlFontInfo.TabIndex = 0;
      // 
      // toolStripFont1
      // 
      this.toolStripFont1.BackColor = System.Drawing.SystemColors.ControlLightLight;
      this.toolStripFont1.Dock = System.Windows.Forms.DockStyle.None;
      this.toolStripFont1.GripMargin = new System.Windows.Forms.Padding(0);
      this.toolStripFont1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
      this.toolStripFont1.ImageScalingSize = new System.Drawing.Size(20, 20);
      this.toolStripFont1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonFontIncrease,
            this.toolStripButtonFontDecrease});
      this.toolStripFont1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow;
      this.toolStripFont1.Location = new System.Drawing.Point(163, 2);
      this.toolStripFont1.Margin = new System.Windows.Forms.Padding(0, 2, 0, 0);
      this.toolStripFont1.Name = "toolStripFont1";
      this.toolStripFont1.Padding = new System.Windows.Forms.Padding(0, 0, 2, 0);
      this.toolStripFont1.Size = new System.Drawing.Size(60, 29);
      this.toolStripFont1.TabIndex = 1;
      this.toolStripFont1.Text = "toolStrip2";
      // 
      // toolStripButtonFontIncrease
      // 
      this.toolStripButtonFontIncrease.AutoSize = false;
      this.toolStripButtonFontIncrease.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripButtonFontIncrease.Image = global::OutlookTemplateDesigner.Properties.Resources.font_increase_24;
      this.toolStripButtonFontIncrease.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonFontIncrease.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonFontIncrease.Margin = new System.Windows.Forms.Padding(0, 1, 0, 0);
      this.toolStripButtonFontIncrease.Name = "toolStripButtonFontIncrease";
      this.toolStripButtonFontIncrease.Size = new System.Drawing.Size(28, 28);
      this.toolStripButtonFontIncrease.Tag = "Increase";
      this.toolStripButtonFontIncrease.Text = "Increase";
      this.toolStripButtonFontIncrease.Click += new System.EventHandler(this.FontSizeChange);
      // 
      // toolStripButtonFontDecrease
      // 
      this.toolStripButtonFontDecrease.AutoSize = false;
      this.toolStripButtonFontDecrease.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripButtonFontDecrease.Image = global::OutlookTemplateDesigner.Properties.Resources.font_decrease_24;
      this.toolStripButtonFontDecrease.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonFontDecrease.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonFontDecrease.Margin = new System.Windows.Forms.Padding(0, 1, 0, 0);
      this.toolStripButtonFontDecrease.Name = "toolStripButtonFontDecrease";
      this.toolStripButtonFontDecrease.Size = new System.Drawing.Size(28, 28);
      this.toolStripButtonFontDecrease.Tag = "Decrease";
      this.toolStripButtonFontDecrease.Text = "Decrease";
      this.toolStripButtonFontDecrease.Click += new System.EventHandler(this.FontSizeChange);
      // 
      // flowLayoutPanelFont2
      // 
      this.flowLayoutPanelFont2.AutoSize = true;
      this.flowLayoutPanelFont2.Controls.Add(this.toolStripFont2);
      this.flowLayoutPanelFont2.Location = new System.Drawing.Point(0, 31);
      this.flowLayoutPanelFont2.Margin = new System.Windows.Forms.Padding(0);
      this.flowLayoutPanelFont2.Name = "flowLayoutPanelFont2";
      this.flowLayoutPanelFont2.Size = new System.Drawing.Size(287, 31);
      this.flowLayoutPanelFont2.TabIndex = 1;
      // 
      // toolStripFont2
      // 
      this.toolStripFont2.BackColor = System.Drawing.SystemColors.ControlLightLight;
      this.toolStripFont2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
      this.toolStripFont2.ImageScalingSize = new System.Drawing.Size(20, 20);
      this.toolStripFont2.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonFontBold,
            this.toolStripButtonFontItalic,
            this.toolStripButtonFontUnderline,
            this.toolStripButtonFontStrikeThrough,
            this.toolStripButtonFontSubscript,
            this.toolStripButtonFontSuperscript,
            this.toolStripSeparator1,
            this.toolStripColorPickerForeColor,
            this.toolStripColorPickerBackColor,
            this.toolStripSeparator4,
            this.toolStripButtonClear});
      this.toolStripFont2.Location = new System.Drawing.Point(0, 0);
      this.toolStripFont2.Name = "toolStripFont2";
      this.toolStripFont2.Padding = new System.Windows.Forms.Padding(0, 0, 2, 0);
      this.toolStripFont2.Size = new System.Drawing.Size(287, 31);
      this.toolStripFont2.TabIndex = 0;
      this.toolStripFont2.Text = "toolStripFont2";
      // 
      // toolStripButtonFontBold
      // 
      this.toolStripButtonFontBold.AutoSize = false;
      this.toolStripButtonFontBold.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripButtonFontBold.Image = global::OutlookTemplateDesigner.Properties.Resources.character_bold_24;
      this.toolStripButtonFontBold.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonFontBold.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonFontBold.Margin = new System.Windows.Forms.Padding(0, 1, 0, 0);
      this.toolStripButtonFontBold.Name = "toolStripButtonFontBold";
      this.toolStripButtonFontBold.Size = new System.Drawing.Size(28, 28);
      this.toolStripButtonFontBold.Tag = "Bold";
      this.toolStripButtonFontBold.ToolTipText = "Make your text bold";
      this.toolStripButtonFontBold.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // toolStripButtonFontItalic
      // 
      this.toolStripButtonFontItalic.AutoSize = false;
      this.toolStripButtonFontItalic.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripButtonFontItalic.Image = global::OutlookTemplateDesigner.Properties.Resources.character_italic_24;
      this.toolStripButtonFontItalic.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonFontItalic.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonFontItalic.Margin = new System.Windows.Forms.Padding(0, 1, 0, 0);
      this.toolStripButtonFontItalic.Name = "toolStripButtonFontItalic";
      this.toolStripButtonFontItalic.Size = new System.Drawing.Size(28, 28);
      this.toolStripButtonFontItalic.Tag = "Italic";
      this.toolStripButtonFontItalic.Text = "Italic";
      this.toolStripButtonFontItalic.ToolTipText = "Italicize your text";
      this.toolStripButtonFontItalic.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // toolStripButtonFontUnderline
      // 
      this.toolStripButtonFontUnderline.AutoSize = false;
      this.toolStripButtonFontUnderline.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripButtonFontUnderline.Image = global::OutlookTemplateDesigner.Properties.Resources.character_underline_24;
      this.toolStripButtonFontUnderline.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonFontUnderline.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonFontUnderline.Margin = new System.Windows.Forms.Padding(0, 1, 0, 0);
      this.toolStripButtonFontUnderline.Name = "toolStripButtonFontUnderline";
      this.toolStripButtonFontUnderline.Size = new System.Drawing.Size(28, 28);
      this.toolStripButtonFontUnderline.Tag = "Underline";
      this.toolStripButtonFontUnderline.Text = "Underline";
      this.toolStripButtonFontUnderline.ToolTipText = "Underline your text";
      this.toolStripButtonFontUnderline.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // toolStripButtonFontStrikeThrough
      // 
      this.toolStripButtonFontStrikeThrough.AutoSize = false;
      this.toolStripButtonFontStrikeThrough.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripButtonFontStrikeThrough.Image = global::OutlookTemplateDesigner.Properties.Resources.character_strikethrough_small_24;
      this.toolStripButtonFontStrikeThrough.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonFontStrikeThrough.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonFontStrikeThrough.Margin = new System.Windows.Forms.Padding(0, 1, 0, 0);
      this.toolStripButtonFontStrikeThrough.Name = "toolStripButtonFontStrikeThrough";
      this.toolStripButtonFontStrikeThrough.Size = new System.Drawing.Size(28, 28);
      this.toolStripButtonFontStrikeThrough.Tag = "StrikeThrough";
      this.toolStripButtonFontStrikeThrough.Text = "StrikeThrough";
      this.toolStripButtonFontStrikeThrough.ToolTipText = "Cross something out by drawing a line through it";
      this.toolStripButtonFontStrikeThrough.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // toolStripButtonFontSubscript
      // 
      this.toolStripButtonFontSubscript.AutoSize = false;
      this.toolStripButtonFontSubscript.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripButtonFontSubscript.Image = global::OutlookTemplateDesigner.Properties.Resources.character_subscript_small_24;
      this.toolStripButtonFontSubscript.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonFontSubscript.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonFontSubscript.Margin = new System.Windows.Forms.Padding(0, 1, 0, 0);
      this.toolStripButtonFontSubscript.Name = "toolStripButtonFontSubscript";
      this.toolStripButtonFontSubscript.Size = new System.Drawing.Size(28, 28);
      this.toolStripButtonFontSubscript.Tag = "Subscript";
      this.toolStripButtonFontSubscript.Text = "Subscript";
      this.toolStripButtonFontSubscript.ToolTipText = "Type very small letters just below the line of text";
      this.toolStripButtonFontSubscript.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // toolStripButtonFontSuperscript
      // 
      this.toolStripButtonFontSuperscript.AutoSize = false;
      this.toolStripButtonFontSuperscript.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripButtonFontSuperscript.Image = global::OutlookTemplateDesigner.Properties.Resources.character_superscript_small_24;
      this.toolStripButtonFontSuperscript.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonFontSuperscript.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonFontSuperscript.Margin = new System.Windows.Forms.Padding(0, 1, 0, 0);
      this.toolStripButtonFontSuperscript.Name = "toolStripButtonFontSuperscript";
      this.toolStripButtonFontSuperscript.Size = new System.Drawing.Size(28, 28);
      this.toolStripButtonFontSuperscript.Tag = "Superscript";
      this.toolStripButtonFontSuperscript.Text = "Superscript";
      this.toolStripButtonFontSuperscript.ToolTipText = "Type very small letters just above the line of text";
      this.toolStripButtonFontSuperscript.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // toolStripSeparator1
      // 
      this.toolStripSeparator1.Margin = new System.Windows.Forms.Padding(0, 1, 0, 0);
      this.toolStripSeparator1.Name = "toolStripSeparator1";
      this.toolStripSeparator1.Size = new System.Drawing.Size(6, 30);
      // 
      // toolStripColorPickerForeColor
      // 
      this.toolStripColorPickerForeColor.AutoSize = false;
      this.toolStripColorPickerForeColor.ButtonDisplayStyle = ToolStripColorPickerDisplayType.UnderLineAndImage;
      this.toolStripColorPickerForeColor.Color = System.Drawing.Color.Black;
      this.toolStripColorPickerForeColor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripColorPickerForeColor.Image = global::OutlookTemplateDesigner.Properties.Resources.character_color_24;
      this.toolStripColorPickerForeColor.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripColorPickerForeColor.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripColorPickerForeColor.Margin = new System.Windows.Forms.Padding(0, 1, 0, 0);
      this.toolStripColorPickerForeColor.Name = "toolStripColorPickerForeColor";
      this.toolStripColorPickerForeColor.Size = new System.Drawing.Size(38, 28);
      this.toolStripColorPickerForeColor.Tag = "ForeColor";
      this.toolStripColorPickerForeColor.Text = "ForeColor";
      this.toolStripColorPickerForeColor.ToolTipText = "Sets the font color";
      this.toolStripColorPickerForeColor.SelectedColorChanged += new System.EventHandler(this.SelectedForeColorChanged);
      this.toolStripColorPickerForeColor.ButtonClick += new System.EventHandler(this.SelectedForeColorChanged);
      // 
      // toolStripColorPickerBackColor
      // 
      this.toolStripColorPickerBackColor.AutoSize = false;
      this.toolStripColorPickerBackColor.ButtonDisplayStyle = ToolStripColorPickerDisplayType.UnderLineAndImage;
      this.toolStripColorPickerBackColor.Color = System.Drawing.Color.White;
      this.toolStripColorPickerBackColor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripColorPickerBackColor.Image = global::OutlookTemplateDesigner.Properties.Resources.character_color_highlight_24;
      this.toolStripColorPickerBackColor.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripColorPickerBackColor.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripColorPickerBackColor.Margin = new System.Windows.Forms.Padding(0, 1, 0, 0);
      this.toolStripColorPickerBackColor.Name = "toolStripColorPickerBackColor";
      this.toolStripColorPickerBackColor.Size = new System.Drawing.Size(38, 28);
      this.toolStripColorPickerBackColor.Tag = "BackColor";
      this.toolStripColorPickerBackColor.Text = "BackColor";
      this.toolStripColorPickerBackColor.ToolTipText = "Sets the background color";
      this.toolStripColorPickerBackColor.SelectedColorChanged += new System.EventHandler(this.SelectedBackColorChanged);
      this.toolStripColorPickerBackColor.ButtonClick += new System.EventHandler(this.SelectedBackColorChanged);
      // 
      // toolStripSeparator4
      // 
      this.toolStripSeparator4.Name = "toolStripSeparator4";
      this.toolStripSeparator4.Size = new System.Drawing.Size(6, 31);
      // 
      // toolStripButtonClear
      // 
      this.toolStripButtonClear.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripButtonClear.Image = global::OutlookTemplateDesigner.Properties.Resources.clear_24;
      this.toolStripButtonClear.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonClear.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonClear.Name = "toolStripButtonClear";
      this.toolStripButtonClear.Size = new System.Drawing.Size(29, 28);
      this.toolStripButtonClear.Tag = "RemoveFormat";
      this.toolStripButtonClear.Text = "Clear Format";
      this.toolStripButtonClear.ToolTipText = "Removes all formatting from the current selection";
      this.toolStripButtonClear.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // flowLayoutPanelParagraph0
      // 
      this.flowLayoutPanelParagraph0.AutoSize = true;
      this.flowLayoutPanelParagraph0.Controls.Add(this.flowLayoutPanelParagraph1);
      this.flowLayoutPanelParagraph0.Controls.Add(this.flowLayoutPanelParagraph2);
      this.flowLayoutPanelParagraph0.Dock = System.Windows.Forms.DockStyle.Fill;
      this.flowLayoutPanelParagraph0.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
      this.flowLayoutPanelParagraph0.Location = new System.Drawing.Point(412, 3);
      this.flowLayoutPanelParagraph0.Margin = new System.Windows.Forms.Padding(0, 3, 0, 0);
      this.flowLayoutPanelParagraph0.Name = "flowLayoutPanelParagraph0";
      this.flowLayoutPanelParagraph0.Size = new System.Drawing.Size(131, 86);
      this.flowLayoutPanelParagraph0.TabIndex = 10;
      // 
      // flowLayoutPanelParagraph1
      // 
      this.flowLayoutPanelParagraph1.AutoSize = true;
      this.flowLayoutPanelParagraph1.Controls.Add(this.toolStripParagraph1);
      this.flowLayoutPanelParagraph1.Location = new System.Drawing.Point(3, 3);
      this.flowLayoutPanelParagraph1.Name = "flowLayoutPanelParagraph1";
      this.flowLayoutPanelParagraph1.Size = new System.Drawing.Size(120, 29);
      this.flowLayoutPanelParagraph1.TabIndex = 0;
      // 
      // toolStripParagraph1
      // 
      this.toolStripParagraph1.BackColor = System.Drawing.SystemColors.ControlLightLight;
      this.toolStripParagraph1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
      this.toolStripParagraph1.ImageScalingSize = new System.Drawing.Size(20, 20);
      this.toolStripParagraph1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonJustifyLeft,
            this.toolStripButtonJustifyCenter,
            this.toolStripButtonJustifyRight,
            this.toolStripButtonJustifyFull});
      this.toolStripParagraph1.Location = new System.Drawing.Point(0, 0);
      this.toolStripParagraph1.Name = "toolStripParagraph1";
      this.toolStripParagraph1.Padding = new System.Windows.Forms.Padding(0, 0, 2, 0);
      this.toolStripParagraph1.Size = new System.Drawing.Size(120, 29);
      this.toolStripParagraph1.TabIndex = 0;
      // 
      // toolStripButtonJustifyLeft
      // 
      this.toolStripButtonJustifyLeft.AutoSize = false;
      this.toolStripButtonJustifyLeft.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripButtonJustifyLeft.Image = global::OutlookTemplateDesigner.Properties.Resources.text_align_left_24;
      this.toolStripButtonJustifyLeft.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonJustifyLeft.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonJustifyLeft.Margin = new System.Windows.Forms.Padding(0, 1, 1, 0);
      this.toolStripButtonJustifyLeft.Name = "toolStripButtonJustifyLeft";
      this.toolStripButtonJustifyLeft.Size = new System.Drawing.Size(28, 28);
      this.toolStripButtonJustifyLeft.Tag = "JustifyLeft";
      this.toolStripButtonJustifyLeft.Text = "Align Left";
      this.toolStripButtonJustifyLeft.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // toolStripButtonJustifyCenter
      // 
      this.toolStripButtonJustifyCenter.AutoSize = false;
      this.toolStripButtonJustifyCenter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripButtonJustifyCenter.Image = global::OutlookTemplateDesigner.Properties.Resources.text_align_center_24;
      this.toolStripButtonJustifyCenter.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonJustifyCenter.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonJustifyCenter.Margin = new System.Windows.Forms.Padding(0, 1, 1, 0);
      this.toolStripButtonJustifyCenter.Name = "toolStripButtonJustifyCenter";
      this.toolStripButtonJustifyCenter.Size = new System.Drawing.Size(28, 28);
      this.toolStripButtonJustifyCenter.Tag = "JustifyCenter";
      this.toolStripButtonJustifyCenter.Text = "Justify Center";
      this.toolStripButtonJustifyCenter.ToolTipText = "Center the content on the page";
      this.toolStripButtonJustifyCenter.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // toolStripButtonJustifyRight
      // 
      this.toolStripButtonJustifyRight.AutoSize = false;
      this.toolStripButtonJustifyRight.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripButtonJustifyRight.Image = global::OutlookTemplateDesigner.Properties.Resources.text_align_right_24;
      this.toolStripButtonJustifyRight.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonJustifyRight.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonJustifyRight.Margin = new System.Windows.Forms.Padding(0, 1, 1, 0);
      this.toolStripButtonJustifyRight.Name = "toolStripButtonJustifyRight";
      this.toolStripButtonJustifyRight.Size = new System.Drawing.Size(28, 28);
      this.toolStripButtonJustifyRight.Tag = "JustifyRight";
      this.toolStripButtonJustifyRight.Text = "toolStripButton3";
      this.toolStripButtonJustifyRight.ToolTipText = "Align the content with the right margin";
      this.toolStripButtonJustifyRight.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // toolStripButtonJustifyFull
      // 
      this.toolStripButtonJustifyFull.AutoSize = false;
      this.toolStripButtonJustifyFull.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripButtonJustifyFull.Image = global::OutlookTemplateDesigner.Properties.Resources.text_align_justified_24;
      this.toolStripButtonJustifyFull.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonJustifyFull.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonJustifyFull.Margin = new System.Windows.Forms.Padding(0, 1, 1, 0);
      this.toolStripButtonJustifyFull.Name = "toolStripButtonJustifyFull";
      this.toolStripButtonJustifyFull.Size = new System.Drawing.Size(28, 28);
      this.toolStripButtonJustifyFull.Tag = "JustifyFull";
      this.toolStripButtonJustifyFull.Text = "JustifyFull";
      this.toolStripButtonJustifyFull.ToolTipText = "Distribute the text evenly between the margins";
      this.toolStripButtonJustifyFull.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // flowLayoutPanelParagraph2
      // 
      this.flowLayoutPanelParagraph2.AutoSize = true;
      this.flowLayoutPanelParagraph2.Controls.Add(this.toolStripParagraph2);
      this.flowLayoutPanelParagraph2.Location = new System.Drawing.Point(3, 38);
      this.flowLayoutPanelParagraph2.Name = "flowLayoutPanelParagraph2";
      this.flowLayoutPanelParagraph2.Size = new System.Drawing.Size(125, 29);
      this.flowLayoutPanelParagraph2.TabIndex = 1;
      // 
      // toolStripParagraph2
      // 
      this.toolStripParagraph2.BackColor = System.Drawing.SystemColors.ControlLightLight;
      this.toolStripParagraph2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
      this.toolStripParagraph2.ImageScalingSize = new System.Drawing.Size(20, 20);
      this.toolStripParagraph2.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonOutdent,
            this.toolStripButtonIndent,
            this.toolStripSeparator2,
            this.toolStripButtonUnorderedList,
            this.toolStripButtonOrderedList});
      this.toolStripParagraph2.Location = new System.Drawing.Point(0, 0);
      this.toolStripParagraph2.Name = "toolStripParagraph2";
      this.toolStripParagraph2.Padding = new System.Windows.Forms.Padding(0, 0, 2, 0);
      this.toolStripParagraph2.Size = new System.Drawing.Size(125, 29);
      this.toolStripParagraph2.TabIndex = 0;
      // 
      // toolStripButtonOutdent
      // 
      this.toolStripButtonOutdent.AutoSize = false;
      this.toolStripButtonOutdent.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripButtonOutdent.Image = global::OutlookTemplateDesigner.Properties.Resources.paragraph_unindent_left_24;
      this.toolStripButtonOutdent.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonOutdent.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonOutdent.Margin = new System.Windows.Forms.Padding(0, 1, 1, 0);
      this.toolStripButtonOutdent.Name = "toolStripButtonOutdent";
      this.toolStripButtonOutdent.Size = new System.Drawing.Size(28, 28);
      this.toolStripButtonOutdent.Tag = "Outdent";
      this.toolStripButtonOutdent.Text = "Outdent";
      this.toolStripButtonOutdent.ToolTipText = "Move the paragraph closer to the margin";
      this.toolStripButtonOutdent.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // toolStripButtonIndent
      // 
      this.toolStripButtonIndent.AutoSize = false;
      this.toolStripButtonIndent.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripButtonIndent.Image = global::OutlookTemplateDesigner.Properties.Resources.paragraph_indent_left_24;
      this.toolStripButtonIndent.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonIndent.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonIndent.Margin = new System.Windows.Forms.Padding(0, 1, 1, 0);
      this.toolStripButtonIndent.Name = "toolStripButtonIndent";
      this.toolStripButtonIndent.Size = new System.Drawing.Size(28, 28);
      this.toolStripButtonIndent.Tag = "Indent";
      this.toolStripButtonIndent.Text = "Indent";
      this.toolStripButtonIndent.ToolTipText = "Move the paragraph farther away from the margin";
      this.toolStripButtonIndent.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // toolStripSeparator2
      // 
      this.toolStripSeparator2.Margin = new System.Windows.Forms.Padding(0, 1, 1, 0);
      this.toolStripSeparator2.Name = "toolStripSeparator2";
      this.toolStripSeparator2.Size = new System.Drawing.Size(6, 28);
      // 
      // toolStripButtonUnorderedList
      // 
      this.toolStripButtonUnorderedList.AutoSize = false;
      this.toolStripButtonUnorderedList.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripButtonUnorderedList.Image = global::OutlookTemplateDesigner.Properties.Resources.list_bullets_24;
      this.toolStripButtonUnorderedList.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonUnorderedList.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonUnorderedList.Margin = new System.Windows.Forms.Padding(0, 1, 1, 0);
      this.toolStripButtonUnorderedList.Name = "toolStripButtonUnorderedList";
      this.toolStripButtonUnorderedList.Size = new System.Drawing.Size(28, 28);
      this.toolStripButtonUnorderedList.Tag = "InsertUnorderedList";
      this.toolStripButtonUnorderedList.Text = "Unordered List";
      this.toolStripButtonUnorderedList.ToolTipText = "Add a bulleted list";
      this.toolStripButtonUnorderedList.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // toolStripButtonOrderedList
      // 
      this.toolStripButtonOrderedList.AutoSize = false;
      this.toolStripButtonOrderedList.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripButtonOrderedList.Image = global::OutlookTemplateDesigner.Properties.Resources.list_numbers_24;
      this.toolStripButtonOrderedList.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonOrderedList.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonOrderedList.Margin = new System.Windows.Forms.Padding(0, 1, 1, 0);
      this.toolStripButtonOrderedList.Name = "toolStripButtonOrderedList";
      this.toolStripButtonOrderedList.Size = new System.Drawing.Size(28, 28);
      this.toolStripButtonOrderedList.Tag = "InsertOrderedList";
      this.toolStripButtonOrderedList.Text = "Ordered List";
      this.toolStripButtonOrderedList.ToolTipText = "Add a numbered list";
      this.toolStripButtonOrderedList.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // flowLayoutPanelInsert1
      // 
      this.flowLayoutPanelInsert1.AutoSize = true;
      this.flowLayoutPanelInsert1.Controls.Add(this.toolStripInsertTable);
      this.flowLayoutPanelInsert1.Controls.Add(this.toolStripInsert);
      this.flowLayoutPanelInsert1.Controls.Add(this.toolStripInsertSignature);
      this.flowLayoutPanelInsert1.Location = new System.Drawing.Point(548, 3);
      this.flowLayoutPanelInsert1.Margin = new System.Windows.Forms.Padding(3, 3, 0, 0);
      this.flowLayoutPanelInsert1.Name = "flowLayoutPanelInsert1";
      this.flowLayoutPanelInsert1.Size = new System.Drawing.Size(194, 86);
      this.flowLayoutPanelInsert1.TabIndex = 0;
      // 
      // toolStripInsertTable
      // 
      this.toolStripInsertTable.BackColor = System.Drawing.SystemColors.ControlLightLight;
      this.toolStripInsertTable.Dock = System.Windows.Forms.DockStyle.None;
      this.toolStripInsertTable.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
      this.toolStripInsertTable.ImageScalingSize = new System.Drawing.Size(20, 20);
      this.toolStripInsertTable.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripDropDownButtonTable});
      this.toolStripInsertTable.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow;
      this.toolStripInsertTable.Location = new System.Drawing.Point(0, 0);
      this.toolStripInsertTable.Name = "toolStripInsertTable";
      this.toolStripInsertTable.Padding = new System.Windows.Forms.Padding(0, 0, 2, 0);
      this.toolStripInsertTable.Size = new System.Drawing.Size(54, 75);
      this.toolStripInsertTable.TabIndex = 0;
      // 
      // toolStripDropDownButtonTable
      // 
      this.toolStripDropDownButtonTable.DropDownDirection = System.Windows.Forms.ToolStripDropDownDirection.BelowRight;
      this.toolStripDropDownButtonTable.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.firstToolStripMenuItem});
      this.toolStripDropDownButtonTable.Image = global::OutlookTemplateDesigner.Properties.Resources.table_48;
      this.toolStripDropDownButtonTable.ImageAlign = System.Drawing.ContentAlignment.TopCenter;
      this.toolStripDropDownButtonTable.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripDropDownButtonTable.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripDropDownButtonTable.Margin = new System.Windows.Forms.Padding(0, 1, 0, 0);
      this.toolStripDropDownButtonTable.Name = "toolStripDropDownButtonTable";
      this.toolStripDropDownButtonTable.ShowDropDownArrow = false;
      this.toolStripDropDownButtonTable.Size = new System.Drawing.Size(51, 72);
      this.toolStripDropDownButtonTable.Text = "Table";
      this.toolStripDropDownButtonTable.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
      this.toolStripDropDownButtonTable.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
      this.toolStripDropDownButtonTable.ToolTipText = "Add a table";
      // 
      // firstToolStripMenuItem
      // 
      this.firstToolStripMenuItem.Name = "firstToolStripMenuItem";
      this.firstToolStripMenuItem.Size = new System.Drawing.Size(117, 26);
      this.firstToolStripMenuItem.Text = "first";
      // 
      // toolStripInsert
      // 
      this.toolStripInsert.BackColor = System.Drawing.SystemColors.ControlLightLight;
      this.toolStripInsert.GripMargin = new System.Windows.Forms.Padding(0);
      this.toolStripInsert.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
      this.toolStripInsert.ImageScalingSize = new System.Drawing.Size(20, 20);
      this.toolStripInsert.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonInsertImage,
            this.toolStripButtonInsertLine});
      this.toolStripInsert.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow;
      this.toolStripInsert.Location = new System.Drawing.Point(54, 0);
      this.toolStripInsert.Name = "toolStripInsert";
      this.toolStripInsert.Padding = new System.Windows.Forms.Padding(0, 0, 2, 0);
      this.toolStripInsert.Size = new System.Drawing.Size(140, 64);
      this.toolStripInsert.TabIndex = 0;
      // 
      // toolStripButtonInsertImage
      // 
      this.toolStripButtonInsertImage.Image = global::OutlookTemplateDesigner.Properties.Resources.type_image_24;
      this.toolStripButtonInsertImage.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
      this.toolStripButtonInsertImage.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonInsertImage.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonInsertImage.Name = "toolStripButtonInsertImage";
      this.toolStripButtonInsertImage.Size = new System.Drawing.Size(137, 28);
      this.toolStripButtonInsertImage.Tag = "InsertImage";
      this.toolStripButtonInsertImage.Text = "Image";
      this.toolStripButtonInsertImage.ToolTipText = "Add an image";
      this.toolStripButtonInsertImage.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // toolStripButtonInsertLine
      // 
      this.toolStripButtonInsertLine.Image = global::OutlookTemplateDesigner.Properties.Resources.lhorizontal_line_24;
      this.toolStripButtonInsertLine.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonInsertLine.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonInsertLine.Name = "toolStripButtonInsertLine";
      this.toolStripButtonInsertLine.Size = new System.Drawing.Size(137, 28);
      this.toolStripButtonInsertLine.Tag = "InsertHorizontalRule";
      this.toolStripButtonInsertLine.Text = "Horizontal Line";
      this.toolStripButtonInsertLine.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // toolStripInsertSignature
      // 
      this.toolStripInsertSignature.BackColor = System.Drawing.SystemColors.ControlLightLight;
      this.toolStripInsertSignature.Dock = System.Windows.Forms.DockStyle.None;
      this.toolStripInsertSignature.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
      this.toolStripInsertSignature.ImageScalingSize = new System.Drawing.Size(20, 20);
      this.toolStripInsertSignature.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripDropDownButtonSignature});
      this.toolStripInsertSignature.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow;
      this.toolStripInsertSignature.Location = new System.Drawing.Point(0, 75);
      this.toolStripInsertSignature.Name = "toolStripInsertSignature";
      this.toolStripInsertSignature.Padding = new System.Windows.Forms.Padding(0, 0, 2, 0);
      this.toolStripInsertSignature.Size = new System.Drawing.Size(78, 77);
      this.toolStripInsertSignature.TabIndex = 0;
      // 
      // toolStripDropDownButtonSignature
      // 
      this.toolStripDropDownButtonSignature.DropDownDirection = System.Windows.Forms.ToolStripDropDownDirection.BelowRight;
      this.toolStripDropDownButtonSignature.Image = global::OutlookTemplateDesigner.Properties.Resources.control_signature_48;
      this.toolStripDropDownButtonSignature.ImageAlign = System.Drawing.ContentAlignment.TopCenter;
      this.toolStripDropDownButtonSignature.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripDropDownButtonSignature.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripDropDownButtonSignature.Name = "toolStripDropDownButtonSignature";
      this.toolStripDropDownButtonSignature.ShowDropDownArrow = false;
      this.toolStripDropDownButtonSignature.Size = new System.Drawing.Size(75, 72);
      this.toolStripDropDownButtonSignature.Text = "Signature";
      this.toolStripDropDownButtonSignature.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
      this.toolStripDropDownButtonSignature.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
      this.toolStripDropDownButtonSignature.ToolTipText = "Add a signature";
      // 
      // flowLayoutPanelInsert2
      // 
      this.flowLayoutPanelInsert2.AutoSize = true;
      this.flowLayoutPanelInsert2.Controls.Add(this.toolStripLinks);
      this.flowLayoutPanelInsert2.Location = new System.Drawing.Point(794, 3);
      this.flowLayoutPanelInsert2.Margin = new System.Windows.Forms.Padding(3, 3, 0, 0);
      this.flowLayoutPanelInsert2.Name = "flowLayoutPanelInsert2";
      this.flowLayoutPanelInsert2.Size = new System.Drawing.Size(102, 86);
      this.flowLayoutPanelInsert2.TabIndex = 1;
      // 
      // toolStripLinks
      // 
      this.toolStripLinks.BackColor = System.Drawing.SystemColors.ControlLightLight;
      this.toolStripLinks.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
      this.toolStripLinks.ImageScalingSize = new System.Drawing.Size(20, 20);
      this.toolStripLinks.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripSplitButtonHyperlink,
            this.toolStripButtonRemoveLink,
            this.toolStripButtonInsertBookmark});
      this.toolStripLinks.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow;
      this.toolStripLinks.Location = new System.Drawing.Point(0, 0);
      this.toolStripLinks.Name = "toolStripLinks";
      this.toolStripLinks.Padding = new System.Windows.Forms.Padding(0, 0, 2, 0);
      this.toolStripLinks.Size = new System.Drawing.Size(123, 95);
      this.toolStripLinks.TabIndex = 13;
      // 
      // toolStripSplitButtonHyperlink
      // 
      this.toolStripSplitButtonHyperlink.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItemHyperlink,
            this.toolStripMenuItemLocal,
            this.toolStripMenuItemToBookmark});
      this.toolStripSplitButtonHyperlink.Image = global::OutlookTemplateDesigner.Properties.Resources.link_24;
      this.toolStripSplitButtonHyperlink.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
      this.toolStripSplitButtonHyperlink.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripSplitButtonHyperlink.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripSplitButtonHyperlink.Name = "toolStripSplitButtonHyperlink";
      this.toolStripSplitButtonHyperlink.Size = new System.Drawing.Size(120, 28);
      this.toolStripSplitButtonHyperlink.Text = "Link";
      this.toolStripSplitButtonHyperlink.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
      this.toolStripSplitButtonHyperlink.ToolTipText = "Add a link";
      this.toolStripSplitButtonHyperlink.DropDownOpening += new System.EventHandler(this.ToolStripSplitButtonHyperlink_DropDownOpening);
      // 
      // toolStripMenuItemHyperlink
      // 
      this.toolStripMenuItemHyperlink.Image = global::OutlookTemplateDesigner.Properties.Resources.link_24;
      this.toolStripMenuItemHyperlink.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
      this.toolStripMenuItemHyperlink.Name = "toolStripMenuItemHyperlink";
      this.toolStripMenuItemHyperlink.Size = new System.Drawing.Size(179, 26);
      this.toolStripMenuItemHyperlink.Tag = "CreateLink";
      this.toolStripMenuItemHyperlink.Text = "Hyperlink";
      this.toolStripMenuItemHyperlink.Click += new System.EventHandler(this.ToolstripMenuItem_Click);
      // 
      // toolStripMenuItemLocal
      // 
      this.toolStripMenuItemLocal.Name = "toolStripMenuItemLocal";
      this.toolStripMenuItemLocal.Size = new System.Drawing.Size(179, 26);
      this.toolStripMenuItemLocal.Tag = "CreateLinkLocal";
      this.toolStripMenuItemLocal.Text = "Local";
      this.toolStripMenuItemLocal.Click += new System.EventHandler(this.ToolstripMenuItem_Click);
      // 
      // toolStripMenuItemToBookmark
      // 
      this.toolStripMenuItemToBookmark.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripSeparator3});
      this.toolStripMenuItemToBookmark.Name = "toolStripMenuItemToBookmark";
      this.toolStripMenuItemToBookmark.Size = new System.Drawing.Size(179, 26);
      this.toolStripMenuItemToBookmark.Text = "To Bookmark";
      // 
      // toolStripSeparator3
      // 
      this.toolStripSeparator3.Name = "toolStripSeparator3";
      this.toolStripSeparator3.Size = new System.Drawing.Size(71, 6);
      // 
      // toolStripButtonRemoveLink
      // 
      this.toolStripButtonRemoveLink.Image = global::OutlookTemplateDesigner.Properties.Resources.link_broken_24;
      this.toolStripButtonRemoveLink.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
      this.toolStripButtonRemoveLink.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonRemoveLink.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonRemoveLink.Name = "toolStripButtonRemoveLink";
      this.toolStripButtonRemoveLink.Size = new System.Drawing.Size(120, 28);
      this.toolStripButtonRemoveLink.Tag = "Unlink";
      this.toolStripButtonRemoveLink.Text = "Remove Link";
      this.toolStripButtonRemoveLink.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // toolStripButtonInsertBookmark
      // 
      this.toolStripButtonInsertBookmark.Image = global::OutlookTemplateDesigner.Properties.Resources.bookmark_24;
      this.toolStripButtonInsertBookmark.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
      this.toolStripButtonInsertBookmark.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonInsertBookmark.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonInsertBookmark.Name = "toolStripButtonInsertBookmark";
      this.toolStripButtonInsertBookmark.Size = new System.Drawing.Size(120, 28);
      this.toolStripButtonInsertBookmark.Tag = "CreateBookmark";
      this.toolStripButtonInsertBookmark.Text = "Bookmark";
      this.toolStripButtonInsertBookmark.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // toolStripQuick
      // 
      this.toolStripQuick.BackColor = System.Drawing.SystemColors.ControlLightLight;
      this.toolStripQuick.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
      this.toolStripQuick.ImageScalingSize = new System.Drawing.Size(20, 20);
      this.toolStripQuick.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonUndo,
            this.toolStripButtonRedo,
            this.toolStripButtonSave});
      this.toolStripQuick.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow;
      this.toolStripQuick.Location = new System.Drawing.Point(0, 0);
      this.toolStripQuick.Name = "toolStripQuick";
      this.toolStripQuick.Padding = new System.Windows.Forms.Padding(0);
      this.toolStripQuick.Size = new System.Drawing.Size(30, 87);
      this.toolStripQuick.TabIndex = 16;
      // 
      // toolStripButtonUndo
      // 
      this.toolStripButtonUndo.AutoSize = false;
      this.toolStripButtonUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripButtonUndo.Image = global::OutlookTemplateDesigner.Properties.Resources.command_undo_2_24;
      this.toolStripButtonUndo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonUndo.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonUndo.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
      this.toolStripButtonUndo.Name = "toolStripButtonUndo";
      this.toolStripButtonUndo.Size = new System.Drawing.Size(27, 26);
      this.toolStripButtonUndo.Tag = "Undo";
      this.toolStripButtonUndo.Text = "Undo";
      this.toolStripButtonUndo.ToolTipText = "Undo last action";
      this.toolStripButtonUndo.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // toolStripButtonRedo
      // 
      this.toolStripButtonRedo.AutoSize = false;
      this.toolStripButtonRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripButtonRedo.Image = global::OutlookTemplateDesigner.Properties.Resources.command_redo_2_24;
      this.toolStripButtonRedo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonRedo.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonRedo.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
      this.toolStripButtonRedo.Name = "toolStripButtonRedo";
      this.toolStripButtonRedo.Size = new System.Drawing.Size(27, 26);
      this.toolStripButtonRedo.Tag = "Redo";
      this.toolStripButtonRedo.Text = "Redo";
      this.toolStripButtonRedo.ToolTipText = "Repeat last action";
      this.toolStripButtonRedo.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // toolStripButtonSave
      // 
      this.toolStripButtonSave.AutoSize = false;
      this.toolStripButtonSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripButtonSave.Image = global::OutlookTemplateDesigner.Properties.Resources.save_24;
      this.toolStripButtonSave.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonSave.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonSave.Name = "toolStripButtonSave";
      this.toolStripButtonSave.Size = new System.Drawing.Size(27, 26);
      this.toolStripButtonSave.Tag = "Save";
      this.toolStripButtonSave.Text = "Save";
      this.toolStripButtonSave.ToolTipText = "Save";
      this.toolStripButtonSave.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // flowLayoutPanelStyles
      // 
      this.flowLayoutPanelStyles.Controls.Add(this.toolStripStyle);
      this.flowLayoutPanelStyles.Dock = System.Windows.Forms.DockStyle.Fill;
      this.flowLayoutPanelStyles.Location = new System.Drawing.Point(901, 3);
      this.flowLayoutPanelStyles.Margin = new System.Windows.Forms.Padding(3, 3, 0, 0);
      this.flowLayoutPanelStyles.Name = "flowLayoutPanelStyles";
      this.flowLayoutPanelStyles.Size = new System.Drawing.Size(59, 86);
      this.flowLayoutPanelStyles.TabIndex = 19;
      // 
      // toolStripStyle
      // 
      this.toolStripStyle.BackColor = System.Drawing.SystemColors.ControlLightLight;
      this.toolStripStyle.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
      this.toolStripStyle.ImageScalingSize = new System.Drawing.Size(20, 20);
      this.toolStripStyle.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripDropDownButtonStyle});
      this.toolStripStyle.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow;
      this.toolStripStyle.Location = new System.Drawing.Point(3, 0);
      this.toolStripStyle.Margin = new System.Windows.Forms.Padding(3, 0, 0, 0);
      this.toolStripStyle.Name = "toolStripStyle";
      this.toolStripStyle.Padding = new System.Windows.Forms.Padding(0, 0, 2, 0);
      this.toolStripStyle.Size = new System.Drawing.Size(54, 75);
      this.toolStripStyle.TabIndex = 0;
      // 
      // toolStripDropDownButtonStyle
      // 
      this.toolStripDropDownButtonStyle.DropDownDirection = System.Windows.Forms.ToolStripDropDownDirection.BelowRight;
      this.toolStripDropDownButtonStyle.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItemNormal,
            this.toolStripMenuItemH1,
            this.toolStripMenuItemH2,
            this.toolStripMenuItemH3,
            this.toolStripMenuItemH4});
      this.toolStripDropDownButtonStyle.Image = global::OutlookTemplateDesigner.Properties.Resources.styles_48;
      this.toolStripDropDownButtonStyle.ImageAlign = System.Drawing.ContentAlignment.TopCenter;
      this.toolStripDropDownButtonStyle.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripDropDownButtonStyle.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripDropDownButtonStyle.Margin = new System.Windows.Forms.Padding(0, 1, 0, 0);
      this.toolStripDropDownButtonStyle.Name = "toolStripDropDownButtonStyle";
      this.toolStripDropDownButtonStyle.ShowDropDownArrow = false;
      this.toolStripDropDownButtonStyle.Size = new System.Drawing.Size(51, 72);
      this.toolStripDropDownButtonStyle.Text = "Style";
      this.toolStripDropDownButtonStyle.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
      this.toolStripDropDownButtonStyle.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
      this.toolStripDropDownButtonStyle.ToolTipText = "Change style";
      this.toolStripDropDownButtonStyle.DropDownOpening += new System.EventHandler(this.toolStripDropDownButtonStyle_DropDownOpening);
      // 
      // toolStripMenuItemNormal
      // 
      this.toolStripMenuItemNormal.Name = "toolStripMenuItemNormal";
      this.toolStripMenuItemNormal.Size = new System.Drawing.Size(300, 58);
      this.toolStripMenuItemNormal.Tag = "P";
      this.toolStripMenuItemNormal.Text = "Normal text";
      this.toolStripMenuItemNormal.Click += new System.EventHandler(this.Heading_Click);
      // 
      // toolStripMenuItemH1
      // 
      this.toolStripMenuItemH1.Font = new System.Drawing.Font("Segoe UI", 24F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
      this.toolStripMenuItemH1.Name = "toolStripMenuItemH1";
      this.toolStripMenuItemH1.Size = new System.Drawing.Size(300, 58);
      this.toolStripMenuItemH1.Tag = "H1";
      this.toolStripMenuItemH1.Text = "Heading 1";
      this.toolStripMenuItemH1.Click += new System.EventHandler(this.Heading_Click);
      // 
      // toolStripMenuItemH2
      // 
      this.toolStripMenuItemH2.Font = new System.Drawing.Font("Segoe UI", 18F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
      this.toolStripMenuItemH2.Name = "toolStripMenuItemH2";
      this.toolStripMenuItemH2.Size = new System.Drawing.Size(300, 58);
      this.toolStripMenuItemH2.Tag = "H2";
      this.toolStripMenuItemH2.Text = "Heading 2";
      this.toolStripMenuItemH2.Click += new System.EventHandler(this.Heading_Click);
      // 
      // toolStripMenuItemH3
      // 
      this.toolStripMenuItemH3.Font = new System.Drawing.Font("Segoe UI", 13.8F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
      this.toolStripMenuItemH3.Name = "toolStripMenuItemH3";
      this.toolStripMenuItemH3.Size = new System.Drawing.Size(300, 58);
      this.toolStripMenuItemH3.Tag = "H3";
      this.toolStripMenuItemH3.Text = "Heading 3";
      this.toolStripMenuItemH3.Click += new System.EventHandler(this.Heading_Click);
      // 
      // toolStripMenuItemH4
      // 
      this.toolStripMenuItemH4.Font = new System.Drawing.Font("Segoe UI", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
      this.toolStripMenuItemH4.Name = "toolStripMenuItemH4";
      this.toolStripMenuItemH4.Size = new System.Drawing.Size(300, 58);
      this.toolStripMenuItemH4.Tag = "H4";
      this.toolStripMenuItemH4.Text = "Heading 4";
      this.toolStripMenuItemH4.Click += new System.EventHandler(this.Heading_Click);
      // 
      // flowLayoutPanelEditing
      // 
      this.flowLayoutPanelEditing.Controls.Add(this.toolStripEditing);
      this.flowLayoutPanelEditing.Dock = System.Windows.Forms.DockStyle.Fill;
      this.flowLayoutPanelEditing.Location = new System.Drawing.Point(965, 3);
      this.flowLayoutPanelEditing.Margin = new System.Windows.Forms.Padding(3, 3, 0, 0);
      this.flowLayoutPanelEditing.Name = "flowLayoutPanelEditing";
      this.flowLayoutPanelEditing.Size = new System.Drawing.Size(87, 86);
      this.flowLayoutPanelEditing.TabIndex = 22;
      // 
      // toolStripEditing
      // 
      this.toolStripEditing.BackColor = System.Drawing.SystemColors.ControlLightLight;
      this.toolStripEditing.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
      this.toolStripEditing.ImageScalingSize = new System.Drawing.Size(20, 20);
      this.toolStripEditing.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonFind,
            this.toolStripButtonReplace,
            this.toolStripButtonSelectAll});
      this.toolStripEditing.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow;
      this.toolStripEditing.Location = new System.Drawing.Point(3, 0);
      this.toolStripEditing.Margin = new System.Windows.Forms.Padding(3, 0, 0, 0);
      this.toolStripEditing.Name = "toolStripEditing";
      this.toolStripEditing.Padding = new System.Windows.Forms.Padding(0, 0, 2, 0);
      this.toolStripEditing.Size = new System.Drawing.Size(101, 95);
      this.toolStripEditing.TabIndex = 0;
      // 
      // toolStripButtonFind
      // 
      this.toolStripButtonFind.Image = global::OutlookTemplateDesigner.Properties.Resources.find_24;
      this.toolStripButtonFind.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
      this.toolStripButtonFind.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonFind.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonFind.Name = "toolStripButtonFind";
      this.toolStripButtonFind.Size = new System.Drawing.Size(98, 28);
      this.toolStripButtonFind.Tag = "Find";
      this.toolStripButtonFind.Text = "Find";
      this.toolStripButtonFind.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // toolStripButtonReplace
      // 
      this.toolStripButtonReplace.Image = global::OutlookTemplateDesigner.Properties.Resources.replace_24;
      this.toolStripButtonReplace.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
      this.toolStripButtonReplace.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonReplace.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonReplace.Name = "toolStripButtonReplace";
      this.toolStripButtonReplace.Size = new System.Drawing.Size(98, 28);
      this.toolStripButtonReplace.Tag = "Replace";
      this.toolStripButtonReplace.Text = "Replace";
      this.toolStripButtonReplace.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // toolStripButtonSelectAll
      // 
      this.toolStripButtonSelectAll.Image = global::OutlookTemplateDesigner.Properties.Resources.select_all_24;
      this.toolStripButtonSelectAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
      this.toolStripButtonSelectAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonSelectAll.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonSelectAll.Name = "toolStripButtonSelectAll";
      this.toolStripButtonSelectAll.Size = new System.Drawing.Size(98, 28);
      this.toolStripButtonSelectAll.Tag = "SelectAll";
      this.toolStripButtonSelectAll.Text = "Select All";
      this.toolStripButtonSelectAll.Click += new System.EventHandler(this.ToolbarButton_Click);
      // 
      // flowLayoutPanelView
      // 
      this.flowLayoutPanelView.Controls.Add(this.toolStripView);
      this.flowLayoutPanelView.Dock = System.Windows.Forms.DockStyle.Fill;
      this.flowLayoutPanelView.Location = new System.Drawing.Point(1057, 3);
      this.flowLayoutPanelView.Margin = new System.Windows.Forms.Padding(3, 3, 0, 0);
      this.flowLayoutPanelView.Name = "flowLayoutPanelView";
      this.flowLayoutPanelView.Size = new System.Drawing.Size(55, 86);
      this.flowLayoutPanelView.TabIndex = 22;
      // 
      // toolStripView
      // 
      this.toolStripView.BackColor = System.Drawing.SystemColors.ControlLightLight;
      this.toolStripView.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
      this.toolStripView.ImageScalingSize = new System.Drawing.Size(20, 20);
      this.toolStripView.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonViewHTML});
      this.toolStripView.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow;
      this.toolStripView.Location = new System.Drawing.Point(3, 0);
      this.toolStripView.Margin = new System.Windows.Forms.Padding(3, 0, 0, 0);
      this.toolStripView.Name = "toolStripView";
      this.toolStripView.Padding = new System.Windows.Forms.Padding(0, 0, 2, 0);
      this.toolStripView.Size = new System.Drawing.Size(54, 55);
      this.toolStripView.TabIndex = 0;
      // 
      // toolStripButtonViewHTML
      // 
      this.toolStripButtonViewHTML.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolStripButtonViewHTML.Image = global::OutlookTemplateDesigner.Properties.Resources.html_48;
      this.toolStripButtonViewHTML.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.toolStripButtonViewHTML.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonViewHTML.Margin = new System.Windows.Forms.Padding(0, 1, 0, 0);
      this.toolStripButtonViewHTML.Name = "toolStripButtonViewHTML";
      this.toolStripButtonViewHTML.Size = new System.Drawing.Size(51, 52);
      this.toolStripButtonViewHTML.Tag = "ViewHTML";
      this.toolStripButtonViewHTML.Text = "View HTML";
      this.toolStripButtonViewHTML.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
      this.toolStripButtonViewHTML.ToolTipText = "View HTML";
      this.toolStripButtonViewHTML.Click += new System.EventHandler(this.ViewModeChanged);
      // 
      // splitContainer
      // 
      this.splitContainer.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.splitContainer.Location = new System.Drawing.Point(0, 102);
      this.splitContainer.Margin = new System.Windows.Forms.Padding(2);
      this.splitContainer.Name = "splitContainer";
      // 
      // splitContainer.Panel1
      // 
      this.splitContainer.Panel1.Controls.Add(this.HtmlEditor);
      this.splitContainer.Panel1.Controls.Add(this.textBoxHTML);
      // 
      // splitContainer.Panel2
      // 
      this.splitContainer.Panel2.Controls.Add(this.ObjectTree);
      this.splitContainer.Size = new System.Drawing.Size(1037, 389);
      this.splitContainer.SplitterDistance = 741;
      this.splitContainer.SplitterWidth = 3;
      this.splitContainer.TabIndex = 1;
      // 
      // HtmlEditor
      // 
      this.HtmlEditor.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
      this.HtmlEditor.BodyInnerHTML = null;
      this.HtmlEditor.BodyInnerText = null;
      this.HtmlEditor.Dock = System.Windows.Forms.DockStyle.Fill;
      this.HtmlEditor.EnterToBR = false;
      this.HtmlEditor.FontSize = FontSize.Seven;
      this.HtmlEditor.Location = new System.Drawing.Point(0, 0);
      this.HtmlEditor.Margin = new System.Windows.Forms.Padding(4);
      this.HtmlEditor.Name = "HtmlEditor";
      this.HtmlEditor.ShowStatusBar = false;
      this.HtmlEditor.ShowToolBar = false;
      this.HtmlEditor.ShowWb = true;
      this.HtmlEditor.Size = new System.Drawing.Size(741, 389);
      this.HtmlEditor.TabIndex = 0;
      this.HtmlEditor.WebBrowserShortcutsEnabled = true;
      // 
      // textBoxHTML
      // 
      this.textBoxHTML.AutoCompleteBracketsList = new char[] {
        '(',
        ')',
        '{',
        '}',
        '[',
        ']',
        '\"',
        '\"',
        '\'',
        '\''};
      this.textBoxHTML.AutoIndentCharsPatterns = "";
      this.textBoxHTML.AutoScrollMinSize = new System.Drawing.Size(2, 18);
      this.textBoxHTML.BackBrush = null;
      this.textBoxHTML.CharHeight = 18;
      this.textBoxHTML.CharWidth = 10;
      this.textBoxHTML.CommentPrefix = null;
      this.textBoxHTML.Cursor = System.Windows.Forms.Cursors.IBeam;
      this.textBoxHTML.DefaultMarkerSize = 8;
      this.textBoxHTML.DisabledColor = System.Drawing.Color.FromArgb(100, 180, 180, 180);
      this.textBoxHTML.Dock = System.Windows.Forms.DockStyle.Fill;
      this.textBoxHTML.Font = new System.Drawing.Font("Courier New", 9.75F);
      this.textBoxHTML.IsReplaceMode = false;
      this.textBoxHTML.Language = FastColoredTextBoxNS.Language.HTML;
      this.textBoxHTML.LeftBracket = '<';
      this.textBoxHTML.LeftBracket2 = '(';
      this.textBoxHTML.Location = new System.Drawing.Point(0, 0);
      this.textBoxHTML.Name = "textBoxHTML";
      this.textBoxHTML.Paddings = new System.Windows.Forms.Padding(0);
      this.textBoxHTML.RightBracket = '>';
      this.textBoxHTML.RightBracket2 = ')';
      this.textBoxHTML.SelectionColor = System.Drawing.Color.FromArgb(60, 0, 0, 255);
      this.textBoxHTML.ServiceColors = ((FastColoredTextBoxNS.ServiceColors)(resources.GetObject("textBoxHTML.ServiceColors")));
      this.textBoxHTML.Size = new System.Drawing.Size(741, 389);
      this.textBoxHTML.TabIndex = 0;
      this.textBoxHTML.Visible = false;
      this.textBoxHTML.Zoom = 100;
      // 
      // ObjectTree
      // 
      this.ObjectTree.AutoScroll = true;
      this.ObjectTree.Dock = System.Windows.Forms.DockStyle.Fill;
      this.ObjectTree.Location = new System.Drawing.Point(0, 0);
      this.ObjectTree.Margin = new System.Windows.Forms.Padding(4);
      this.ObjectTree.Name = "ObjectTree";
      this.ObjectTree.Size = new System.Drawing.Size(293, 389);
      this.ObjectTree.TabIndex = 0;
      // 
      // MainForm
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.ClientSize = new System.Drawing.Size(1037, 491);
      this.Controls.Add(this.tableLayoutPanel);
      this.Controls.Add(this.splitContainer);
      this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
      this.KeyPreview = true;
      this.Margin = new System.Windows.Forms.Padding(2);
      this.Name = "MainForm";
      this.Text = "HTML Editor";
      this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.MainForm_FormClosing);
      this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.MainForm_FormClosed);
      this.Load += new System.EventHandler(this.MainForm_Load);
      this.Shown += new System.EventHandler(this.HtmlEditor_GotFocus);
      this.tableLayoutPanel.ResumeLayout(false);
      this.tableLayoutPanel.PerformLayout();
      this.flowLayoutPanelClipboard.ResumeLayout(false);
      this.flowLayoutPanelClipboard.PerformLayout();
      this.toolStripClipboard1.ResumeLayout(false);
      this.toolStripClipboard1.PerformLayout();
      this.toolStripClipboard2.ResumeLayout(false);
      this.toolStripClipboard2.PerformLayout();
      this.flowLayoutPanelFont0.ResumeLayout(false);
      this.flowLayoutPanelFont0.PerformLayout();
      this.flowLayoutPanelFont1.ResumeLayout(false);
      this.flowLayoutPanelFont1.PerformLayout();
      this.toolStripFont1.ResumeLayout(false);
      this.toolStripFont1.PerformLayout();
      this.flowLayoutPanelFont2.ResumeLayout(false);
      this.flowLayoutPanelFont2.PerformLayout();
      this.toolStripFont2.ResumeLayout(false);
      this.toolStripFont2.PerformLayout();
      this.flowLayoutPanelParagraph0.ResumeLayout(false);
      this.flowLayoutPanelParagraph0.PerformLayout();
      this.flowLayoutPanelParagraph1.ResumeLayout(false);
      this.flowLayoutPanelParagraph1.PerformLayout();
      this.toolStripParagraph1.ResumeLayout(false);
      this.toolStripParagraph1.PerformLayout();
      this.flowLayoutPanelParagraph2.ResumeLayout(false);
      this.flowLayoutPanelParagraph2.PerformLayout();
      this.toolStripParagraph2.ResumeLayout(false);
      this.toolStripParagraph2.PerformLayout();
      this.flowLayoutPanelInsert1.ResumeLayout(false);
      this.flowLayoutPanelInsert1.PerformLayout();
      this.toolStripInsertTable.ResumeLayout(false);
      this.toolStripInsertTable.PerformLayout();
      this.toolStripInsert.ResumeLayout(false);
      this.toolStripInsert.PerformLayout();
      this.toolStripInsertSignature.ResumeLayout(false);
      this.toolStripInsertSignature.PerformLayout();
      this.flowLayoutPanelInsert2.ResumeLayout(false);
      this.flowLayoutPanelInsert2.PerformLayout();
      this.toolStripLinks.ResumeLayout(false);
      this.toolStripLinks.PerformLayout();
      this.toolStripQuick.ResumeLayout(false);
      this.toolStripQuick.PerformLayout();
      this.flowLayoutPanelStyles.ResumeLayout(false);
      this.flowLayoutPanelStyles.PerformLayout();
      this.toolStripStyle.ResumeLayout(false);
      this.toolStripStyle.PerformLayout();
      this.flowLayoutPanelEditing.ResumeLayout(false);
      this.flowLayoutPanelEditing.PerformLayout();
      this.toolStripEditing.ResumeLayout(false);
      this.toolStripEditing.PerformLayout();
      this.flowLayoutPanelView.ResumeLayout(false);
      this.flowLayoutPanelView.PerformLayout();
      this.toolStripView.ResumeLayout(false);
      this.toolStripView.PerformLayout();
      this.splitContainer.Panel1.ResumeLayout(false);
      this.splitContainer.Panel2.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.splitContainer)).EndInit();
      this.splitContainer.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.textBoxHTML)).EndInit();
      this.ResumeLayout(false);

    }

    #endregion

    private System.Windows.Forms.SplitContainer splitContainer;
    internal HtmlEditor HtmlEditor;
    private FastColoredTextBoxNS.FastColoredTextBox textBoxHTML;
    private UserControlObjectTree ObjectTree;
    internal System.Windows.Forms.ToolTip toolTip;
    private System.Windows.Forms.TableLayoutPanel tableLayoutPanel;
    private System.Windows.Forms.Label labelFont;
    private System.Windows.Forms.Label labelClipboard;
    private System.Windows.Forms.FlowLayoutPanel flowLayoutPanelClipboard;
    private System.Windows.Forms.ToolStrip toolStripClipboard1;
    private System.Windows.Forms.ToolStripButton toolStripButtonPaste;
    private System.Windows.Forms.ToolStrip toolStripClipboard2;
    private System.Windows.Forms.ToolStripButton toolStripButtonCut;
    private System.Windows.Forms.ToolStripButton toolStripButtonCopy;
    private System.Windows.Forms.FlowLayoutPanel flowLayoutPanelFont0;
    private System.Windows.Forms.FlowLayoutPanel flowLayoutPanelFont1;
    private FontInfo controlFontInfo;
    private System.Windows.Forms.ToolStrip toolStripFont1;
    private System.Windows.Forms.ToolStripButton toolStripButtonFontIncrease;
    private System.Windows.Forms.ToolStripButton toolStripButtonFontDecrease;
    private System.Windows.Forms.FlowLayoutPanel flowLayoutPanelFont2;
    private System.Windows.Forms.ToolStrip toolStripFont2;
    private System.Windows.Forms.ToolStripButton toolStripButtonFontBold;
    private System.Windows.Forms.ToolStripButton toolStripButtonFontItalic;
    private System.Windows.Forms.ToolStripButton toolStripButtonFontUnderline;
    private System.Windows.Forms.ToolStripButton toolStripButtonFontStrikeThrough;
    private System.Windows.Forms.ToolStripButton toolStripButtonFontSubscript;
    private System.Windows.Forms.ToolStripButton toolStripButtonFontSuperscript;
    private ToolStripColorPicker toolStripColorPickerForeColor;
    private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
    private ToolStripColorPicker toolStripColorPickerBackColor;
    private System.Windows.Forms.Label labelParagraph;
    private System.Windows.Forms.FlowLayoutPanel flowLayoutPanelParagraph0;
    private System.Windows.Forms.FlowLayoutPanel flowLayoutPanelParagraph1;
    private System.Windows.Forms.ToolStrip toolStripParagraph1;
    private System.Windows.Forms.ToolStripButton toolStripButtonJustifyLeft;
    private System.Windows.Forms.ToolStripButton toolStripButtonJustifyCenter;
    private System.Windows.Forms.ToolStripButton toolStripButtonJustifyRight;
    private System.Windows.Forms.ToolStripButton toolStripButtonJustifyFull;
    private System.Windows.Forms.FlowLayoutPanel flowLayoutPanelParagraph2;
    private System.Windows.Forms.ToolStrip toolStripParagraph2;
    private System.Windows.Forms.ToolStripButton toolStripButtonOutdent;
    private System.Windows.Forms.ToolStripButton toolStripButtonIndent;
    private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
    private System.Windows.Forms.ToolStripButton toolStripButtonUnorderedList;
    private System.Windows.Forms.ToolStripButton toolStripButtonOrderedList;
    private System.Windows.Forms.Label labelInsert;
    private System.Windows.Forms.Label labelLinks;
    private System.Windows.Forms.FlowLayoutPanel flowLayoutPanelInsert1;
    private System.Windows.Forms.ToolStrip toolStripInsertTable;
    private System.Windows.Forms.ToolStrip toolStripInsert;
    private System.Windows.Forms.ToolStrip toolStripInsertSignature;
    private System.Windows.Forms.ToolStripDropDownButton toolStripDropDownButtonTable;
    private System.Windows.Forms.ToolStripDropDownButton toolStripDropDownButtonSignature;
    private System.Windows.Forms.ToolStripButton toolStripButtonInsertImage;
    private System.Windows.Forms.FlowLayoutPanel flowLayoutPanelInsert2;
    private System.Windows.Forms.ToolStripMenuItem firstToolStripMenuItem;
    private System.Windows.Forms.ToolStrip toolStripLinks;
    private System.Windows.Forms.ToolStripDropDownButton toolStripSplitButtonHyperlink;
    private System.Windows.Forms.ToolStripButton toolStripButtonRemoveLink;
    private System.Windows.Forms.ToolStripButton toolStripButtonInsertBookmark;
    private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemHyperlink;
    private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemLocal;
    private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemToBookmark;
    private System.Windows.Forms.Label divider0;
    private System.Windows.Forms.Label divider1;
    private System.Windows.Forms.Label divider2;
    private System.Windows.Forms.Label divider3;
    private System.Windows.Forms.Label divider4;
    private System.Windows.Forms.Label divider5;
    private System.Windows.Forms.Label divider6;
    private System.Windows.Forms.Label divider7;
    private System.Windows.Forms.Label divider8;
    private System.Windows.Forms.Label divider_s0;
    private System.Windows.Forms.Label divider_s1;
    private System.Windows.Forms.Label divider_s2;
    private System.Windows.Forms.Label divider_s3;
    private System.Windows.Forms.Label divider_s4;
    private System.Windows.Forms.Label divider_s5;
    private System.Windows.Forms.Label divider_s6;
    private System.Windows.Forms.Label divider_s7;
    private System.Windows.Forms.Label divider_s8;
    private System.Windows.Forms.ToolStrip toolStripQuick;
    private System.Windows.Forms.ToolStripButton toolStripButtonUndo;
    private System.Windows.Forms.ToolStripButton toolStripButtonRedo;
    private System.Windows.Forms.ToolStripButton toolStripButtonSave;
    private System.Windows.Forms.Label labelStyles;
    private System.Windows.Forms.FlowLayoutPanel flowLayoutPanelStyles;
    private System.Windows.Forms.ToolStrip toolStripStyle;
    private System.Windows.Forms.ToolStripDropDownButton toolStripDropDownButtonStyle;
    private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemNormal;
    private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemH1;
    private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemH2;
    private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemH3;
    private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemH4;
    private System.Windows.Forms.Label labelEditing;
    private System.Windows.Forms.FlowLayoutPanel flowLayoutPanelEditing;
    private System.Windows.Forms.ToolStrip toolStripEditing;
    private System.Windows.Forms.Label labelView;
    private System.Windows.Forms.FlowLayoutPanel flowLayoutPanelView;
    private System.Windows.Forms.ToolStrip toolStripView;
    private System.Windows.Forms.ToolStripButton toolStripButtonViewHTML;
    private System.Windows.Forms.ToolStripButton toolStripButtonFind;
    private System.Windows.Forms.ToolStripButton toolStripButtonReplace;
    private System.Windows.Forms.ToolStripButton toolStripButtonSelectAll;
    private System.Windows.Forms.ToolStripSeparator toolStripSeparator4;
    private System.Windows.Forms.ToolStripButton toolStripButtonClear;
    private System.Windows.Forms.ToolStripButton toolStripButtonInsertLine;
    private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
  }
}
