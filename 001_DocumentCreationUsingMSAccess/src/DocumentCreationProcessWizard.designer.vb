Partial Class DocumentCreationProcessWizard
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.PanelSource = New System.Windows.Forms.Panel()
        Me.CheckBoxUseDatasheet = New System.Windows.Forms.CheckBox()
        Me.ListBoxObjects = New System.Windows.Forms.ListBox()
        Me.TabControlAccess = New System.Windows.Forms.TabControl()
        Me.TabPageForm = New System.Windows.Forms.TabPage()
        Me.TabPageTable = New System.Windows.Forms.TabPage()
        Me.TabPageQuery = New System.Windows.Forms.TabPage()
        Me.LabelSource = New System.Windows.Forms.Label()
        Me.ButtonNext = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.PanelCode = New System.Windows.Forms.Panel()
        Me.CheckBoxOpenVBE = New System.Windows.Forms.CheckBox()
        Me.CheckBoxIteration = New System.Windows.Forms.CheckBox()
        Me.LabelInfoCode = New System.Windows.Forms.Label()
        Me.ButtonPrevious = New System.Windows.Forms.Button()
        Me.LabelInfoTemplate = New System.Windows.Forms.Label()
        Me.ButtonEditTemplate = New System.Windows.Forms.Button()
        Me.ComboBoxBasedOn = New System.Windows.Forms.ComboBox()
        Me.ButtonSelectTemplate = New System.Windows.Forms.Button()
        Me.LabelTemplateBasedOn = New System.Windows.Forms.Label()
        Me.ButtonPreview = New System.Windows.Forms.Button()
        Me.LabelInfo = New System.Windows.Forms.Label()
        Me.PanelTemplate = New System.Windows.Forms.Panel()
        Me.TextBoxTemplateFolder = New System.Windows.Forms.TextBox()
        Me.LabelBasedOnExplanation = New System.Windows.Forms.Label()
        Me.CheckBoxMacroEnabled = New System.Windows.Forms.CheckBox()
        Me.LabelTemplateNameExplanatory = New System.Windows.Forms.Label()
        Me.ButtonTemplateFolder = New System.Windows.Forms.Button()
        Me.LabelTemplateFolder = New System.Windows.Forms.Label()
        Me.LabelTemplateName = New System.Windows.Forms.Label()
        Me.TextBoxTemplateName = New System.Windows.Forms.TextBox()
        Me.LabelDivider = New System.Windows.Forms.Label()
        Me.PanelSingleOrMultiple = New System.Windows.Forms.Panel()
        Me.CheckBoxSelected = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAll = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSingle = New System.Windows.Forms.CheckBox()
        Me.LabelInfoPageSingleOrMultiple = New System.Windows.Forms.Label()
        Me.PanelSingleRecord = New System.Windows.Forms.Panel()
        Me.LabelCreateMacroExplanationSingle = New System.Windows.Forms.Label()
        Me.CheckBoxCreateMacroSingle = New System.Windows.Forms.CheckBox()
        Me.LabelFriendlyExplanationSingle = New System.Windows.Forms.Label()
        Me.LabelFriendlyNameSingleRecord = New System.Windows.Forms.Label()
        Me.LabelProcedureNameSingleRecord = New System.Windows.Forms.Label()
        Me.TextBoxFriendlyNameSingleRecord = New System.Windows.Forms.TextBox()
        Me.TextBoxProcedureNameSingleRecord = New System.Windows.Forms.TextBox()
        Me.LabelInfoPageSingle = New System.Windows.Forms.Label()
        Me.PanelAllRecords = New System.Windows.Forms.Panel()
        Me.CheckBoxCreateMacroAll = New System.Windows.Forms.CheckBox()
        Me.LabelFriendlyExplanationAll = New System.Windows.Forms.Label()
        Me.LabelFriendlyNameAllRecords = New System.Windows.Forms.Label()
        Me.LabelProcedureNameAllRecords = New System.Windows.Forms.Label()
        Me.TextBoxFriendlyNameAllRecords = New System.Windows.Forms.TextBox()
        Me.TextBoxProcedureNameAllRecords = New System.Windows.Forms.TextBox()
        Me.LabelInfoPageAllRecords = New System.Windows.Forms.Label()
        Me.LabelCreateMacroExplanationAll = New System.Windows.Forms.Label()
        Me.PanelSelectedRecords = New System.Windows.Forms.Panel()
        Me.LabelCreateMacroExplanationSelected = New System.Windows.Forms.Label()
        Me.CheckBoxCreateMacroSelected = New System.Windows.Forms.CheckBox()
        Me.LabelFriendlyExplanationSelected = New System.Windows.Forms.Label()
        Me.CheckBoxStartFromButton = New System.Windows.Forms.CheckBox()
        Me.TextboxFriendlyNameSelectedRecords = New System.Windows.Forms.TextBox()
        Me.TextBoxProcedureNameSelectedRecords = New System.Windows.Forms.TextBox()
        Me.LabelInfoPageSelectedRecords = New System.Windows.Forms.Label()
        Me.LabelProcedureNameSelectedRecords = New System.Windows.Forms.Label()
        Me.LabelFriendlyNameSelectedRecords = New System.Windows.Forms.Label()
        Me.LabelDividerTop = New System.Windows.Forms.Label()
        Me.PanelSaveAsChoice = New System.Windows.Forms.Panel()
        Me.CheckBoxRecordDocuments = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSpecifyType = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCloseDocuments = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSpecifyFile = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSpecifyFolder = New System.Windows.Forms.CheckBox()
        Me.CheckBoxOverwriteExisting = New System.Windows.Forms.CheckBox()
        Me.CheckBoxUseSaveAsDialog = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSaveDocuments = New System.Windows.Forms.CheckBox()
        Me.LabelInfoPageSaveAsChoice = New System.Windows.Forms.Label()
        Me.PanelSaveAsNoAutomaticOverwriting = New System.Windows.Forms.Panel()
        Me.RadioButtonUseSaveAsDialog = New System.Windows.Forms.RadioButton()
        Me.LabelAskUser = New System.Windows.Forms.Label()
        Me.RadioButtonAllowReplacing = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSuffixed = New System.Windows.Forms.RadioButton()
        Me.LabelSuffix = New System.Windows.Forms.Label()
        Me.TextBoxSuffix = New System.Windows.Forms.TextBox()
        Me.LabelInfoPageSaveAsNoAutomaticOverwriting = New System.Windows.Forms.Label()
        Me.PanelSpecifyFolder = New System.Windows.Forms.Panel()
        Me.LabelCodeSpecifyFolder = New System.Windows.Forms.Label()
        Me.ButtonAppendDataToFolder = New System.Windows.Forms.Button()
        Me.ListBoxDataToFolder = New System.Windows.Forms.ListBox()
        Me.LabelDataToFolder = New System.Windows.Forms.Label()
        Me.ButtonSelectFolder = New System.Windows.Forms.Button()
        Me.TextBoxCodeSpecifyFolder = New System.Windows.Forms.TextBox()
        Me.LabelInfoPageSpecifyFolder = New System.Windows.Forms.Label()
        Me.PanelSpecifyFilename = New System.Windows.Forms.Panel()
        Me.ButtonAppendDataToFilename = New System.Windows.Forms.Button()
        Me.ListBoxDataToFilename = New System.Windows.Forms.ListBox()
        Me.LabelDataToFilename = New System.Windows.Forms.Label()
        Me.TextBoxCodeSpecifyFilename = New System.Windows.Forms.TextBox()
        Me.LabelCodeSpecifyFilename = New System.Windows.Forms.Label()
        Me.LabelInfoPageSpecifyFilename = New System.Windows.Forms.Label()
        Me.PanelSpecifyType = New System.Windows.Forms.Panel()
        Me.ListBoxSaveAsType = New System.Windows.Forms.ListBox()
        Me.LabelInfoPageSaveAsType = New System.Windows.Forms.Label()
        Me.PanelAdditionalCloseBehaviour = New System.Windows.Forms.Panel()
        Me.CheckBoxOpenExportedDocument = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDeleteIntermediate = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCloseIntermediate = New System.Windows.Forms.CheckBox()
        Me.LabelInfoPageAdditional = New System.Windows.Forms.Label()
        Me.PanelMailRecipients = New System.Windows.Forms.Panel()
        Me.TabControlRecipientsSource = New System.Windows.Forms.TabControl()
        Me.TabPageSource = New System.Windows.Forms.TabPage()
        Me.ListBoxRecipientsSource = New System.Windows.Forms.ListBox()
        Me.TabPageContacts = New System.Windows.Forms.TabPage()
        Me.LabelPleaseWait = New System.Windows.Forms.Label()
        Me.ListBoxContacts = New System.Windows.Forms.ListBox()
        Me.ButtonBCC = New System.Windows.Forms.Button()
        Me.ButtonCC = New System.Windows.Forms.Button()
        Me.ButtonTo = New System.Windows.Forms.Button()
        Me.LabelBCC = New System.Windows.Forms.Label()
        Me.TextBoxBCC = New System.Windows.Forms.TextBox()
        Me.LabelCC = New System.Windows.Forms.Label()
        Me.PanelMailOptions = New System.Windows.Forms.Panel()
        Me.LabelInfoMailOptions = New System.Windows.Forms.Label()
        Me.LabelTo = New System.Windows.Forms.Label()
        Me.TextBoxCC = New System.Windows.Forms.TextBox()
        Me.TextBoxTo = New System.Windows.Forms.TextBox()
        Me.LabelInfoRecipients = New System.Windows.Forms.Label()
        Me.PanelMailSubject = New System.Windows.Forms.Panel()
        Me.ButtonSubjectInsert = New System.Windows.Forms.Button()
        Me.ListBoxSubjectData = New System.Windows.Forms.ListBox()
        Me.LabelSubjectData = New System.Windows.Forms.Label()
        Me.TextBoxSubject = New System.Windows.Forms.TextBox()
        Me.LabelSubjectCode = New System.Windows.Forms.Label()
        Me.LabelInfoSubject = New System.Windows.Forms.Label()
        Me.PanelMailAttachments = New System.Windows.Forms.Panel()
        Me.ButtonRemoveAttachment = New System.Windows.Forms.Button()
        Me.ButtonAddDocumentToAttachment = New System.Windows.Forms.Button()
        Me.ListBoxAttachments = New System.Windows.Forms.ListBox()
        Me.ButtonAddFileToAttachments = New System.Windows.Forms.Button()
        Me.ListBoxProcedures = New System.Windows.Forms.ListBox()
        Me.LabelProcedures = New System.Windows.Forms.Label()
        Me.LabelAttachments = New System.Windows.Forms.Label()
        Me.LabelInfoAttachments = New System.Windows.Forms.Label()
        Me.PanelSource.SuspendLayout()
        Me.TabControlAccess.SuspendLayout()
        Me.PanelCode.SuspendLayout()
        Me.PanelTemplate.SuspendLayout()
        Me.PanelSingleOrMultiple.SuspendLayout()
        Me.PanelSingleRecord.SuspendLayout()
        Me.PanelAllRecords.SuspendLayout()
        Me.PanelSelectedRecords.SuspendLayout()
        Me.PanelSaveAsChoice.SuspendLayout()
        Me.PanelSaveAsNoAutomaticOverwriting.SuspendLayout()
        Me.PanelSpecifyFolder.SuspendLayout()
        Me.PanelSpecifyFilename.SuspendLayout()
        Me.PanelSpecifyType.SuspendLayout()
        Me.PanelAdditionalCloseBehaviour.SuspendLayout()
        Me.PanelMailRecipients.SuspendLayout()
        Me.TabControlRecipientsSource.SuspendLayout()
        Me.TabPageSource.SuspendLayout()
        Me.TabPageContacts.SuspendLayout()
        Me.PanelMailOptions.SuspendLayout()
        Me.PanelMailSubject.SuspendLayout()
        Me.PanelMailAttachments.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelSource
        '
        Me.PanelSource.Controls.Add(Me.CheckBoxUseDatasheet)
        Me.PanelSource.Controls.Add(Me.ListBoxObjects)
        Me.PanelSource.Controls.Add(Me.TabControlAccess)
        Me.PanelSource.Controls.Add(Me.LabelSource)
        Me.PanelSource.Location = New System.Drawing.Point(12, 12)
        Me.PanelSource.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelSource.Name = "PanelSource"
        Me.PanelSource.Size = New System.Drawing.Size(528, 408)
        Me.PanelSource.TabIndex = 1
        Me.PanelSource.Visible = False
        '
        'CheckBoxUseDatasheet
        '
        Me.CheckBoxUseDatasheet.AutoSize = True
        Me.CheckBoxUseDatasheet.Checked = True
        Me.CheckBoxUseDatasheet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxUseDatasheet.Location = New System.Drawing.Point(24, 381)
        Me.CheckBoxUseDatasheet.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBoxUseDatasheet.Name = "CheckBoxUseDatasheet"
        Me.CheckBoxUseDatasheet.Size = New System.Drawing.Size(143, 24)
        Me.CheckBoxUseDatasheet.TabIndex = 6
        Me.CheckBoxUseDatasheet.Text = "Use &Datasheet"
        Me.CheckBoxUseDatasheet.UseVisualStyleBackColor = True
        '
        'ListBoxObjects
        '
        Me.ListBoxObjects.FormattingEnabled = True
        Me.ListBoxObjects.ItemHeight = 20
        Me.ListBoxObjects.Location = New System.Drawing.Point(21, 88)
        Me.ListBoxObjects.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ListBoxObjects.Name = "ListBoxObjects"
        Me.ListBoxObjects.Size = New System.Drawing.Size(487, 284)
        Me.ListBoxObjects.TabIndex = 5
        '
        'TabControlAccess
        '
        Me.TabControlAccess.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.TabControlAccess.Controls.Add(Me.TabPageForm)
        Me.TabControlAccess.Controls.Add(Me.TabPageTable)
        Me.TabControlAccess.Controls.Add(Me.TabPageQuery)
        Me.TabControlAccess.ItemSize = New System.Drawing.Size(66, 30)
        Me.TabControlAccess.Location = New System.Drawing.Point(18, 58)
        Me.TabControlAccess.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabControlAccess.Name = "TabControlAccess"
        Me.TabControlAccess.SelectedIndex = 0
        Me.TabControlAccess.Size = New System.Drawing.Size(500, 308)
        Me.TabControlAccess.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControlAccess.TabIndex = 0
        '
        'TabPageForm
        '
        Me.TabPageForm.Location = New System.Drawing.Point(4, 34)
        Me.TabPageForm.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabPageForm.Name = "TabPageForm"
        Me.TabPageForm.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabPageForm.Size = New System.Drawing.Size(492, 270)
        Me.TabPageForm.TabIndex = 0
        Me.TabPageForm.Text = "Form"
        Me.TabPageForm.UseVisualStyleBackColor = True
        '
        'TabPageTable
        '
        Me.TabPageTable.BackColor = System.Drawing.Color.Transparent
        Me.TabPageTable.Location = New System.Drawing.Point(4, 34)
        Me.TabPageTable.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabPageTable.Name = "TabPageTable"
        Me.TabPageTable.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabPageTable.Size = New System.Drawing.Size(492, 270)
        Me.TabPageTable.TabIndex = 1
        Me.TabPageTable.Text = "Table"
        '
        'TabPageQuery
        '
        Me.TabPageQuery.BackColor = System.Drawing.Color.Transparent
        Me.TabPageQuery.Location = New System.Drawing.Point(4, 34)
        Me.TabPageQuery.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabPageQuery.Name = "TabPageQuery"
        Me.TabPageQuery.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabPageQuery.Size = New System.Drawing.Size(492, 270)
        Me.TabPageQuery.TabIndex = 2
        Me.TabPageQuery.Text = "Query"
        '
        'LabelSource
        '
        Me.LabelSource.AutoSize = True
        Me.LabelSource.Location = New System.Drawing.Point(10, 0)
        Me.LabelSource.Name = "LabelSource"
        Me.LabelSource.Size = New System.Drawing.Size(426, 20)
        Me.LabelSource.TabIndex = 3
        Me.LabelSource.Text = "Specify the source to obtain data to fill new documents with"
        '
        'ButtonNext
        '
        Me.ButtonNext.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButtonNext.Enabled = False
        Me.ButtonNext.Location = New System.Drawing.Point(408, 442)
        Me.ButtonNext.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ButtonNext.Name = "ButtonNext"
        Me.ButtonNext.Size = New System.Drawing.Size(114, 38)
        Me.ButtonNext.TabIndex = 5
        Me.ButtonNext.Text = "Next"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(30, 442)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(114, 38)
        Me.ButtonCancel.TabIndex = 3
        Me.ButtonCancel.Text = "Cancel"
        '
        'PanelCode
        '
        Me.PanelCode.Controls.Add(Me.CheckBoxOpenVBE)
        Me.PanelCode.Controls.Add(Me.CheckBoxIteration)
        Me.PanelCode.Controls.Add(Me.LabelInfoCode)
        Me.PanelCode.Location = New System.Drawing.Point(12, 12)
        Me.PanelCode.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelCode.Name = "PanelCode"
        Me.PanelCode.Size = New System.Drawing.Size(528, 408)
        Me.PanelCode.TabIndex = 3
        '
        'CheckBoxOpenVBE
        '
        Me.CheckBoxOpenVBE.AutoSize = True
        Me.CheckBoxOpenVBE.Location = New System.Drawing.Point(12, 75)
        Me.CheckBoxOpenVBE.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBoxOpenVBE.Name = "CheckBoxOpenVBE"
        Me.CheckBoxOpenVBE.Size = New System.Drawing.Size(348, 24)
        Me.CheckBoxOpenVBE.TabIndex = 4
        Me.CheckBoxOpenVBE.Text = "Open VBA Editor to see the generated code"
        Me.CheckBoxOpenVBE.UseVisualStyleBackColor = True
        '
        'CheckBoxIteration
        '
        Me.CheckBoxIteration.AutoSize = True
        Me.CheckBoxIteration.Location = New System.Drawing.Point(1210, 58)
        Me.CheckBoxIteration.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBoxIteration.Name = "CheckBoxIteration"
        Me.CheckBoxIteration.Size = New System.Drawing.Size(437, 24)
        Me.CheckBoxIteration.TabIndex = 7
        Me.CheckBoxIteration.Text = "Allow to create multiple documents from selected records"
        Me.CheckBoxIteration.UseVisualStyleBackColor = True
        '
        'LabelInfoCode
        '
        Me.LabelInfoCode.Location = New System.Drawing.Point(10, 0)
        Me.LabelInfoCode.Name = "LabelInfoCode"
        Me.LabelInfoCode.Size = New System.Drawing.Size(500, 42)
        Me.LabelInfoCode.TabIndex = 8
        Me.LabelInfoCode.Text = "Generate the VBA code for the selected procedures"
        '
        'ButtonPrevious
        '
        Me.ButtonPrevious.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButtonPrevious.Enabled = False
        Me.ButtonPrevious.Location = New System.Drawing.Point(285, 442)
        Me.ButtonPrevious.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ButtonPrevious.Name = "ButtonPrevious"
        Me.ButtonPrevious.Size = New System.Drawing.Size(114, 38)
        Me.ButtonPrevious.TabIndex = 4
        Me.ButtonPrevious.Text = "Previous "
        '
        'LabelInfoTemplate
        '
        Me.LabelInfoTemplate.Location = New System.Drawing.Point(10, 0)
        Me.LabelInfoTemplate.Name = "LabelInfoTemplate"
        Me.LabelInfoTemplate.Size = New System.Drawing.Size(500, 42)
        Me.LabelInfoTemplate.TabIndex = 0
        Me.LabelInfoTemplate.Text = "Create a new template"
        '
        'ButtonEditTemplate
        '
        Me.ButtonEditTemplate.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButtonEditTemplate.Enabled = False
        Me.ButtonEditTemplate.Location = New System.Drawing.Point(19, 355)
        Me.ButtonEditTemplate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ButtonEditTemplate.Name = "ButtonEditTemplate"
        Me.ButtonEditTemplate.Size = New System.Drawing.Size(114, 38)
        Me.ButtonEditTemplate.TabIndex = 12
        Me.ButtonEditTemplate.Text = "Create"
        '
        'ComboBoxBasedOn
        '
        Me.ComboBoxBasedOn.FormattingEnabled = True
        Me.ComboBoxBasedOn.Location = New System.Drawing.Point(141, 149)
        Me.ComboBoxBasedOn.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ComboBoxBasedOn.Name = "ComboBoxBasedOn"
        Me.ComboBoxBasedOn.Size = New System.Drawing.Size(328, 28)
        Me.ComboBoxBasedOn.TabIndex = 4
        '
        'ButtonSelectTemplate
        '
        Me.ButtonSelectTemplate.Location = New System.Drawing.Point(482, 151)
        Me.ButtonSelectTemplate.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonSelectTemplate.Name = "ButtonSelectTemplate"
        Me.ButtonSelectTemplate.Size = New System.Drawing.Size(32, 31)
        Me.ButtonSelectTemplate.TabIndex = 5
        Me.ButtonSelectTemplate.Text = "..."
        Me.ButtonSelectTemplate.UseVisualStyleBackColor = True
        '
        'LabelTemplateBasedOn
        '
        Me.LabelTemplateBasedOn.AutoSize = True
        Me.LabelTemplateBasedOn.Location = New System.Drawing.Point(12, 151)
        Me.LabelTemplateBasedOn.Name = "LabelTemplateBasedOn"
        Me.LabelTemplateBasedOn.Size = New System.Drawing.Size(101, 20)
        Me.LabelTemplateBasedOn.TabIndex = 3
        Me.LabelTemplateBasedOn.Text = "&Based on file"
        '
        'ButtonPreview
        '
        Me.ButtonPreview.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButtonPreview.Enabled = False
        Me.ButtonPreview.Location = New System.Drawing.Point(141, 355)
        Me.ButtonPreview.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ButtonPreview.Name = "ButtonPreview"
        Me.ButtonPreview.Size = New System.Drawing.Size(114, 38)
        Me.ButtonPreview.TabIndex = 13
        Me.ButtonPreview.Text = "Preview"
        '
        'LabelInfo
        '
        Me.LabelInfo.Location = New System.Drawing.Point(14, 318)
        Me.LabelInfo.Name = "LabelInfo"
        Me.LabelInfo.Size = New System.Drawing.Size(492, 32)
        Me.LabelInfo.TabIndex = 11
        Me.LabelInfo.Visible = False
        '
        'PanelTemplate
        '
        Me.PanelTemplate.Controls.Add(Me.TextBoxTemplateFolder)
        Me.PanelTemplate.Controls.Add(Me.LabelBasedOnExplanation)
        Me.PanelTemplate.Controls.Add(Me.CheckBoxMacroEnabled)
        Me.PanelTemplate.Controls.Add(Me.LabelTemplateNameExplanatory)
        Me.PanelTemplate.Controls.Add(Me.ButtonTemplateFolder)
        Me.PanelTemplate.Controls.Add(Me.LabelTemplateFolder)
        Me.PanelTemplate.Controls.Add(Me.LabelTemplateName)
        Me.PanelTemplate.Controls.Add(Me.TextBoxTemplateName)
        Me.PanelTemplate.Controls.Add(Me.LabelInfo)
        Me.PanelTemplate.Controls.Add(Me.ButtonPreview)
        Me.PanelTemplate.Controls.Add(Me.ButtonSelectTemplate)
        Me.PanelTemplate.Controls.Add(Me.ComboBoxBasedOn)
        Me.PanelTemplate.Controls.Add(Me.ButtonEditTemplate)
        Me.PanelTemplate.Controls.Add(Me.LabelInfoTemplate)
        Me.PanelTemplate.Controls.Add(Me.LabelTemplateBasedOn)
        Me.PanelTemplate.Location = New System.Drawing.Point(12, 12)
        Me.PanelTemplate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelTemplate.Name = "PanelTemplate"
        Me.PanelTemplate.Size = New System.Drawing.Size(528, 408)
        Me.PanelTemplate.TabIndex = 2
        '
        'TextBoxTemplateFolder
        '
        Me.TextBoxTemplateFolder.Location = New System.Drawing.Point(141, 245)
        Me.TextBoxTemplateFolder.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxTemplateFolder.MinimumSize = New System.Drawing.Size(328, 23)
        Me.TextBoxTemplateFolder.Name = "TextBoxTemplateFolder"
        Me.TextBoxTemplateFolder.Size = New System.Drawing.Size(328, 26)
        Me.TextBoxTemplateFolder.TabIndex = 8
        '
        'LabelBasedOnExplanation
        '
        Me.LabelBasedOnExplanation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelBasedOnExplanation.Location = New System.Drawing.Point(14, 185)
        Me.LabelBasedOnExplanation.Name = "LabelBasedOnExplanation"
        Me.LabelBasedOnExplanation.Size = New System.Drawing.Size(501, 46)
        Me.LabelBasedOnExplanation.TabIndex = 6
        Me.LabelBasedOnExplanation.Text = "Select a similar previously created template or pick an existing document to use " &
    "as a starting point for the template"
        '
        'CheckBoxMacroEnabled
        '
        Me.CheckBoxMacroEnabled.AutoSize = True
        Me.CheckBoxMacroEnabled.Location = New System.Drawing.Point(12, 301)
        Me.CheckBoxMacroEnabled.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBoxMacroEnabled.Name = "CheckBoxMacroEnabled"
        Me.CheckBoxMacroEnabled.Size = New System.Drawing.Size(140, 24)
        Me.CheckBoxMacroEnabled.TabIndex = 10
        Me.CheckBoxMacroEnabled.Text = "&Macro enabled"
        Me.CheckBoxMacroEnabled.UseVisualStyleBackColor = True
        Me.CheckBoxMacroEnabled.Visible = False
        '
        'LabelTemplateNameExplanatory
        '
        Me.LabelTemplateNameExplanatory.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelTemplateNameExplanatory.Location = New System.Drawing.Point(12, 108)
        Me.LabelTemplateNameExplanatory.Name = "LabelTemplateNameExplanatory"
        Me.LabelTemplateNameExplanatory.Size = New System.Drawing.Size(501, 21)
        Me.LabelTemplateNameExplanatory.TabIndex = 2
        Me.LabelTemplateNameExplanatory.Text = "Give a descriptive name, e.g. 'Invitation to new years event'"
        '
        'ButtonTemplateFolder
        '
        Me.ButtonTemplateFolder.Location = New System.Drawing.Point(482, 242)
        Me.ButtonTemplateFolder.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonTemplateFolder.Name = "ButtonTemplateFolder"
        Me.ButtonTemplateFolder.Size = New System.Drawing.Size(32, 31)
        Me.ButtonTemplateFolder.TabIndex = 9
        Me.ButtonTemplateFolder.Text = "..."
        Me.ButtonTemplateFolder.UseVisualStyleBackColor = True
        '
        'LabelTemplateFolder
        '
        Me.LabelTemplateFolder.AutoSize = True
        Me.LabelTemplateFolder.Location = New System.Drawing.Point(12, 246)
        Me.LabelTemplateFolder.Name = "LabelTemplateFolder"
        Me.LabelTemplateFolder.Size = New System.Drawing.Size(119, 20)
        Me.LabelTemplateFolder.TabIndex = 7
        Me.LabelTemplateFolder.Text = "Template &folder"
        '
        'LabelTemplateName
        '
        Me.LabelTemplateName.AutoSize = True
        Me.LabelTemplateName.Location = New System.Drawing.Point(12, 75)
        Me.LabelTemplateName.Name = "LabelTemplateName"
        Me.LabelTemplateName.Size = New System.Drawing.Size(119, 20)
        Me.LabelTemplateName.TabIndex = 0
        Me.LabelTemplateName.Text = "&Template name"
        '
        'TextBoxTemplateName
        '
        Me.TextBoxTemplateName.Location = New System.Drawing.Point(141, 74)
        Me.TextBoxTemplateName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxTemplateName.MinimumSize = New System.Drawing.Size(328, 23)
        Me.TextBoxTemplateName.Name = "TextBoxTemplateName"
        Me.TextBoxTemplateName.Size = New System.Drawing.Size(328, 26)
        Me.TextBoxTemplateName.TabIndex = 1
        '
        'LabelDivider
        '
        Me.LabelDivider.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelDivider.Location = New System.Drawing.Point(0, 425)
        Me.LabelDivider.Name = "LabelDivider"
        Me.LabelDivider.Size = New System.Drawing.Size(555, 2)
        Me.LabelDivider.TabIndex = 6
        '
        'PanelSingleOrMultiple
        '
        Me.PanelSingleOrMultiple.Controls.Add(Me.CheckBoxSelected)
        Me.PanelSingleOrMultiple.Controls.Add(Me.CheckBoxAll)
        Me.PanelSingleOrMultiple.Controls.Add(Me.CheckBoxSingle)
        Me.PanelSingleOrMultiple.Controls.Add(Me.LabelInfoPageSingleOrMultiple)
        Me.PanelSingleOrMultiple.Location = New System.Drawing.Point(12, 12)
        Me.PanelSingleOrMultiple.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelSingleOrMultiple.Name = "PanelSingleOrMultiple"
        Me.PanelSingleOrMultiple.Size = New System.Drawing.Size(528, 408)
        Me.PanelSingleOrMultiple.TabIndex = 7
        '
        'CheckBoxSelected
        '
        Me.CheckBoxSelected.AutoSize = True
        Me.CheckBoxSelected.Location = New System.Drawing.Point(12, 161)
        Me.CheckBoxSelected.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBoxSelected.Name = "CheckBoxSelected"
        Me.CheckBoxSelected.Size = New System.Drawing.Size(310, 24)
        Me.CheckBoxSelected.TabIndex = 2
        Me.CheckBoxSelected.Text = "Create documents for selected records"
        Me.CheckBoxSelected.UseVisualStyleBackColor = True
        '
        'CheckBoxAll
        '
        Me.CheckBoxAll.AutoSize = True
        Me.CheckBoxAll.Location = New System.Drawing.Point(12, 119)
        Me.CheckBoxAll.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBoxAll.Name = "CheckBoxAll"
        Me.CheckBoxAll.Size = New System.Drawing.Size(265, 24)
        Me.CheckBoxAll.TabIndex = 1
        Me.CheckBoxAll.Text = "Create documents for all records"
        Me.CheckBoxAll.UseVisualStyleBackColor = True
        '
        'CheckBoxSingle
        '
        Me.CheckBoxSingle.AutoSize = True
        Me.CheckBoxSingle.Checked = True
        Me.CheckBoxSingle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxSingle.Location = New System.Drawing.Point(12, 75)
        Me.CheckBoxSingle.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBoxSingle.Name = "CheckBoxSingle"
        Me.CheckBoxSingle.Size = New System.Drawing.Size(301, 24)
        Me.CheckBoxSingle.TabIndex = 0
        Me.CheckBoxSingle.Text = "Create a document for a single record"
        Me.CheckBoxSingle.UseVisualStyleBackColor = True
        '
        'LabelInfoPageSingleOrMultiple
        '
        Me.LabelInfoPageSingleOrMultiple.Location = New System.Drawing.Point(10, 0)
        Me.LabelInfoPageSingleOrMultiple.Name = "LabelInfoPageSingleOrMultiple"
        Me.LabelInfoPageSingleOrMultiple.Size = New System.Drawing.Size(500, 42)
        Me.LabelInfoPageSingleOrMultiple.TabIndex = 8
        Me.LabelInfoPageSingleOrMultiple.Text = "Decide whether you want processes to create only one or multiple documents at a t" &
    "ime"
        '
        'PanelSingleRecord
        '
        Me.PanelSingleRecord.Controls.Add(Me.LabelCreateMacroExplanationSingle)
        Me.PanelSingleRecord.Controls.Add(Me.CheckBoxCreateMacroSingle)
        Me.PanelSingleRecord.Controls.Add(Me.LabelFriendlyExplanationSingle)
        Me.PanelSingleRecord.Controls.Add(Me.LabelFriendlyNameSingleRecord)
        Me.PanelSingleRecord.Controls.Add(Me.LabelProcedureNameSingleRecord)
        Me.PanelSingleRecord.Controls.Add(Me.TextBoxFriendlyNameSingleRecord)
        Me.PanelSingleRecord.Controls.Add(Me.TextBoxProcedureNameSingleRecord)
        Me.PanelSingleRecord.Controls.Add(Me.LabelInfoPageSingle)
        Me.PanelSingleRecord.Location = New System.Drawing.Point(12, 12)
        Me.PanelSingleRecord.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelSingleRecord.Name = "PanelSingleRecord"
        Me.PanelSingleRecord.Size = New System.Drawing.Size(528, 408)
        Me.PanelSingleRecord.TabIndex = 8
        '
        'LabelCreateMacroExplanationSingle
        '
        Me.LabelCreateMacroExplanationSingle.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LabelCreateMacroExplanationSingle.Location = New System.Drawing.Point(15, 288)
        Me.LabelCreateMacroExplanationSingle.Name = "LabelCreateMacroExplanationSingle"
        Me.LabelCreateMacroExplanationSingle.Size = New System.Drawing.Size(508, 38)
        Me.LabelCreateMacroExplanationSingle.TabIndex = 8
        '
        'CheckBoxCreateMacroSingle
        '
        Me.CheckBoxCreateMacroSingle.AutoSize = True
        Me.CheckBoxCreateMacroSingle.Location = New System.Drawing.Point(12, 255)
        Me.CheckBoxCreateMacroSingle.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBoxCreateMacroSingle.Name = "CheckBoxCreateMacroSingle"
        Me.CheckBoxCreateMacroSingle.Size = New System.Drawing.Size(187, 24)
        Me.CheckBoxCreateMacroSingle.TabIndex = 6
        Me.CheckBoxCreateMacroSingle.Text = "Create Access macro"
        Me.CheckBoxCreateMacroSingle.UseVisualStyleBackColor = True
        '
        'LabelFriendlyExplanationSingle
        '
        Me.LabelFriendlyExplanationSingle.AutoSize = True
        Me.LabelFriendlyExplanationSingle.Location = New System.Drawing.Point(15, 212)
        Me.LabelFriendlyExplanationSingle.Name = "LabelFriendlyExplanationSingle"
        Me.LabelFriendlyExplanationSingle.Size = New System.Drawing.Size(0, 20)
        Me.LabelFriendlyExplanationSingle.TabIndex = 5
        '
        'LabelFriendlyNameSingleRecord
        '
        Me.LabelFriendlyNameSingleRecord.AutoSize = True
        Me.LabelFriendlyNameSingleRecord.Location = New System.Drawing.Point(12, 142)
        Me.LabelFriendlyNameSingleRecord.Name = "LabelFriendlyNameSingleRecord"
        Me.LabelFriendlyNameSingleRecord.Size = New System.Drawing.Size(108, 20)
        Me.LabelFriendlyNameSingleRecord.TabIndex = 3
        Me.LabelFriendlyNameSingleRecord.Text = "Friendly name"
        '
        'LabelProcedureNameSingleRecord
        '
        Me.LabelProcedureNameSingleRecord.AutoSize = True
        Me.LabelProcedureNameSingleRecord.Location = New System.Drawing.Point(12, 75)
        Me.LabelProcedureNameSingleRecord.Name = "LabelProcedureNameSingleRecord"
        Me.LabelProcedureNameSingleRecord.Size = New System.Drawing.Size(126, 20)
        Me.LabelProcedureNameSingleRecord.TabIndex = 1
        Me.LabelProcedureNameSingleRecord.Text = "Procedure name"
        '
        'TextBoxFriendlyNameSingleRecord
        '
        Me.TextBoxFriendlyNameSingleRecord.Location = New System.Drawing.Point(12, 169)
        Me.TextBoxFriendlyNameSingleRecord.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxFriendlyNameSingleRecord.Name = "TextBoxFriendlyNameSingleRecord"
        Me.TextBoxFriendlyNameSingleRecord.Size = New System.Drawing.Size(502, 26)
        Me.TextBoxFriendlyNameSingleRecord.TabIndex = 4
        '
        'TextBoxProcedureNameSingleRecord
        '
        Me.TextBoxProcedureNameSingleRecord.Location = New System.Drawing.Point(12, 101)
        Me.TextBoxProcedureNameSingleRecord.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxProcedureNameSingleRecord.Name = "TextBoxProcedureNameSingleRecord"
        Me.TextBoxProcedureNameSingleRecord.Size = New System.Drawing.Size(502, 26)
        Me.TextBoxProcedureNameSingleRecord.TabIndex = 2
        '
        'LabelInfoPageSingle
        '
        Me.LabelInfoPageSingle.Location = New System.Drawing.Point(10, 0)
        Me.LabelInfoPageSingle.Name = "LabelInfoPageSingle"
        Me.LabelInfoPageSingle.Size = New System.Drawing.Size(500, 42)
        Me.LabelInfoPageSingle.TabIndex = 0
        Me.LabelInfoPageSingle.Text = "Create a document for a single record"
        '
        'PanelAllRecords
        '
        Me.PanelAllRecords.Controls.Add(Me.CheckBoxCreateMacroAll)
        Me.PanelAllRecords.Controls.Add(Me.LabelFriendlyExplanationAll)
        Me.PanelAllRecords.Controls.Add(Me.LabelFriendlyNameAllRecords)
        Me.PanelAllRecords.Controls.Add(Me.LabelProcedureNameAllRecords)
        Me.PanelAllRecords.Controls.Add(Me.TextBoxFriendlyNameAllRecords)
        Me.PanelAllRecords.Controls.Add(Me.TextBoxProcedureNameAllRecords)
        Me.PanelAllRecords.Controls.Add(Me.LabelInfoPageAllRecords)
        Me.PanelAllRecords.Controls.Add(Me.LabelCreateMacroExplanationAll)
        Me.PanelAllRecords.Location = New System.Drawing.Point(12, 12)
        Me.PanelAllRecords.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelAllRecords.Name = "PanelAllRecords"
        Me.PanelAllRecords.Size = New System.Drawing.Size(528, 408)
        Me.PanelAllRecords.TabIndex = 9
        '
        'CheckBoxCreateMacroAll
        '
        Me.CheckBoxCreateMacroAll.AutoSize = True
        Me.CheckBoxCreateMacroAll.Location = New System.Drawing.Point(12, 255)
        Me.CheckBoxCreateMacroAll.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBoxCreateMacroAll.Name = "CheckBoxCreateMacroAll"
        Me.CheckBoxCreateMacroAll.Size = New System.Drawing.Size(187, 24)
        Me.CheckBoxCreateMacroAll.TabIndex = 6
        Me.CheckBoxCreateMacroAll.Text = "Create Access macro"
        Me.CheckBoxCreateMacroAll.UseVisualStyleBackColor = True
        '
        'LabelFriendlyExplanationAll
        '
        Me.LabelFriendlyExplanationAll.AutoSize = True
        Me.LabelFriendlyExplanationAll.Location = New System.Drawing.Point(15, 212)
        Me.LabelFriendlyExplanationAll.Name = "LabelFriendlyExplanationAll"
        Me.LabelFriendlyExplanationAll.Size = New System.Drawing.Size(0, 20)
        Me.LabelFriendlyExplanationAll.TabIndex = 5
        '
        'LabelFriendlyNameAllRecords
        '
        Me.LabelFriendlyNameAllRecords.AutoSize = True
        Me.LabelFriendlyNameAllRecords.Location = New System.Drawing.Point(12, 142)
        Me.LabelFriendlyNameAllRecords.Name = "LabelFriendlyNameAllRecords"
        Me.LabelFriendlyNameAllRecords.Size = New System.Drawing.Size(108, 20)
        Me.LabelFriendlyNameAllRecords.TabIndex = 3
        Me.LabelFriendlyNameAllRecords.Text = "Friendly name"
        '
        'LabelProcedureNameAllRecords
        '
        Me.LabelProcedureNameAllRecords.AutoSize = True
        Me.LabelProcedureNameAllRecords.Location = New System.Drawing.Point(12, 75)
        Me.LabelProcedureNameAllRecords.Name = "LabelProcedureNameAllRecords"
        Me.LabelProcedureNameAllRecords.Size = New System.Drawing.Size(126, 20)
        Me.LabelProcedureNameAllRecords.TabIndex = 1
        Me.LabelProcedureNameAllRecords.Text = "Procedure name"
        '
        'TextBoxFriendlyNameAllRecords
        '
        Me.TextBoxFriendlyNameAllRecords.Location = New System.Drawing.Point(12, 169)
        Me.TextBoxFriendlyNameAllRecords.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxFriendlyNameAllRecords.Name = "TextBoxFriendlyNameAllRecords"
        Me.TextBoxFriendlyNameAllRecords.Size = New System.Drawing.Size(502, 26)
        Me.TextBoxFriendlyNameAllRecords.TabIndex = 4
        '
        'TextBoxProcedureNameAllRecords
        '
        Me.TextBoxProcedureNameAllRecords.Location = New System.Drawing.Point(12, 101)
        Me.TextBoxProcedureNameAllRecords.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxProcedureNameAllRecords.Name = "TextBoxProcedureNameAllRecords"
        Me.TextBoxProcedureNameAllRecords.Size = New System.Drawing.Size(502, 26)
        Me.TextBoxProcedureNameAllRecords.TabIndex = 2
        '
        'LabelInfoPageAllRecords
        '
        Me.LabelInfoPageAllRecords.Location = New System.Drawing.Point(10, 0)
        Me.LabelInfoPageAllRecords.Name = "LabelInfoPageAllRecords"
        Me.LabelInfoPageAllRecords.Size = New System.Drawing.Size(500, 42)
        Me.LabelInfoPageAllRecords.TabIndex = 0
        Me.LabelInfoPageAllRecords.Text = "Create documents for all records"
        '
        'LabelCreateMacroExplanationAll
        '
        Me.LabelCreateMacroExplanationAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LabelCreateMacroExplanationAll.Location = New System.Drawing.Point(15, 288)
        Me.LabelCreateMacroExplanationAll.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.LabelCreateMacroExplanationAll.Name = "LabelCreateMacroExplanationAll"
        Me.LabelCreateMacroExplanationAll.Size = New System.Drawing.Size(508, 38)
        Me.LabelCreateMacroExplanationAll.TabIndex = 7
        '
        'PanelSelectedRecords
        '
        Me.PanelSelectedRecords.Controls.Add(Me.LabelCreateMacroExplanationSelected)
        Me.PanelSelectedRecords.Controls.Add(Me.CheckBoxCreateMacroSelected)
        Me.PanelSelectedRecords.Controls.Add(Me.LabelFriendlyExplanationSelected)
        Me.PanelSelectedRecords.Controls.Add(Me.CheckBoxStartFromButton)
        Me.PanelSelectedRecords.Controls.Add(Me.TextboxFriendlyNameSelectedRecords)
        Me.PanelSelectedRecords.Controls.Add(Me.TextBoxProcedureNameSelectedRecords)
        Me.PanelSelectedRecords.Controls.Add(Me.LabelInfoPageSelectedRecords)
        Me.PanelSelectedRecords.Controls.Add(Me.LabelProcedureNameSelectedRecords)
        Me.PanelSelectedRecords.Controls.Add(Me.LabelFriendlyNameSelectedRecords)
        Me.PanelSelectedRecords.Location = New System.Drawing.Point(12, 12)
        Me.PanelSelectedRecords.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelSelectedRecords.Name = "PanelSelectedRecords"
        Me.PanelSelectedRecords.Size = New System.Drawing.Size(528, 408)
        Me.PanelSelectedRecords.TabIndex = 10
        '
        'LabelCreateMacroExplanationSelected
        '
        Me.LabelCreateMacroExplanationSelected.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LabelCreateMacroExplanationSelected.Location = New System.Drawing.Point(15, 288)
        Me.LabelCreateMacroExplanationSelected.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.LabelCreateMacroExplanationSelected.Name = "LabelCreateMacroExplanationSelected"
        Me.LabelCreateMacroExplanationSelected.Size = New System.Drawing.Size(508, 38)
        Me.LabelCreateMacroExplanationSelected.TabIndex = 9
        '
        'CheckBoxCreateMacroSelected
        '
        Me.CheckBoxCreateMacroSelected.AutoSize = True
        Me.CheckBoxCreateMacroSelected.Location = New System.Drawing.Point(12, 255)
        Me.CheckBoxCreateMacroSelected.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBoxCreateMacroSelected.Name = "CheckBoxCreateMacroSelected"
        Me.CheckBoxCreateMacroSelected.Size = New System.Drawing.Size(187, 24)
        Me.CheckBoxCreateMacroSelected.TabIndex = 8
        Me.CheckBoxCreateMacroSelected.Text = "Create Access macro"
        Me.CheckBoxCreateMacroSelected.UseVisualStyleBackColor = True
        '
        'LabelFriendlyExplanationSelected
        '
        Me.LabelFriendlyExplanationSelected.AutoSize = True
        Me.LabelFriendlyExplanationSelected.Location = New System.Drawing.Point(15, 212)
        Me.LabelFriendlyExplanationSelected.Name = "LabelFriendlyExplanationSelected"
        Me.LabelFriendlyExplanationSelected.Size = New System.Drawing.Size(0, 20)
        Me.LabelFriendlyExplanationSelected.TabIndex = 7
        '
        'CheckBoxStartFromButton
        '
        Me.CheckBoxStartFromButton.AutoSize = True
        Me.CheckBoxStartFromButton.Location = New System.Drawing.Point(12, 335)
        Me.CheckBoxStartFromButton.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBoxStartFromButton.Name = "CheckBoxStartFromButton"
        Me.CheckBoxStartFromButton.Size = New System.Drawing.Size(214, 24)
        Me.CheckBoxStartFromButton.TabIndex = 5
        Me.CheckBoxStartFromButton.Text = "Start from button on form"
        Me.CheckBoxStartFromButton.UseVisualStyleBackColor = True
        Me.CheckBoxStartFromButton.Visible = False
        '
        'TextboxFriendlyNameSelectedRecords
        '
        Me.TextboxFriendlyNameSelectedRecords.Location = New System.Drawing.Point(12, 169)
        Me.TextboxFriendlyNameSelectedRecords.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextboxFriendlyNameSelectedRecords.Name = "TextboxFriendlyNameSelectedRecords"
        Me.TextboxFriendlyNameSelectedRecords.Size = New System.Drawing.Size(502, 26)
        Me.TextboxFriendlyNameSelectedRecords.TabIndex = 4
        '
        'TextBoxProcedureNameSelectedRecords
        '
        Me.TextBoxProcedureNameSelectedRecords.Location = New System.Drawing.Point(12, 101)
        Me.TextBoxProcedureNameSelectedRecords.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxProcedureNameSelectedRecords.Name = "TextBoxProcedureNameSelectedRecords"
        Me.TextBoxProcedureNameSelectedRecords.Size = New System.Drawing.Size(502, 26)
        Me.TextBoxProcedureNameSelectedRecords.TabIndex = 2
        '
        'LabelInfoPageSelectedRecords
        '
        Me.LabelInfoPageSelectedRecords.Location = New System.Drawing.Point(10, 0)
        Me.LabelInfoPageSelectedRecords.Name = "LabelInfoPageSelectedRecords"
        Me.LabelInfoPageSelectedRecords.Size = New System.Drawing.Size(500, 42)
        Me.LabelInfoPageSelectedRecords.TabIndex = 0
        Me.LabelInfoPageSelectedRecords.Text = "Create documents for selected records"
        '
        'LabelProcedureNameSelectedRecords
        '
        Me.LabelProcedureNameSelectedRecords.AutoSize = True
        Me.LabelProcedureNameSelectedRecords.Location = New System.Drawing.Point(12, 75)
        Me.LabelProcedureNameSelectedRecords.Name = "LabelProcedureNameSelectedRecords"
        Me.LabelProcedureNameSelectedRecords.Size = New System.Drawing.Size(126, 20)
        Me.LabelProcedureNameSelectedRecords.TabIndex = 1
        Me.LabelProcedureNameSelectedRecords.Text = "Procedure name"
        '
        'LabelFriendlyNameSelectedRecords
        '
        Me.LabelFriendlyNameSelectedRecords.AutoSize = True
        Me.LabelFriendlyNameSelectedRecords.Location = New System.Drawing.Point(12, 142)
        Me.LabelFriendlyNameSelectedRecords.Name = "LabelFriendlyNameSelectedRecords"
        Me.LabelFriendlyNameSelectedRecords.Size = New System.Drawing.Size(108, 20)
        Me.LabelFriendlyNameSelectedRecords.TabIndex = 3
        Me.LabelFriendlyNameSelectedRecords.Text = "Friendly name"
        '
        'LabelDividerTop
        '
        Me.LabelDividerTop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelDividerTop.Location = New System.Drawing.Point(0, 62)
        Me.LabelDividerTop.Name = "LabelDividerTop"
        Me.LabelDividerTop.Size = New System.Drawing.Size(555, 2)
        Me.LabelDividerTop.TabIndex = 11
        '
        'PanelSaveAsChoice
        '
        Me.PanelSaveAsChoice.Controls.Add(Me.CheckBoxRecordDocuments)
        Me.PanelSaveAsChoice.Controls.Add(Me.CheckBoxSpecifyType)
        Me.PanelSaveAsChoice.Controls.Add(Me.CheckBoxCloseDocuments)
        Me.PanelSaveAsChoice.Controls.Add(Me.CheckBoxSpecifyFile)
        Me.PanelSaveAsChoice.Controls.Add(Me.CheckBoxSpecifyFolder)
        Me.PanelSaveAsChoice.Controls.Add(Me.CheckBoxOverwriteExisting)
        Me.PanelSaveAsChoice.Controls.Add(Me.CheckBoxUseSaveAsDialog)
        Me.PanelSaveAsChoice.Controls.Add(Me.CheckBoxSaveDocuments)
        Me.PanelSaveAsChoice.Controls.Add(Me.LabelInfoPageSaveAsChoice)
        Me.PanelSaveAsChoice.Location = New System.Drawing.Point(12, 12)
        Me.PanelSaveAsChoice.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelSaveAsChoice.Name = "PanelSaveAsChoice"
        Me.PanelSaveAsChoice.Size = New System.Drawing.Size(528, 408)
        Me.PanelSaveAsChoice.TabIndex = 12
        '
        'CheckBoxRecordDocuments
        '
        Me.CheckBoxRecordDocuments.AutoSize = True
        Me.CheckBoxRecordDocuments.Location = New System.Drawing.Point(12, 374)
        Me.CheckBoxRecordDocuments.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBoxRecordDocuments.Name = "CheckBoxRecordDocuments"
        Me.CheckBoxRecordDocuments.Size = New System.Drawing.Size(336, 24)
        Me.CheckBoxRecordDocuments.TabIndex = 8
        Me.CheckBoxRecordDocuments.Text = "Record new document in Documents table"
        Me.CheckBoxRecordDocuments.UseVisualStyleBackColor = True
        Me.CheckBoxRecordDocuments.Visible = False
        '
        'CheckBoxSpecifyType
        '
        Me.CheckBoxSpecifyType.AutoSize = True
        Me.CheckBoxSpecifyType.Location = New System.Drawing.Point(12, 160)
        Me.CheckBoxSpecifyType.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBoxSpecifyType.Name = "CheckBoxSpecifyType"
        Me.CheckBoxSpecifyType.Size = New System.Drawing.Size(183, 24)
        Me.CheckBoxSpecifyType.TabIndex = 3
        Me.CheckBoxSpecifyType.Text = "Specify save as type "
        Me.CheckBoxSpecifyType.UseVisualStyleBackColor = True
        Me.CheckBoxSpecifyType.Visible = False
        '
        'CheckBoxCloseDocuments
        '
        Me.CheckBoxCloseDocuments.AutoSize = True
        Me.CheckBoxCloseDocuments.Location = New System.Drawing.Point(12, 331)
        Me.CheckBoxCloseDocuments.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBoxCloseDocuments.Name = "CheckBoxCloseDocuments"
        Me.CheckBoxCloseDocuments.Size = New System.Drawing.Size(236, 24)
        Me.CheckBoxCloseDocuments.TabIndex = 7
        Me.CheckBoxCloseDocuments.Text = "Close document after saving"
        Me.CheckBoxCloseDocuments.UseVisualStyleBackColor = True
        Me.CheckBoxCloseDocuments.Visible = False
        '
        'CheckBoxSpecifyFile
        '
        Me.CheckBoxSpecifyFile.AutoSize = True
        Me.CheckBoxSpecifyFile.Location = New System.Drawing.Point(12, 246)
        Me.CheckBoxSpecifyFile.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBoxSpecifyFile.Name = "CheckBoxSpecifyFile"
        Me.CheckBoxSpecifyFile.Size = New System.Drawing.Size(155, 24)
        Me.CheckBoxSpecifyFile.TabIndex = 5
        Me.CheckBoxSpecifyFile.Text = "Specify file name"
        Me.CheckBoxSpecifyFile.UseVisualStyleBackColor = True
        Me.CheckBoxSpecifyFile.Visible = False
        '
        'CheckBoxSpecifyFolder
        '
        Me.CheckBoxSpecifyFolder.AutoSize = True
        Me.CheckBoxSpecifyFolder.Location = New System.Drawing.Point(12, 202)
        Me.CheckBoxSpecifyFolder.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBoxSpecifyFolder.Name = "CheckBoxSpecifyFolder"
        Me.CheckBoxSpecifyFolder.Size = New System.Drawing.Size(131, 24)
        Me.CheckBoxSpecifyFolder.TabIndex = 4
        Me.CheckBoxSpecifyFolder.Text = "Specify folder"
        Me.CheckBoxSpecifyFolder.UseVisualStyleBackColor = True
        Me.CheckBoxSpecifyFolder.Visible = False
        '
        'CheckBoxOverwriteExisting
        '
        Me.CheckBoxOverwriteExisting.AutoSize = True
        Me.CheckBoxOverwriteExisting.Location = New System.Drawing.Point(12, 289)
        Me.CheckBoxOverwriteExisting.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBoxOverwriteExisting.Name = "CheckBoxOverwriteExisting"
        Me.CheckBoxOverwriteExisting.Size = New System.Drawing.Size(182, 24)
        Me.CheckBoxOverwriteExisting.TabIndex = 6
        Me.CheckBoxOverwriteExisting.Text = "Overwrite existing file"
        Me.CheckBoxOverwriteExisting.UseVisualStyleBackColor = True
        Me.CheckBoxOverwriteExisting.Visible = False
        '
        'CheckBoxUseSaveAsDialog
        '
        Me.CheckBoxUseSaveAsDialog.AutoSize = True
        Me.CheckBoxUseSaveAsDialog.Location = New System.Drawing.Point(12, 118)
        Me.CheckBoxUseSaveAsDialog.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBoxUseSaveAsDialog.Name = "CheckBoxUseSaveAsDialog"
        Me.CheckBoxUseSaveAsDialog.Size = New System.Drawing.Size(173, 24)
        Me.CheckBoxUseSaveAsDialog.TabIndex = 2
        Me.CheckBoxUseSaveAsDialog.Text = "Use Save As dialog"
        Me.CheckBoxUseSaveAsDialog.UseVisualStyleBackColor = True
        Me.CheckBoxUseSaveAsDialog.Visible = False
        '
        'CheckBoxSaveDocuments
        '
        Me.CheckBoxSaveDocuments.AutoSize = True
        Me.CheckBoxSaveDocuments.Location = New System.Drawing.Point(12, 75)
        Me.CheckBoxSaveDocuments.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBoxSaveDocuments.Name = "CheckBoxSaveDocuments"
        Me.CheckBoxSaveDocuments.Size = New System.Drawing.Size(212, 24)
        Me.CheckBoxSaveDocuments.TabIndex = 1
        Me.CheckBoxSaveDocuments.Text = "Save created documents"
        Me.CheckBoxSaveDocuments.UseVisualStyleBackColor = True
        '
        'LabelInfoPageSaveAsChoice
        '
        Me.LabelInfoPageSaveAsChoice.Location = New System.Drawing.Point(10, 0)
        Me.LabelInfoPageSaveAsChoice.Name = "LabelInfoPageSaveAsChoice"
        Me.LabelInfoPageSaveAsChoice.Size = New System.Drawing.Size(500, 42)
        Me.LabelInfoPageSaveAsChoice.TabIndex = 8
        Me.LabelInfoPageSaveAsChoice.Text = "Optionally automate the saving of created documents"
        '
        'PanelSaveAsNoAutomaticOverwriting
        '
        Me.PanelSaveAsNoAutomaticOverwriting.Controls.Add(Me.RadioButtonUseSaveAsDialog)
        Me.PanelSaveAsNoAutomaticOverwriting.Controls.Add(Me.LabelAskUser)
        Me.PanelSaveAsNoAutomaticOverwriting.Controls.Add(Me.RadioButtonAllowReplacing)
        Me.PanelSaveAsNoAutomaticOverwriting.Controls.Add(Me.RadioButtonSuffixed)
        Me.PanelSaveAsNoAutomaticOverwriting.Controls.Add(Me.LabelSuffix)
        Me.PanelSaveAsNoAutomaticOverwriting.Controls.Add(Me.TextBoxSuffix)
        Me.PanelSaveAsNoAutomaticOverwriting.Controls.Add(Me.LabelInfoPageSaveAsNoAutomaticOverwriting)
        Me.PanelSaveAsNoAutomaticOverwriting.Location = New System.Drawing.Point(12, 12)
        Me.PanelSaveAsNoAutomaticOverwriting.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelSaveAsNoAutomaticOverwriting.Name = "PanelSaveAsNoAutomaticOverwriting"
        Me.PanelSaveAsNoAutomaticOverwriting.Size = New System.Drawing.Size(528, 408)
        Me.PanelSaveAsNoAutomaticOverwriting.TabIndex = 13
        '
        'RadioButtonUseSaveAsDialog
        '
        Me.RadioButtonUseSaveAsDialog.AutoSize = True
        Me.RadioButtonUseSaveAsDialog.Location = New System.Drawing.Point(12, 260)
        Me.RadioButtonUseSaveAsDialog.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.RadioButtonUseSaveAsDialog.Name = "RadioButtonUseSaveAsDialog"
        Me.RadioButtonUseSaveAsDialog.Size = New System.Drawing.Size(172, 24)
        Me.RadioButtonUseSaveAsDialog.TabIndex = 5
        Me.RadioButtonUseSaveAsDialog.TabStop = True
        Me.RadioButtonUseSaveAsDialog.Text = "Use Save As dialog"
        Me.RadioButtonUseSaveAsDialog.UseVisualStyleBackColor = True
        '
        'LabelAskUser
        '
        Me.LabelAskUser.Location = New System.Drawing.Point(12, 199)
        Me.LabelAskUser.Name = "LabelAskUser"
        Me.LabelAskUser.Size = New System.Drawing.Size(505, 42)
        Me.LabelAskUser.TabIndex = 4
        Me.LabelAskUser.Text = "Ask the user if he wants to replace the existing file by the newly created"
        '
        'RadioButtonAllowReplacing
        '
        Me.RadioButtonAllowReplacing.AutoSize = True
        Me.RadioButtonAllowReplacing.Location = New System.Drawing.Point(12, 162)
        Me.RadioButtonAllowReplacing.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.RadioButtonAllowReplacing.Name = "RadioButtonAllowReplacing"
        Me.RadioButtonAllowReplacing.Size = New System.Drawing.Size(395, 24)
        Me.RadioButtonAllowReplacing.TabIndex = 3
        Me.RadioButtonAllowReplacing.TabStop = True
        Me.RadioButtonAllowReplacing.Text = "Allow replacing the existing file by the newly created"
        Me.RadioButtonAllowReplacing.UseVisualStyleBackColor = True
        '
        'RadioButtonSuffixed
        '
        Me.RadioButtonSuffixed.AutoSize = True
        Me.RadioButtonSuffixed.Location = New System.Drawing.Point(12, 75)
        Me.RadioButtonSuffixed.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.RadioButtonSuffixed.Name = "RadioButtonSuffixed"
        Me.RadioButtonSuffixed.Size = New System.Drawing.Size(398, 24)
        Me.RadioButtonSuffixed.TabIndex = 0
        Me.RadioButtonSuffixed.TabStop = True
        Me.RadioButtonSuffixed.Text = "Create a new version with a version number suffixed"
        Me.RadioButtonSuffixed.UseVisualStyleBackColor = True
        '
        'LabelSuffix
        '
        Me.LabelSuffix.AutoSize = True
        Me.LabelSuffix.Location = New System.Drawing.Point(12, 118)
        Me.LabelSuffix.Name = "LabelSuffix"
        Me.LabelSuffix.Size = New System.Drawing.Size(49, 20)
        Me.LabelSuffix.TabIndex = 1
        Me.LabelSuffix.Text = "Suffix"
        '
        'TextBoxSuffix
        '
        Me.TextBoxSuffix.Location = New System.Drawing.Point(72, 112)
        Me.TextBoxSuffix.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxSuffix.Name = "TextBoxSuffix"
        Me.TextBoxSuffix.Size = New System.Drawing.Size(112, 26)
        Me.TextBoxSuffix.TabIndex = 2
        '
        'LabelInfoPageSaveAsNoAutomaticOverwriting
        '
        Me.LabelInfoPageSaveAsNoAutomaticOverwriting.Location = New System.Drawing.Point(10, 0)
        Me.LabelInfoPageSaveAsNoAutomaticOverwriting.Name = "LabelInfoPageSaveAsNoAutomaticOverwriting"
        Me.LabelInfoPageSaveAsNoAutomaticOverwriting.Size = New System.Drawing.Size(500, 42)
        Me.LabelInfoPageSaveAsNoAutomaticOverwriting.TabIndex = 8
        Me.LabelInfoPageSaveAsNoAutomaticOverwriting.Text = "Specify what to do if a file already exists with the specified name and location"
        '
        'PanelSpecifyFolder
        '
        Me.PanelSpecifyFolder.Controls.Add(Me.LabelCodeSpecifyFolder)
        Me.PanelSpecifyFolder.Controls.Add(Me.ButtonAppendDataToFolder)
        Me.PanelSpecifyFolder.Controls.Add(Me.ListBoxDataToFolder)
        Me.PanelSpecifyFolder.Controls.Add(Me.LabelDataToFolder)
        Me.PanelSpecifyFolder.Controls.Add(Me.ButtonSelectFolder)
        Me.PanelSpecifyFolder.Controls.Add(Me.TextBoxCodeSpecifyFolder)
        Me.PanelSpecifyFolder.Controls.Add(Me.LabelInfoPageSpecifyFolder)
        Me.PanelSpecifyFolder.Location = New System.Drawing.Point(12, 12)
        Me.PanelSpecifyFolder.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelSpecifyFolder.Name = "PanelSpecifyFolder"
        Me.PanelSpecifyFolder.Size = New System.Drawing.Size(528, 408)
        Me.PanelSpecifyFolder.TabIndex = 14
        '
        'LabelCodeSpecifyFolder
        '
        Me.LabelCodeSpecifyFolder.AutoSize = True
        Me.LabelCodeSpecifyFolder.Location = New System.Drawing.Point(12, 75)
        Me.LabelCodeSpecifyFolder.Name = "LabelCodeSpecifyFolder"
        Me.LabelCodeSpecifyFolder.Size = New System.Drawing.Size(189, 20)
        Me.LabelCodeSpecifyFolder.TabIndex = 9
        Me.LabelCodeSpecifyFolder.Text = "Code to specify the folder"
        '
        'ButtonAppendDataToFolder
        '
        Me.ButtonAppendDataToFolder.Enabled = False
        Me.ButtonAppendDataToFolder.Location = New System.Drawing.Point(395, 209)
        Me.ButtonAppendDataToFolder.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonAppendDataToFolder.Name = "ButtonAppendDataToFolder"
        Me.ButtonAppendDataToFolder.Size = New System.Drawing.Size(117, 31)
        Me.ButtonAppendDataToFolder.TabIndex = 3
        Me.ButtonAppendDataToFolder.Text = "Append"
        Me.ButtonAppendDataToFolder.UseVisualStyleBackColor = True
        '
        'ListBoxDataToFolder
        '
        Me.ListBoxDataToFolder.FormattingEnabled = True
        Me.ListBoxDataToFolder.ItemHeight = 20
        Me.ListBoxDataToFolder.Location = New System.Drawing.Point(12, 242)
        Me.ListBoxDataToFolder.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ListBoxDataToFolder.Name = "ListBoxDataToFolder"
        Me.ListBoxDataToFolder.Size = New System.Drawing.Size(500, 144)
        Me.ListBoxDataToFolder.TabIndex = 4
        '
        'LabelDataToFolder
        '
        Me.LabelDataToFolder.AutoSize = True
        Me.LabelDataToFolder.Location = New System.Drawing.Point(12, 219)
        Me.LabelDataToFolder.Name = "LabelDataToFolder"
        Me.LabelDataToFolder.Size = New System.Drawing.Size(44, 20)
        Me.LabelDataToFolder.TabIndex = 12
        Me.LabelDataToFolder.Text = "Data"
        '
        'ButtonSelectFolder
        '
        Me.ButtonSelectFolder.Location = New System.Drawing.Point(395, 62)
        Me.ButtonSelectFolder.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonSelectFolder.Name = "ButtonSelectFolder"
        Me.ButtonSelectFolder.Size = New System.Drawing.Size(117, 31)
        Me.ButtonSelectFolder.TabIndex = 1
        Me.ButtonSelectFolder.Text = "Select folder"
        Me.ButtonSelectFolder.UseVisualStyleBackColor = True
        '
        'TextBoxCodeSpecifyFolder
        '
        Me.TextBoxCodeSpecifyFolder.Location = New System.Drawing.Point(12, 100)
        Me.TextBoxCodeSpecifyFolder.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxCodeSpecifyFolder.Multiline = True
        Me.TextBoxCodeSpecifyFolder.Name = "TextBoxCodeSpecifyFolder"
        Me.TextBoxCodeSpecifyFolder.Size = New System.Drawing.Size(500, 93)
        Me.TextBoxCodeSpecifyFolder.TabIndex = 2
        '
        'LabelInfoPageSpecifyFolder
        '
        Me.LabelInfoPageSpecifyFolder.Location = New System.Drawing.Point(10, 0)
        Me.LabelInfoPageSpecifyFolder.Name = "LabelInfoPageSpecifyFolder"
        Me.LabelInfoPageSpecifyFolder.Size = New System.Drawing.Size(500, 42)
        Me.LabelInfoPageSpecifyFolder.TabIndex = 8
        Me.LabelInfoPageSpecifyFolder.Text = "Specify the folder where you want the new document to be stored"
        '
        'PanelSpecifyFilename
        '
        Me.PanelSpecifyFilename.Controls.Add(Me.ButtonAppendDataToFilename)
        Me.PanelSpecifyFilename.Controls.Add(Me.ListBoxDataToFilename)
        Me.PanelSpecifyFilename.Controls.Add(Me.LabelDataToFilename)
        Me.PanelSpecifyFilename.Controls.Add(Me.TextBoxCodeSpecifyFilename)
        Me.PanelSpecifyFilename.Controls.Add(Me.LabelCodeSpecifyFilename)
        Me.PanelSpecifyFilename.Controls.Add(Me.LabelInfoPageSpecifyFilename)
        Me.PanelSpecifyFilename.Location = New System.Drawing.Point(12, 12)
        Me.PanelSpecifyFilename.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelSpecifyFilename.Name = "PanelSpecifyFilename"
        Me.PanelSpecifyFilename.Size = New System.Drawing.Size(528, 408)
        Me.PanelSpecifyFilename.TabIndex = 16
        '
        'ButtonAppendDataToFilename
        '
        Me.ButtonAppendDataToFilename.Location = New System.Drawing.Point(395, 209)
        Me.ButtonAppendDataToFilename.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonAppendDataToFilename.Name = "ButtonAppendDataToFilename"
        Me.ButtonAppendDataToFilename.Size = New System.Drawing.Size(117, 31)
        Me.ButtonAppendDataToFilename.TabIndex = 2
        Me.ButtonAppendDataToFilename.Text = "Insert"
        Me.ButtonAppendDataToFilename.UseVisualStyleBackColor = True
        '
        'ListBoxDataToFilename
        '
        Me.ListBoxDataToFilename.FormattingEnabled = True
        Me.ListBoxDataToFilename.ItemHeight = 20
        Me.ListBoxDataToFilename.Location = New System.Drawing.Point(12, 242)
        Me.ListBoxDataToFilename.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ListBoxDataToFilename.Name = "ListBoxDataToFilename"
        Me.ListBoxDataToFilename.Size = New System.Drawing.Size(500, 144)
        Me.ListBoxDataToFilename.TabIndex = 3
        '
        'LabelDataToFilename
        '
        Me.LabelDataToFilename.AutoSize = True
        Me.LabelDataToFilename.Location = New System.Drawing.Point(12, 219)
        Me.LabelDataToFilename.Name = "LabelDataToFilename"
        Me.LabelDataToFilename.Size = New System.Drawing.Size(44, 20)
        Me.LabelDataToFilename.TabIndex = 12
        Me.LabelDataToFilename.Text = "Data"
        '
        'TextBoxCodeSpecifyFilename
        '
        Me.TextBoxCodeSpecifyFilename.Location = New System.Drawing.Point(12, 100)
        Me.TextBoxCodeSpecifyFilename.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxCodeSpecifyFilename.Multiline = True
        Me.TextBoxCodeSpecifyFilename.Name = "TextBoxCodeSpecifyFilename"
        Me.TextBoxCodeSpecifyFilename.Size = New System.Drawing.Size(500, 93)
        Me.TextBoxCodeSpecifyFilename.TabIndex = 1
        '
        'LabelCodeSpecifyFilename
        '
        Me.LabelCodeSpecifyFilename.AutoSize = True
        Me.LabelCodeSpecifyFilename.Location = New System.Drawing.Point(12, 75)
        Me.LabelCodeSpecifyFilename.Name = "LabelCodeSpecifyFilename"
        Me.LabelCodeSpecifyFilename.Size = New System.Drawing.Size(213, 20)
        Me.LabelCodeSpecifyFilename.TabIndex = 9
        Me.LabelCodeSpecifyFilename.Text = "Code to specify the file name"
        '
        'LabelInfoPageSpecifyFilename
        '
        Me.LabelInfoPageSpecifyFilename.Location = New System.Drawing.Point(10, 0)
        Me.LabelInfoPageSpecifyFilename.Name = "LabelInfoPageSpecifyFilename"
        Me.LabelInfoPageSpecifyFilename.Size = New System.Drawing.Size(500, 42)
        Me.LabelInfoPageSpecifyFilename.TabIndex = 8
        Me.LabelInfoPageSpecifyFilename.Text = "Specify the name for the new document"
        '
        'PanelSpecifyType
        '
        Me.PanelSpecifyType.Controls.Add(Me.ListBoxSaveAsType)
        Me.PanelSpecifyType.Controls.Add(Me.LabelInfoPageSaveAsType)
        Me.PanelSpecifyType.Location = New System.Drawing.Point(12, 12)
        Me.PanelSpecifyType.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelSpecifyType.Name = "PanelSpecifyType"
        Me.PanelSpecifyType.Size = New System.Drawing.Size(528, 408)
        Me.PanelSpecifyType.TabIndex = 17
        '
        'ListBoxSaveAsType
        '
        Me.ListBoxSaveAsType.FormattingEnabled = True
        Me.ListBoxSaveAsType.ItemHeight = 20
        Me.ListBoxSaveAsType.Items.AddRange(New Object() {"test1", "test2", "test3", "test4", "test5"})
        Me.ListBoxSaveAsType.Location = New System.Drawing.Point(12, 75)
        Me.ListBoxSaveAsType.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ListBoxSaveAsType.Name = "ListBoxSaveAsType"
        Me.ListBoxSaveAsType.Size = New System.Drawing.Size(498, 304)
        Me.ListBoxSaveAsType.TabIndex = 0
        '
        'LabelInfoPageSaveAsType
        '
        Me.LabelInfoPageSaveAsType.Location = New System.Drawing.Point(10, 0)
        Me.LabelInfoPageSaveAsType.Name = "LabelInfoPageSaveAsType"
        Me.LabelInfoPageSaveAsType.Size = New System.Drawing.Size(500, 42)
        Me.LabelInfoPageSaveAsType.TabIndex = 8
        Me.LabelInfoPageSaveAsType.Text = "Save as type"
        '
        'PanelAdditionalCloseBehaviour
        '
        Me.PanelAdditionalCloseBehaviour.Controls.Add(Me.CheckBoxOpenExportedDocument)
        Me.PanelAdditionalCloseBehaviour.Controls.Add(Me.CheckBoxDeleteIntermediate)
        Me.PanelAdditionalCloseBehaviour.Controls.Add(Me.CheckBoxCloseIntermediate)
        Me.PanelAdditionalCloseBehaviour.Controls.Add(Me.LabelInfoPageAdditional)
        Me.PanelAdditionalCloseBehaviour.Location = New System.Drawing.Point(12, 12)
        Me.PanelAdditionalCloseBehaviour.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelAdditionalCloseBehaviour.Name = "PanelAdditionalCloseBehaviour"
        Me.PanelAdditionalCloseBehaviour.Size = New System.Drawing.Size(528, 408)
        Me.PanelAdditionalCloseBehaviour.TabIndex = 18
        '
        'CheckBoxOpenExportedDocument
        '
        Me.CheckBoxOpenExportedDocument.AutoSize = True
        Me.CheckBoxOpenExportedDocument.Checked = True
        Me.CheckBoxOpenExportedDocument.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxOpenExportedDocument.Location = New System.Drawing.Point(12, 162)
        Me.CheckBoxOpenExportedDocument.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBoxOpenExportedDocument.Name = "CheckBoxOpenExportedDocument"
        Me.CheckBoxOpenExportedDocument.Size = New System.Drawing.Size(324, 24)
        Me.CheckBoxOpenExportedDocument.TabIndex = 3
        Me.CheckBoxOpenExportedDocument.Text = "Open created document in default viewer"
        Me.CheckBoxOpenExportedDocument.UseVisualStyleBackColor = True
        '
        'CheckBoxDeleteIntermediate
        '
        Me.CheckBoxDeleteIntermediate.AutoSize = True
        Me.CheckBoxDeleteIntermediate.Checked = True
        Me.CheckBoxDeleteIntermediate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxDeleteIntermediate.Location = New System.Drawing.Point(12, 119)
        Me.CheckBoxDeleteIntermediate.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBoxDeleteIntermediate.Name = "CheckBoxDeleteIntermediate"
        Me.CheckBoxDeleteIntermediate.Size = New System.Drawing.Size(249, 24)
        Me.CheckBoxDeleteIntermediate.TabIndex = 2
        Me.CheckBoxDeleteIntermediate.Text = "Delete intermediate document"
        Me.CheckBoxDeleteIntermediate.UseVisualStyleBackColor = True
        '
        'CheckBoxCloseIntermediate
        '
        Me.CheckBoxCloseIntermediate.AutoSize = True
        Me.CheckBoxCloseIntermediate.Location = New System.Drawing.Point(12, 75)
        Me.CheckBoxCloseIntermediate.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBoxCloseIntermediate.Name = "CheckBoxCloseIntermediate"
        Me.CheckBoxCloseIntermediate.Size = New System.Drawing.Size(242, 24)
        Me.CheckBoxCloseIntermediate.TabIndex = 1
        Me.CheckBoxCloseIntermediate.Text = "Close intermediate document"
        Me.CheckBoxCloseIntermediate.UseVisualStyleBackColor = True
        '
        'LabelInfoPageAdditional
        '
        Me.LabelInfoPageAdditional.Location = New System.Drawing.Point(10, 0)
        Me.LabelInfoPageAdditional.Name = "LabelInfoPageAdditional"
        Me.LabelInfoPageAdditional.Size = New System.Drawing.Size(500, 42)
        Me.LabelInfoPageAdditional.TabIndex = 8
        Me.LabelInfoPageAdditional.Text = "Handling of intermediate files in document creation"
        '
        'PanelMailRecipients
        '
        Me.PanelMailRecipients.Controls.Add(Me.TabControlRecipientsSource)
        Me.PanelMailRecipients.Controls.Add(Me.ButtonBCC)
        Me.PanelMailRecipients.Controls.Add(Me.ButtonCC)
        Me.PanelMailRecipients.Controls.Add(Me.ButtonTo)
        Me.PanelMailRecipients.Controls.Add(Me.LabelBCC)
        Me.PanelMailRecipients.Controls.Add(Me.TextBoxBCC)
        Me.PanelMailRecipients.Controls.Add(Me.LabelCC)
        Me.PanelMailRecipients.Controls.Add(Me.PanelMailOptions)
        Me.PanelMailRecipients.Controls.Add(Me.LabelTo)
        Me.PanelMailRecipients.Controls.Add(Me.TextBoxCC)
        Me.PanelMailRecipients.Controls.Add(Me.TextBoxTo)
        Me.PanelMailRecipients.Controls.Add(Me.LabelInfoRecipients)
        Me.PanelMailRecipients.Location = New System.Drawing.Point(12, 12)
        Me.PanelMailRecipients.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelMailRecipients.Name = "PanelMailRecipients"
        Me.PanelMailRecipients.Size = New System.Drawing.Size(528, 408)
        Me.PanelMailRecipients.TabIndex = 19
        '
        'TabControlRecipientsSource
        '
        Me.TabControlRecipientsSource.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.TabControlRecipientsSource.Controls.Add(Me.TabPageSource)
        Me.TabControlRecipientsSource.Controls.Add(Me.TabPageContacts)
        Me.TabControlRecipientsSource.ItemSize = New System.Drawing.Size(55, 22)
        Me.TabControlRecipientsSource.Location = New System.Drawing.Point(68, 216)
        Me.TabControlRecipientsSource.Margin = New System.Windows.Forms.Padding(0)
        Me.TabControlRecipientsSource.Name = "TabControlRecipientsSource"
        Me.TabControlRecipientsSource.SelectedIndex = 0
        Me.TabControlRecipientsSource.Size = New System.Drawing.Size(393, 184)
        Me.TabControlRecipientsSource.TabIndex = 7
        '
        'TabPageSource
        '
        Me.TabPageSource.Controls.Add(Me.ListBoxRecipientsSource)
        Me.TabPageSource.Location = New System.Drawing.Point(4, 26)
        Me.TabPageSource.Margin = New System.Windows.Forms.Padding(0)
        Me.TabPageSource.Name = "TabPageSource"
        Me.TabPageSource.Size = New System.Drawing.Size(385, 154)
        Me.TabPageSource.TabIndex = 0
        Me.TabPageSource.Text = "Source"
        '
        'ListBoxRecipientsSource
        '
        Me.ListBoxRecipientsSource.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListBoxRecipientsSource.FormattingEnabled = True
        Me.ListBoxRecipientsSource.ItemHeight = 20
        Me.ListBoxRecipientsSource.Location = New System.Drawing.Point(0, 0)
        Me.ListBoxRecipientsSource.Margin = New System.Windows.Forms.Padding(0)
        Me.ListBoxRecipientsSource.Name = "ListBoxRecipientsSource"
        Me.ListBoxRecipientsSource.Size = New System.Drawing.Size(385, 154)
        Me.ListBoxRecipientsSource.TabIndex = 8
        '
        'TabPageContacts
        '
        Me.TabPageContacts.Controls.Add(Me.LabelPleaseWait)
        Me.TabPageContacts.Controls.Add(Me.ListBoxContacts)
        Me.TabPageContacts.Location = New System.Drawing.Point(4, 26)
        Me.TabPageContacts.Margin = New System.Windows.Forms.Padding(0)
        Me.TabPageContacts.Name = "TabPageContacts"
        Me.TabPageContacts.Size = New System.Drawing.Size(385, 154)
        Me.TabPageContacts.TabIndex = 1
        Me.TabPageContacts.Text = "Contacts"
        '
        'LabelPleaseWait
        '
        Me.LabelPleaseWait.AutoSize = True
        Me.LabelPleaseWait.BackColor = System.Drawing.Color.White
        Me.LabelPleaseWait.Location = New System.Drawing.Point(130, 55)
        Me.LabelPleaseWait.Name = "LabelPleaseWait"
        Me.LabelPleaseWait.Size = New System.Drawing.Size(105, 20)
        Me.LabelPleaseWait.TabIndex = 10
        Me.LabelPleaseWait.Text = "Please wait ..."
        '
        'ListBoxContacts
        '
        Me.ListBoxContacts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListBoxContacts.FormattingEnabled = True
        Me.ListBoxContacts.ItemHeight = 20
        Me.ListBoxContacts.Location = New System.Drawing.Point(0, 0)
        Me.ListBoxContacts.Margin = New System.Windows.Forms.Padding(0)
        Me.ListBoxContacts.Name = "ListBoxContacts"
        Me.ListBoxContacts.Size = New System.Drawing.Size(385, 154)
        Me.ListBoxContacts.TabIndex = 9
        '
        'ButtonBCC
        '
        Me.ButtonBCC.Enabled = False
        Me.ButtonBCC.Location = New System.Drawing.Point(464, 326)
        Me.ButtonBCC.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonBCC.Name = "ButtonBCC"
        Me.ButtonBCC.Size = New System.Drawing.Size(50, 31)
        Me.ButtonBCC.TabIndex = 12
        Me.ButtonBCC.Text = "BCC"
        Me.ButtonBCC.UseVisualStyleBackColor = True
        '
        'ButtonCC
        '
        Me.ButtonCC.Enabled = False
        Me.ButtonCC.Location = New System.Drawing.Point(464, 290)
        Me.ButtonCC.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonCC.Name = "ButtonCC"
        Me.ButtonCC.Size = New System.Drawing.Size(50, 31)
        Me.ButtonCC.TabIndex = 11
        Me.ButtonCC.Text = "CC"
        Me.ButtonCC.UseVisualStyleBackColor = True
        '
        'ButtonTo
        '
        Me.ButtonTo.Enabled = False
        Me.ButtonTo.Location = New System.Drawing.Point(464, 254)
        Me.ButtonTo.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonTo.Name = "ButtonTo"
        Me.ButtonTo.Size = New System.Drawing.Size(50, 31)
        Me.ButtonTo.TabIndex = 10
        Me.ButtonTo.Text = "To"
        Me.ButtonTo.UseVisualStyleBackColor = True
        '
        'LabelBCC
        '
        Me.LabelBCC.AutoSize = True
        Me.LabelBCC.Location = New System.Drawing.Point(10, 172)
        Me.LabelBCC.Name = "LabelBCC"
        Me.LabelBCC.Size = New System.Drawing.Size(46, 20)
        Me.LabelBCC.TabIndex = 5
        Me.LabelBCC.Text = "&BCC:"
        '
        'TextBoxBCC
        '
        Me.TextBoxBCC.Location = New System.Drawing.Point(72, 169)
        Me.TextBoxBCC.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxBCC.Name = "TextBoxBCC"
        Me.TextBoxBCC.Size = New System.Drawing.Size(440, 26)
        Me.TextBoxBCC.TabIndex = 6
        '
        'LabelCC
        '
        Me.LabelCC.AutoSize = True
        Me.LabelCC.Location = New System.Drawing.Point(10, 125)
        Me.LabelCC.Name = "LabelCC"
        Me.LabelCC.Size = New System.Drawing.Size(35, 20)
        Me.LabelCC.TabIndex = 3
        Me.LabelCC.Text = "&CC:"
        '
        'PanelMailOptions
        '
        Me.PanelMailOptions.Controls.Add(Me.LabelInfoMailOptions)
        Me.PanelMailOptions.Location = New System.Drawing.Point(0, 0)
        Me.PanelMailOptions.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelMailOptions.Name = "PanelMailOptions"
        Me.PanelMailOptions.Size = New System.Drawing.Size(528, 408)
        Me.PanelMailOptions.TabIndex = 23
        Me.PanelMailOptions.Visible = False
        '
        'LabelInfoMailOptions
        '
        Me.LabelInfoMailOptions.Location = New System.Drawing.Point(10, 0)
        Me.LabelInfoMailOptions.Name = "LabelInfoMailOptions"
        Me.LabelInfoMailOptions.Size = New System.Drawing.Size(500, 42)
        Me.LabelInfoMailOptions.TabIndex = 0
        Me.LabelInfoMailOptions.Text = "Specify Mail Options"
        '
        'LabelTo
        '
        Me.LabelTo.AutoSize = True
        Me.LabelTo.Location = New System.Drawing.Point(12, 75)
        Me.LabelTo.Name = "LabelTo"
        Me.LabelTo.Size = New System.Drawing.Size(31, 20)
        Me.LabelTo.TabIndex = 1
        Me.LabelTo.Text = "&To:"
        '
        'TextBoxCC
        '
        Me.TextBoxCC.Location = New System.Drawing.Point(72, 121)
        Me.TextBoxCC.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxCC.Name = "TextBoxCC"
        Me.TextBoxCC.Size = New System.Drawing.Size(440, 26)
        Me.TextBoxCC.TabIndex = 4
        '
        'TextBoxTo
        '
        Me.TextBoxTo.Location = New System.Drawing.Point(72, 74)
        Me.TextBoxTo.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxTo.Name = "TextBoxTo"
        Me.TextBoxTo.Size = New System.Drawing.Size(440, 26)
        Me.TextBoxTo.TabIndex = 2
        '
        'LabelInfoRecipients
        '
        Me.LabelInfoRecipients.Location = New System.Drawing.Point(10, 0)
        Me.LabelInfoRecipients.Name = "LabelInfoRecipients"
        Me.LabelInfoRecipients.Size = New System.Drawing.Size(500, 42)
        Me.LabelInfoRecipients.TabIndex = 0
        Me.LabelInfoRecipients.Text = "Specify recipients"
        '
        'PanelMailSubject
        '
        Me.PanelMailSubject.Controls.Add(Me.ButtonSubjectInsert)
        Me.PanelMailSubject.Controls.Add(Me.ListBoxSubjectData)
        Me.PanelMailSubject.Controls.Add(Me.LabelSubjectData)
        Me.PanelMailSubject.Controls.Add(Me.TextBoxSubject)
        Me.PanelMailSubject.Controls.Add(Me.LabelSubjectCode)
        Me.PanelMailSubject.Controls.Add(Me.LabelInfoSubject)
        Me.PanelMailSubject.Location = New System.Drawing.Point(12, 12)
        Me.PanelMailSubject.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelMailSubject.Name = "PanelMailSubject"
        Me.PanelMailSubject.Size = New System.Drawing.Size(528, 408)
        Me.PanelMailSubject.TabIndex = 21
        Me.PanelMailSubject.Visible = False
        '
        'ButtonSubjectInsert
        '
        Me.ButtonSubjectInsert.Location = New System.Drawing.Point(395, 206)
        Me.ButtonSubjectInsert.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonSubjectInsert.Name = "ButtonSubjectInsert"
        Me.ButtonSubjectInsert.Size = New System.Drawing.Size(117, 31)
        Me.ButtonSubjectInsert.TabIndex = 5
        Me.ButtonSubjectInsert.Text = "Insert"
        Me.ButtonSubjectInsert.UseVisualStyleBackColor = True
        '
        'ListBoxSubjectData
        '
        Me.ListBoxSubjectData.FormattingEnabled = True
        Me.ListBoxSubjectData.ItemHeight = 20
        Me.ListBoxSubjectData.Location = New System.Drawing.Point(12, 242)
        Me.ListBoxSubjectData.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ListBoxSubjectData.Name = "ListBoxSubjectData"
        Me.ListBoxSubjectData.Size = New System.Drawing.Size(500, 144)
        Me.ListBoxSubjectData.TabIndex = 4
        '
        'LabelSubjectData
        '
        Me.LabelSubjectData.AutoSize = True
        Me.LabelSubjectData.Location = New System.Drawing.Point(14, 219)
        Me.LabelSubjectData.Name = "LabelSubjectData"
        Me.LabelSubjectData.Size = New System.Drawing.Size(44, 20)
        Me.LabelSubjectData.TabIndex = 3
        Me.LabelSubjectData.Text = "Data"
        '
        'TextBoxSubject
        '
        Me.TextBoxSubject.Location = New System.Drawing.Point(12, 100)
        Me.TextBoxSubject.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxSubject.Multiline = True
        Me.TextBoxSubject.Name = "TextBoxSubject"
        Me.TextBoxSubject.Size = New System.Drawing.Size(500, 93)
        Me.TextBoxSubject.TabIndex = 2
        '
        'LabelSubjectCode
        '
        Me.LabelSubjectCode.AutoSize = True
        Me.LabelSubjectCode.Location = New System.Drawing.Point(12, 75)
        Me.LabelSubjectCode.Name = "LabelSubjectCode"
        Me.LabelSubjectCode.Size = New System.Drawing.Size(200, 20)
        Me.LabelSubjectCode.TabIndex = 1
        Me.LabelSubjectCode.Text = "Code to specify the subject"
        '
        'LabelInfoSubject
        '
        Me.LabelInfoSubject.Location = New System.Drawing.Point(10, 0)
        Me.LabelInfoSubject.Name = "LabelInfoSubject"
        Me.LabelInfoSubject.Size = New System.Drawing.Size(500, 42)
        Me.LabelInfoSubject.TabIndex = 0
        Me.LabelInfoSubject.Text = "Specify Subject"
        '
        'PanelMailAttachments
        '
        Me.PanelMailAttachments.Controls.Add(Me.ButtonRemoveAttachment)
        Me.PanelMailAttachments.Controls.Add(Me.ButtonAddDocumentToAttachment)
        Me.PanelMailAttachments.Controls.Add(Me.ListBoxAttachments)
        Me.PanelMailAttachments.Controls.Add(Me.ButtonAddFileToAttachments)
        Me.PanelMailAttachments.Controls.Add(Me.ListBoxProcedures)
        Me.PanelMailAttachments.Controls.Add(Me.LabelProcedures)
        Me.PanelMailAttachments.Controls.Add(Me.LabelAttachments)
        Me.PanelMailAttachments.Controls.Add(Me.LabelInfoAttachments)
        Me.PanelMailAttachments.Location = New System.Drawing.Point(12, 12)
        Me.PanelMailAttachments.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelMailAttachments.Name = "PanelMailAttachments"
        Me.PanelMailAttachments.Size = New System.Drawing.Size(528, 408)
        Me.PanelMailAttachments.TabIndex = 22
        Me.PanelMailAttachments.Visible = False
        '
        'ButtonRemoveAttachment
        '
        Me.ButtonRemoveAttachment.Location = New System.Drawing.Point(376, 192)
        Me.ButtonRemoveAttachment.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonRemoveAttachment.Name = "ButtonRemoveAttachment"
        Me.ButtonRemoveAttachment.Size = New System.Drawing.Size(137, 31)
        Me.ButtonRemoveAttachment.TabIndex = 20
        Me.ButtonRemoveAttachment.Text = "Remove"
        Me.ButtonRemoveAttachment.UseVisualStyleBackColor = True
        '
        'ButtonAddDocumentToAttachment
        '
        Me.ButtonAddDocumentToAttachment.Location = New System.Drawing.Point(232, 192)
        Me.ButtonAddDocumentToAttachment.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonAddDocumentToAttachment.Name = "ButtonAddDocumentToAttachment"
        Me.ButtonAddDocumentToAttachment.Size = New System.Drawing.Size(137, 31)
        Me.ButtonAddDocumentToAttachment.TabIndex = 19
        Me.ButtonAddDocumentToAttachment.Text = "Add document"
        Me.ButtonAddDocumentToAttachment.UseVisualStyleBackColor = True
        '
        'ListBoxAttachments
        '
        Me.ListBoxAttachments.FormattingEnabled = True
        Me.ListBoxAttachments.ItemHeight = 20
        Me.ListBoxAttachments.Location = New System.Drawing.Point(12, 100)
        Me.ListBoxAttachments.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ListBoxAttachments.Name = "ListBoxAttachments"
        Me.ListBoxAttachments.Size = New System.Drawing.Size(500, 84)
        Me.ListBoxAttachments.TabIndex = 18
        '
        'ButtonAddFileToAttachments
        '
        Me.ButtonAddFileToAttachments.Location = New System.Drawing.Point(88, 192)
        Me.ButtonAddFileToAttachments.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonAddFileToAttachments.Name = "ButtonAddFileToAttachments"
        Me.ButtonAddFileToAttachments.Size = New System.Drawing.Size(137, 31)
        Me.ButtonAddFileToAttachments.TabIndex = 14
        Me.ButtonAddFileToAttachments.Text = "Add file..."
        Me.ButtonAddFileToAttachments.UseVisualStyleBackColor = True
        '
        'ListBoxProcedures
        '
        Me.ListBoxProcedures.FormattingEnabled = True
        Me.ListBoxProcedures.ItemHeight = 20
        Me.ListBoxProcedures.Location = New System.Drawing.Point(12, 251)
        Me.ListBoxProcedures.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ListBoxProcedures.Name = "ListBoxProcedures"
        Me.ListBoxProcedures.Size = New System.Drawing.Size(500, 144)
        Me.ListBoxProcedures.TabIndex = 15
        '
        'LabelProcedures
        '
        Me.LabelProcedures.AutoSize = True
        Me.LabelProcedures.Location = New System.Drawing.Point(12, 226)
        Me.LabelProcedures.Name = "LabelProcedures"
        Me.LabelProcedures.Size = New System.Drawing.Size(225, 20)
        Me.LabelProcedures.TabIndex = 17
        Me.LabelProcedures.Text = "Document created by process "
        '
        'LabelAttachments
        '
        Me.LabelAttachments.AutoSize = True
        Me.LabelAttachments.Location = New System.Drawing.Point(12, 75)
        Me.LabelAttachments.Name = "LabelAttachments"
        Me.LabelAttachments.Size = New System.Drawing.Size(100, 20)
        Me.LabelAttachments.TabIndex = 16
        Me.LabelAttachments.Text = "Attachments"
        '
        'LabelInfoAttachments
        '
        Me.LabelInfoAttachments.Location = New System.Drawing.Point(10, 0)
        Me.LabelInfoAttachments.Name = "LabelInfoAttachments"
        Me.LabelInfoAttachments.Size = New System.Drawing.Size(500, 42)
        Me.LabelInfoAttachments.TabIndex = 0
        Me.LabelInfoAttachments.Text = "Specify Attachments"
        '
        'DocumentCreationProcessWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(554, 494)
        Me.Controls.Add(Me.LabelDividerTop)
        Me.Controls.Add(Me.PanelMailRecipients)
        Me.Controls.Add(Me.PanelMailAttachments)
        Me.Controls.Add(Me.PanelSingleRecord)
        Me.Controls.Add(Me.PanelMailSubject)
        Me.Controls.Add(Me.PanelSpecifyFilename)
        Me.Controls.Add(Me.PanelTemplate)
        Me.Controls.Add(Me.PanelSaveAsChoice)
        Me.Controls.Add(Me.PanelSingleOrMultiple)
        Me.Controls.Add(Me.PanelSpecifyFolder)
        Me.Controls.Add(Me.PanelSaveAsNoAutomaticOverwriting)
        Me.Controls.Add(Me.PanelSelectedRecords)
        Me.Controls.Add(Me.PanelAllRecords)
        Me.Controls.Add(Me.PanelAdditionalCloseBehaviour)
        Me.Controls.Add(Me.PanelSpecifyType)
        Me.Controls.Add(Me.PanelCode)
        Me.Controls.Add(Me.PanelSource)
        Me.Controls.Add(Me.LabelDivider)
        Me.Controls.Add(Me.ButtonPrevious)
        Me.Controls.Add(Me.ButtonNext)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DocumentCreationProcessWizard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Document Creation Process Wizard"
        Me.PanelSource.ResumeLayout(False)
        Me.PanelSource.PerformLayout()
        Me.TabControlAccess.ResumeLayout(False)
        Me.PanelCode.ResumeLayout(False)
        Me.PanelCode.PerformLayout()
        Me.PanelTemplate.ResumeLayout(False)
        Me.PanelTemplate.PerformLayout()
        Me.PanelSingleOrMultiple.ResumeLayout(False)
        Me.PanelSingleOrMultiple.PerformLayout()
        Me.PanelSingleRecord.ResumeLayout(False)
        Me.PanelSingleRecord.PerformLayout()
        Me.PanelAllRecords.ResumeLayout(False)
        Me.PanelAllRecords.PerformLayout()
        Me.PanelSelectedRecords.ResumeLayout(False)
        Me.PanelSelectedRecords.PerformLayout()
        Me.PanelSaveAsChoice.ResumeLayout(False)
        Me.PanelSaveAsChoice.PerformLayout()
        Me.PanelSaveAsNoAutomaticOverwriting.ResumeLayout(False)
        Me.PanelSaveAsNoAutomaticOverwriting.PerformLayout()
        Me.PanelSpecifyFolder.ResumeLayout(False)
        Me.PanelSpecifyFolder.PerformLayout()
        Me.PanelSpecifyFilename.ResumeLayout(False)
        Me.PanelSpecifyFilename.PerformLayout()
        Me.PanelSpecifyType.ResumeLayout(False)
        Me.PanelAdditionalCloseBehaviour.ResumeLayout(False)
        Me.PanelAdditionalCloseBehaviour.PerformLayout()
        Me.PanelMailRecipients.ResumeLayout(False)
        Me.PanelMailRecipients.PerformLayout()
        Me.TabControlRecipientsSource.ResumeLayout(False)
        Me.TabPageSource.ResumeLayout(False)
        Me.TabPageContacts.ResumeLayout(False)
        Me.TabPageContacts.PerformLayout()
        Me.PanelMailOptions.ResumeLayout(False)
        Me.PanelMailSubject.ResumeLayout(False)
        Me.PanelMailSubject.PerformLayout()
        Me.PanelMailAttachments.ResumeLayout(False)
        Me.PanelMailAttachments.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
