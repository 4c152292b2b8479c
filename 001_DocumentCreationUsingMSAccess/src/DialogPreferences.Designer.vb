<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogPreferences
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogPreferences))
        Me.PanelSave = New System.Windows.Forms.Panel()
        Me.lblOverwriteExplanation = New System.Windows.Forms.Label()
        Me.lblSaveDocumentsExplanation = New System.Windows.Forms.Label()
        Me.lblDocumentsFolderExplanation = New System.Windows.Forms.Label()
        Me.chkOverwrite = New System.Windows.Forms.CheckBox()
        Me.chkSaveDocuments = New System.Windows.Forms.CheckBox()
        Me.lbSuffixExplain = New System.Windows.Forms.Label()
        Me.lblWizardIntro = New System.Windows.Forms.Label()
        Me.btnSelectDefaultDocumentsFolder = New System.Windows.Forms.Button()
        Me.lblDocumentFolder = New System.Windows.Forms.Label()
        Me.txtDefaultDocumentFolder = New System.Windows.Forms.TextBox()
        Me.lblSuffix = New System.Windows.Forms.Label()
        Me.txtSuffix = New System.Windows.Forms.TextBox()
        Me.PanelTemplate = New System.Windows.Forms.Panel()
        Me.lblDefaultTemplateFolderExplanation = New System.Windows.Forms.Label()
        Me.lblDefaultTemplateFolder = New System.Windows.Forms.Label()
        Me.btnSelectDefaultTemplateFolder = New System.Windows.Forms.Button()
        Me.txtDefaultTemplateFolder = New System.Windows.Forms.TextBox()
        Me.PanelFormatting = New System.Windows.Forms.Panel()
        Me.lblFormattingExplanation = New System.Windows.Forms.Label()
        Me.lblDateFormatInText = New System.Windows.Forms.Label()
        Me.txtDateFormatInText = New System.Windows.Forms.TextBox()
        Me.lblDateFormatInFilePath = New System.Windows.Forms.Label()
        Me.txtDateFormatInFilePath = New System.Windows.Forms.TextBox()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripTemplate = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSave = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripExtras = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripFormatting = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripNaming = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripRibbon = New System.Windows.Forms.ToolStripButton()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.PanelExtras = New System.Windows.Forms.Panel()
        Me.lblRecordDocument = New System.Windows.Forms.Label()
        Me.lblAddMacroExplanation = New System.Windows.Forms.Label()
        Me.lblExtrasExplanation = New System.Windows.Forms.Label()
        Me.ChkRecordDocument = New System.Windows.Forms.CheckBox()
        Me.ChkCreateMacro = New System.Windows.Forms.CheckBox()
        Me.PanelNaming = New System.Windows.Forms.Panel()
        Me.lblNamingExplanation = New System.Windows.Forms.Label()
        Me.lblFriendlynameSelected = New System.Windows.Forms.Label()
        Me.txtFriendlynameSelected = New System.Windows.Forms.TextBox()
        Me.lblFriendlynameSingle = New System.Windows.Forms.Label()
        Me.txtFriendlynameSingle = New System.Windows.Forms.TextBox()
        Me.lblFriendlynameAll = New System.Windows.Forms.Label()
        Me.txtFriendlynameAll = New System.Windows.Forms.TextBox()
        Me.lblProcedurenameSelected = New System.Windows.Forms.Label()
        Me.txtProcedurenameSelected = New System.Windows.Forms.TextBox()
        Me.lblProcedurenameSingle = New System.Windows.Forms.Label()
        Me.txtProcedurenameSingle = New System.Windows.Forms.TextBox()
        Me.lblProcedurenameAll = New System.Windows.Forms.Label()
        Me.txtProcedurenameAll = New System.Windows.Forms.TextBox()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.PanelSave.SuspendLayout()
        Me.PanelTemplate.SuspendLayout()
        Me.PanelFormatting.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.PanelExtras.SuspendLayout()
        Me.PanelNaming.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelSave
        '
        Me.PanelSave.Controls.Add(Me.lblOverwriteExplanation)
        Me.PanelSave.Controls.Add(Me.lblSaveDocumentsExplanation)
        Me.PanelSave.Controls.Add(Me.lblDocumentsFolderExplanation)
        Me.PanelSave.Controls.Add(Me.chkOverwrite)
        Me.PanelSave.Controls.Add(Me.chkSaveDocuments)
        Me.PanelSave.Controls.Add(Me.lbSuffixExplain)
        Me.PanelSave.Controls.Add(Me.lblWizardIntro)
        Me.PanelSave.Controls.Add(Me.btnSelectDefaultDocumentsFolder)
        Me.PanelSave.Controls.Add(Me.lblDocumentFolder)
        Me.PanelSave.Controls.Add(Me.txtDefaultDocumentFolder)
        Me.PanelSave.Controls.Add(Me.lblSuffix)
        Me.PanelSave.Controls.Add(Me.txtSuffix)
        Me.PanelSave.Location = New System.Drawing.Point(112, 10)
        Me.PanelSave.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelSave.Name = "PanelSave"
        Me.PanelSave.Size = New System.Drawing.Size(555, 477)
        Me.PanelSave.TabIndex = 3
        '
        'lblOverwriteExplanation
        '
        Me.lblOverwriteExplanation.AutoSize = True
        Me.lblOverwriteExplanation.Location = New System.Drawing.Point(36, 175)
        Me.lblOverwriteExplanation.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOverwriteExplanation.MaximumSize = New System.Drawing.Size(525, 0)
        Me.lblOverwriteExplanation.Name = "lblOverwriteExplanation"
        Me.lblOverwriteExplanation.Size = New System.Drawing.Size(504, 40)
        Me.lblOverwriteExplanation.TabIndex = 14
        Me.lblOverwriteExplanation.Text = "Is overwriting documents by a newer version generally acceptable or is having ve" &
    "rsions preferable as default in the wizard."
        '
        'lblSaveDocumentsExplanation
        '
        Me.lblSaveDocumentsExplanation.AutoSize = True
        Me.lblSaveDocumentsExplanation.Location = New System.Drawing.Point(36, 100)
        Me.lblSaveDocumentsExplanation.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSaveDocumentsExplanation.Name = "lblSaveDocumentsExplanation"
        Me.lblSaveDocumentsExplanation.Size = New System.Drawing.Size(477, 20)
        Me.lblSaveDocumentsExplanation.TabIndex = 13
        Me.lblSaveDocumentsExplanation.Text = "Indicate if you generally want documents to be automatically saved"
        '
        'lblDocumentsFolderExplanation
        '
        Me.lblDocumentsFolderExplanation.AutoSize = True
        Me.lblDocumentsFolderExplanation.Location = New System.Drawing.Point(36, 294)
        Me.lblDocumentsFolderExplanation.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDocumentsFolderExplanation.MaximumSize = New System.Drawing.Size(450, 0)
        Me.lblDocumentsFolderExplanation.Name = "lblDocumentsFolderExplanation"
        Me.lblDocumentsFolderExplanation.Size = New System.Drawing.Size(409, 40)
        Me.lblDocumentsFolderExplanation.TabIndex = 12
        Me.lblDocumentsFolderExplanation.Text = "The normal starting point for where you will store created documents. "
        '
        'chkOverwrite
        '
        Me.chkOverwrite.AutoSize = True
        Me.chkOverwrite.Location = New System.Drawing.Point(8, 131)
        Me.chkOverwrite.Name = "chkOverwrite"
        Me.chkOverwrite.Size = New System.Drawing.Size(101, 24)
        Me.chkOverwrite.TabIndex = 2
        Me.chkOverwrite.Text = "Overwrite"
        Me.chkOverwrite.UseVisualStyleBackColor = True
        '
        'chkSaveDocuments
        '
        Me.chkSaveDocuments.AutoSize = True
        Me.chkSaveDocuments.Location = New System.Drawing.Point(8, 66)
        Me.chkSaveDocuments.Name = "chkSaveDocuments"
        Me.chkSaveDocuments.Size = New System.Drawing.Size(154, 24)
        Me.chkSaveDocuments.TabIndex = 1
        Me.chkSaveDocuments.Text = "Save documents"
        Me.chkSaveDocuments.UseVisualStyleBackColor = True
        '
        'lbSuffixExplain
        '
        Me.lbSuffixExplain.AutoSize = True
        Me.lbSuffixExplain.Location = New System.Drawing.Point(39, 395)
        Me.lbSuffixExplain.MaximumSize = New System.Drawing.Size(525, 0)
        Me.lbSuffixExplain.Name = "lbSuffixExplain"
        Me.lbSuffixExplain.Size = New System.Drawing.Size(518, 40)
        Me.lbSuffixExplain.TabIndex = 9
        Me.lbSuffixExplain.Text = "Used to make document name in case another document already exists with the propo" &
    "sed name and overwriting is not allowed"
        '
        'lblWizardIntro
        '
        Me.lblWizardIntro.AutoSize = True
        Me.lblWizardIntro.Location = New System.Drawing.Point(3, 9)
        Me.lblWizardIntro.MaximumSize = New System.Drawing.Size(525, 0)
        Me.lblWizardIntro.Name = "lblWizardIntro"
        Me.lblWizardIntro.Size = New System.Drawing.Size(476, 40)
        Me.lblWizardIntro.TabIndex = 8
        Me.lblWizardIntro.Text = "All preferences below appear as defaults in the wizard that can be replaced by a " &
    "more suitable value in the wizard if required"
        '
        'btnSelectDefaultDocumentsFolder
        '
        Me.btnSelectDefaultDocumentsFolder.Location = New System.Drawing.Point(492, 252)
        Me.btnSelectDefaultDocumentsFolder.Name = "btnSelectDefaultDocumentsFolder"
        Me.btnSelectDefaultDocumentsFolder.Size = New System.Drawing.Size(40, 34)
        Me.btnSelectDefaultDocumentsFolder.TabIndex = 4
        Me.btnSelectDefaultDocumentsFolder.Text = "..."
        Me.btnSelectDefaultDocumentsFolder.UseVisualStyleBackColor = True
        '
        'lblDocumentFolder
        '
        Me.lblDocumentFolder.AutoSize = True
        Me.lblDocumentFolder.Location = New System.Drawing.Point(3, 260)
        Me.lblDocumentFolder.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDocumentFolder.Name = "lblDocumentFolder"
        Me.lblDocumentFolder.Size = New System.Drawing.Size(127, 20)
        Me.lblDocumentFolder.TabIndex = 4
        Me.lblDocumentFolder.Text = "Document folder"
        '
        'txtDefaultDocumentFolder
        '
        Me.txtDefaultDocumentFolder.Location = New System.Drawing.Point(144, 255)
        Me.txtDefaultDocumentFolder.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtDefaultDocumentFolder.Name = "txtDefaultDocumentFolder"
        Me.txtDefaultDocumentFolder.Size = New System.Drawing.Size(338, 26)
        Me.txtDefaultDocumentFolder.TabIndex = 3
        Me.txtDefaultDocumentFolder.Text = "c:\Documents"
        '
        'lblSuffix
        '
        Me.lblSuffix.AutoSize = True
        Me.lblSuffix.Location = New System.Drawing.Point(3, 363)
        Me.lblSuffix.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSuffix.Name = "lblSuffix"
        Me.lblSuffix.Size = New System.Drawing.Size(49, 20)
        Me.lblSuffix.TabIndex = 6
        Me.lblSuffix.Text = "Suffix"
        '
        'txtSuffix
        '
        Me.txtSuffix.Location = New System.Drawing.Point(144, 360)
        Me.txtSuffix.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtSuffix.Name = "txtSuffix"
        Me.txtSuffix.Size = New System.Drawing.Size(40, 26)
        Me.txtSuffix.TabIndex = 5
        Me.txtSuffix.Text = "(#)"
        '
        'PanelTemplate
        '
        Me.PanelTemplate.Controls.Add(Me.lblDefaultTemplateFolderExplanation)
        Me.PanelTemplate.Controls.Add(Me.lblDefaultTemplateFolder)
        Me.PanelTemplate.Controls.Add(Me.btnSelectDefaultTemplateFolder)
        Me.PanelTemplate.Controls.Add(Me.txtDefaultTemplateFolder)
        Me.PanelTemplate.Location = New System.Drawing.Point(112, 10)
        Me.PanelTemplate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelTemplate.Name = "PanelTemplate"
        Me.PanelTemplate.Size = New System.Drawing.Size(534, 468)
        Me.PanelTemplate.TabIndex = 11
        '
        'lblDefaultTemplateFolderExplanation
        '
        Me.lblDefaultTemplateFolderExplanation.AutoSize = True
        Me.lblDefaultTemplateFolderExplanation.Location = New System.Drawing.Point(40, 65)
        Me.lblDefaultTemplateFolderExplanation.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDefaultTemplateFolderExplanation.MaximumSize = New System.Drawing.Size(525, 62)
        Me.lblDefaultTemplateFolderExplanation.Name = "lblDefaultTemplateFolderExplanation"
        Me.lblDefaultTemplateFolderExplanation.Size = New System.Drawing.Size(489, 40)
        Me.lblDefaultTemplateFolderExplanation.TabIndex = 7
        Me.lblDefaultTemplateFolderExplanation.Text = "Used as default value for where to store templates you create in the wizard."
        '
        'lblDefaultTemplateFolder
        '
        Me.lblDefaultTemplateFolder.AutoSize = True
        Me.lblDefaultTemplateFolder.Location = New System.Drawing.Point(9, 18)
        Me.lblDefaultTemplateFolder.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDefaultTemplateFolder.Name = "lblDefaultTemplateFolder"
        Me.lblDefaultTemplateFolder.Size = New System.Drawing.Size(111, 20)
        Me.lblDefaultTemplateFolder.TabIndex = 6
        Me.lblDefaultTemplateFolder.Text = "Template path"
        '
        'btnSelectDefaultTemplateFolder
        '
        Me.btnSelectDefaultTemplateFolder.Location = New System.Drawing.Point(474, 11)
        Me.btnSelectDefaultTemplateFolder.Name = "btnSelectDefaultTemplateFolder"
        Me.btnSelectDefaultTemplateFolder.Size = New System.Drawing.Size(40, 34)
        Me.btnSelectDefaultTemplateFolder.TabIndex = 2
        Me.btnSelectDefaultTemplateFolder.Text = "..."
        Me.btnSelectDefaultTemplateFolder.UseVisualStyleBackColor = True
        '
        'txtDefaultTemplateFolder
        '
        Me.txtDefaultTemplateFolder.Location = New System.Drawing.Point(152, 14)
        Me.txtDefaultTemplateFolder.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtDefaultTemplateFolder.Name = "txtDefaultTemplateFolder"
        Me.txtDefaultTemplateFolder.Size = New System.Drawing.Size(313, 26)
        Me.txtDefaultTemplateFolder.TabIndex = 0
        '
        'PanelFormatting
        '
        Me.PanelFormatting.Controls.Add(Me.lblFormattingExplanation)
        Me.PanelFormatting.Controls.Add(Me.lblDateFormatInText)
        Me.PanelFormatting.Controls.Add(Me.txtDateFormatInText)
        Me.PanelFormatting.Controls.Add(Me.lblDateFormatInFilePath)
        Me.PanelFormatting.Controls.Add(Me.txtDateFormatInFilePath)
        Me.PanelFormatting.Location = New System.Drawing.Point(112, 10)
        Me.PanelFormatting.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelFormatting.Name = "PanelFormatting"
        Me.PanelFormatting.Size = New System.Drawing.Size(537, 469)
        Me.PanelFormatting.TabIndex = 11
        '
        'lblFormattingExplanation
        '
        Me.lblFormattingExplanation.AutoSize = True
        Me.lblFormattingExplanation.Location = New System.Drawing.Point(9, 8)
        Me.lblFormattingExplanation.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFormattingExplanation.MaximumSize = New System.Drawing.Size(525, 0)
        Me.lblFormattingExplanation.Name = "lblFormattingExplanation"
        Me.lblFormattingExplanation.Size = New System.Drawing.Size(520, 40)
        Me.lblFormattingExplanation.TabIndex = 11
        Me.lblFormattingExplanation.Text = "Apply VB formatting expressions that are suitable for representing dates in their" &
    " use context."
        '
        'lblDateFormatInText
        '
        Me.lblDateFormatInText.AutoSize = True
        Me.lblDateFormatInText.Location = New System.Drawing.Point(9, 160)
        Me.lblDateFormatInText.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDateFormatInText.Name = "lblDateFormatInText"
        Me.lblDateFormatInText.Size = New System.Drawing.Size(90, 20)
        Me.lblDateFormatInText.TabIndex = 10
        Me.lblDateFormatInText.Text = "Date in text"
        '
        'txtDateFormatInText
        '
        Me.txtDateFormatInText.Location = New System.Drawing.Point(176, 155)
        Me.txtDateFormatInText.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtDateFormatInText.Name = "txtDateFormatInText"
        Me.txtDateFormatInText.Size = New System.Drawing.Size(184, 26)
        Me.txtDateFormatInText.TabIndex = 9
        '
        'lblDateFormatInFilePath
        '
        Me.lblDateFormatInFilePath.AutoSize = True
        Me.lblDateFormatInFilePath.Location = New System.Drawing.Point(9, 100)
        Me.lblDateFormatInFilePath.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDateFormatInFilePath.Name = "lblDateFormatInFilePath"
        Me.lblDateFormatInFilePath.Size = New System.Drawing.Size(120, 20)
        Me.lblDateFormatInFilePath.TabIndex = 8
        Me.lblDateFormatInFilePath.Text = "Date in file path"
        '
        'txtDateFormatInFilePath
        '
        Me.txtDateFormatInFilePath.Location = New System.Drawing.Point(176, 95)
        Me.txtDateFormatInFilePath.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtDateFormatInFilePath.Name = "txtDateFormatInFilePath"
        Me.txtDateFormatInFilePath.Size = New System.Drawing.Size(184, 26)
        Me.txtDateFormatInFilePath.TabIndex = 7
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(30, 20)
        Me.ToolStripButton1.Text = "ToolStripButton1"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Left
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripTemplate, Me.ToolStripNaming, Me.ToolStripSave, Me.ToolStripFormatting, Me.ToolStripExtras, Me.ToolStripRibbon})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.ToolStrip1.Size = New System.Drawing.Size(107, 548)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripTemplate
        '
        Me.ToolStripTemplate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripTemplate.Image = CType(resources.GetObject("ToolStripTemplate.Image"), System.Drawing.Image)
        Me.ToolStripTemplate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripTemplate.Name = "ToolStripTemplate"
        Me.ToolStripTemplate.Size = New System.Drawing.Size(100, 29)
        Me.ToolStripTemplate.Text = "Template"
        Me.ToolStripTemplate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripSave
        '
        Me.ToolStripSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripSave.Image = CType(resources.GetObject("ToolStripSave.Image"), System.Drawing.Image)
        Me.ToolStripSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSave.Name = "ToolStripSave"
        Me.ToolStripSave.Size = New System.Drawing.Size(100, 29)
        Me.ToolStripSave.Text = "Save"
        Me.ToolStripSave.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripExtras
        '
        Me.ToolStripExtras.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripExtras.Image = CType(resources.GetObject("ToolStripExtras.Image"), System.Drawing.Image)
        Me.ToolStripExtras.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripExtras.Name = "ToolStripExtras"
        Me.ToolStripExtras.Size = New System.Drawing.Size(100, 29)
        Me.ToolStripExtras.Text = "Extras"
        Me.ToolStripExtras.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripFormatting
        '
        Me.ToolStripFormatting.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripFormatting.Image = CType(resources.GetObject("ToolStripFormatting.Image"), System.Drawing.Image)
        Me.ToolStripFormatting.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripFormatting.Name = "ToolStripFormatting"
        Me.ToolStripFormatting.Size = New System.Drawing.Size(100, 29)
        Me.ToolStripFormatting.Text = "Formatting"
        Me.ToolStripFormatting.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripNaming
        '
        Me.ToolStripNaming.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripNaming.Image = CType(resources.GetObject("ToolStripNaming.Image"), System.Drawing.Image)
        Me.ToolStripNaming.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripNaming.Name = "ToolStripNaming"
        Me.ToolStripNaming.Size = New System.Drawing.Size(100, 29)
        Me.ToolStripNaming.Text = "Naming"
        Me.ToolStripNaming.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripRibbon
        '
        Me.ToolStripRibbon.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripRibbon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripRibbon.Image = CType(resources.GetObject("ToolStripRibbon.Image"), System.Drawing.Image)
        Me.ToolStripRibbon.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripRibbon.Name = "ToolStripRibbon"
        Me.ToolStripRibbon.Size = New System.Drawing.Size(100, 29)
        Me.ToolStripRibbon.Text = "Ribbon"
        Me.ToolStripRibbon.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(412, 492)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(110, 43)
        Me.btnOK.TabIndex = 9
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(544, 492)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(110, 43)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'PanelExtras
        '
        Me.PanelExtras.Controls.Add(Me.lblRecordDocument)
        Me.PanelExtras.Controls.Add(Me.lblAddMacroExplanation)
        Me.PanelExtras.Controls.Add(Me.lblExtrasExplanation)
        Me.PanelExtras.Controls.Add(Me.ChkRecordDocument)
        Me.PanelExtras.Controls.Add(Me.ChkCreateMacro)
        Me.PanelExtras.Location = New System.Drawing.Point(112, 10)
        Me.PanelExtras.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelExtras.Name = "PanelExtras"
        Me.PanelExtras.Size = New System.Drawing.Size(537, 477)
        Me.PanelExtras.TabIndex = 7
        '
        'lblRecordDocument
        '
        Me.lblRecordDocument.AutoSize = True
        Me.lblRecordDocument.Location = New System.Drawing.Point(48, 222)
        Me.lblRecordDocument.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblRecordDocument.MaximumSize = New System.Drawing.Size(450, 62)
        Me.lblRecordDocument.Name = "lblRecordDocument"
        Me.lblRecordDocument.Size = New System.Drawing.Size(422, 40)
        Me.lblRecordDocument.TabIndex = 7
        Me.lblRecordDocument.Text = "Record details concerning newly created document(s) to a Documents table"
        '
        'lblAddMacroExplanation
        '
        Me.lblAddMacroExplanation.AutoSize = True
        Me.lblAddMacroExplanation.Location = New System.Drawing.Point(48, 131)
        Me.lblAddMacroExplanation.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAddMacroExplanation.Name = "lblAddMacroExplanation"
        Me.lblAddMacroExplanation.Size = New System.Drawing.Size(394, 20)
        Me.lblAddMacroExplanation.TabIndex = 6
        Me.lblAddMacroExplanation.Text = "Add an Access macro object that starts the procedure."
        '
        'lblExtrasExplanation
        '
        Me.lblExtrasExplanation.AutoSize = True
        Me.lblExtrasExplanation.Location = New System.Drawing.Point(15, 23)
        Me.lblExtrasExplanation.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblExtrasExplanation.MaximumSize = New System.Drawing.Size(450, 62)
        Me.lblExtrasExplanation.Name = "lblExtrasExplanation"
        Me.lblExtrasExplanation.Size = New System.Drawing.Size(442, 40)
        Me.lblExtrasExplanation.TabIndex = 5
        Me.lblExtrasExplanation.Text = "Default choices whether to add extra features to the system when defining documen" &
    "t creation processes using the wizard."
        '
        'ChkRecordDocument
        '
        Me.ChkRecordDocument.AutoSize = True
        Me.ChkRecordDocument.Location = New System.Drawing.Point(15, 175)
        Me.ChkRecordDocument.Name = "ChkRecordDocument"
        Me.ChkRecordDocument.Size = New System.Drawing.Size(162, 24)
        Me.ChkRecordDocument.TabIndex = 4
        Me.ChkRecordDocument.Text = "Record document"
        Me.ChkRecordDocument.UseVisualStyleBackColor = True
        '
        'ChkCreateMacro
        '
        Me.ChkCreateMacro.AutoSize = True
        Me.ChkCreateMacro.Location = New System.Drawing.Point(15, 92)
        Me.ChkCreateMacro.Name = "ChkCreateMacro"
        Me.ChkCreateMacro.Size = New System.Drawing.Size(131, 24)
        Me.ChkCreateMacro.TabIndex = 3
        Me.ChkCreateMacro.Text = "Create macro"
        Me.ChkCreateMacro.UseVisualStyleBackColor = True
        '
        'PanelNaming
        '
        Me.PanelNaming.Controls.Add(Me.lblNamingExplanation)
        Me.PanelNaming.Controls.Add(Me.lblFriendlynameSelected)
        Me.PanelNaming.Controls.Add(Me.txtFriendlynameSelected)
        Me.PanelNaming.Controls.Add(Me.lblFriendlynameSingle)
        Me.PanelNaming.Controls.Add(Me.txtFriendlynameSingle)
        Me.PanelNaming.Controls.Add(Me.lblFriendlynameAll)
        Me.PanelNaming.Controls.Add(Me.txtFriendlynameAll)
        Me.PanelNaming.Controls.Add(Me.lblProcedurenameSelected)
        Me.PanelNaming.Controls.Add(Me.txtProcedurenameSelected)
        Me.PanelNaming.Controls.Add(Me.lblProcedurenameSingle)
        Me.PanelNaming.Controls.Add(Me.txtProcedurenameSingle)
        Me.PanelNaming.Controls.Add(Me.lblProcedurenameAll)
        Me.PanelNaming.Controls.Add(Me.txtProcedurenameAll)
        Me.PanelNaming.Location = New System.Drawing.Point(112, 10)
        Me.PanelNaming.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelNaming.Name = "PanelNaming"
        Me.PanelNaming.Size = New System.Drawing.Size(550, 482)
        Me.PanelNaming.TabIndex = 20
        '
        'lblNamingExplanation
        '
        Me.lblNamingExplanation.AutoSize = True
        Me.lblNamingExplanation.Location = New System.Drawing.Point(10, 9)
        Me.lblNamingExplanation.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblNamingExplanation.MaximumSize = New System.Drawing.Size(525, 123)
        Me.lblNamingExplanation.Name = "lblNamingExplanation"
        Me.lblNamingExplanation.Size = New System.Drawing.Size(502, 100)
        Me.lblNamingExplanation.TabIndex = 20
        Me.lblNamingExplanation.Text = resources.GetString("lblNamingExplanation.Text")
        '
        'lblFriendlynameSelected
        '
        Me.lblFriendlynameSelected.AutoSize = True
        Me.lblFriendlynameSelected.Location = New System.Drawing.Point(10, 440)
        Me.lblFriendlynameSelected.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFriendlynameSelected.Name = "lblFriendlynameSelected"
        Me.lblFriendlynameSelected.Size = New System.Drawing.Size(175, 20)
        Me.lblFriendlynameSelected.TabIndex = 18
        Me.lblFriendlynameSelected.Text = "Friendly name Selected"
        '
        'txtFriendlynameSelected
        '
        Me.txtFriendlynameSelected.Location = New System.Drawing.Point(256, 435)
        Me.txtFriendlynameSelected.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtFriendlynameSelected.Name = "txtFriendlynameSelected"
        Me.txtFriendlynameSelected.Size = New System.Drawing.Size(283, 26)
        Me.txtFriendlynameSelected.TabIndex = 17
        '
        'lblFriendlynameSingle
        '
        Me.lblFriendlynameSingle.AutoSize = True
        Me.lblFriendlynameSingle.Location = New System.Drawing.Point(10, 332)
        Me.lblFriendlynameSingle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFriendlynameSingle.Name = "lblFriendlynameSingle"
        Me.lblFriendlynameSingle.Size = New System.Drawing.Size(156, 20)
        Me.lblFriendlynameSingle.TabIndex = 14
        Me.lblFriendlynameSingle.Text = "Friendly name Single"
        '
        'txtFriendlynameSingle
        '
        Me.txtFriendlynameSingle.Location = New System.Drawing.Point(258, 322)
        Me.txtFriendlynameSingle.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtFriendlynameSingle.Name = "txtFriendlynameSingle"
        Me.txtFriendlynameSingle.Size = New System.Drawing.Size(282, 26)
        Me.txtFriendlynameSingle.TabIndex = 13
        '
        'lblFriendlynameAll
        '
        Me.lblFriendlynameAll.AutoSize = True
        Me.lblFriendlynameAll.Location = New System.Drawing.Point(10, 389)
        Me.lblFriendlynameAll.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFriendlynameAll.Name = "lblFriendlynameAll"
        Me.lblFriendlynameAll.Size = New System.Drawing.Size(129, 20)
        Me.lblFriendlynameAll.TabIndex = 16
        Me.lblFriendlynameAll.Text = "Friendly name All"
        '
        'txtFriendlynameAll
        '
        Me.txtFriendlynameAll.Location = New System.Drawing.Point(256, 385)
        Me.txtFriendlynameAll.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtFriendlynameAll.Name = "txtFriendlynameAll"
        Me.txtFriendlynameAll.Size = New System.Drawing.Size(283, 26)
        Me.txtFriendlynameAll.TabIndex = 15
        '
        'lblProcedurenameSelected
        '
        Me.lblProcedurenameSelected.AutoSize = True
        Me.lblProcedurenameSelected.Location = New System.Drawing.Point(10, 271)
        Me.lblProcedurenameSelected.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblProcedurenameSelected.Name = "lblProcedurenameSelected"
        Me.lblProcedurenameSelected.Size = New System.Drawing.Size(193, 20)
        Me.lblProcedurenameSelected.TabIndex = 12
        Me.lblProcedurenameSelected.Text = "Procedure name Selected"
        '
        'txtProcedurenameSelected
        '
        Me.txtProcedurenameSelected.Location = New System.Drawing.Point(256, 266)
        Me.txtProcedurenameSelected.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtProcedurenameSelected.Name = "txtProcedurenameSelected"
        Me.txtProcedurenameSelected.Size = New System.Drawing.Size(283, 26)
        Me.txtProcedurenameSelected.TabIndex = 11
        '
        'lblProcedurenameSingle
        '
        Me.lblProcedurenameSingle.AutoSize = True
        Me.lblProcedurenameSingle.Location = New System.Drawing.Point(8, 157)
        Me.lblProcedurenameSingle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblProcedurenameSingle.Name = "lblProcedurenameSingle"
        Me.lblProcedurenameSingle.Size = New System.Drawing.Size(174, 20)
        Me.lblProcedurenameSingle.TabIndex = 8
        Me.lblProcedurenameSingle.Text = "Procedure name Single"
        '
        'txtProcedurenameSingle
        '
        Me.txtProcedurenameSingle.Location = New System.Drawing.Point(256, 152)
        Me.txtProcedurenameSingle.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtProcedurenameSingle.Name = "txtProcedurenameSingle"
        Me.txtProcedurenameSingle.Size = New System.Drawing.Size(283, 26)
        Me.txtProcedurenameSingle.TabIndex = 7
        '
        'lblProcedurenameAll
        '
        Me.lblProcedurenameAll.AutoSize = True
        Me.lblProcedurenameAll.Location = New System.Drawing.Point(8, 212)
        Me.lblProcedurenameAll.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblProcedurenameAll.Name = "lblProcedurenameAll"
        Me.lblProcedurenameAll.Size = New System.Drawing.Size(147, 20)
        Me.lblProcedurenameAll.TabIndex = 10
        Me.lblProcedurenameAll.Text = "Procedure name All"
        '
        'txtProcedurenameAll
        '
        Me.txtProcedurenameAll.Location = New System.Drawing.Point(256, 209)
        Me.txtProcedurenameAll.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtProcedurenameAll.Name = "txtProcedurenameAll"
        Me.txtProcedurenameAll.Size = New System.Drawing.Size(283, 26)
        Me.txtProcedurenameAll.TabIndex = 9
        '
        'TreeView1
        '
        Me.TreeView1.BackColor = System.Drawing.SystemColors.Window
        Me.TreeView1.CheckBoxes = True
        Me.TreeView1.Location = New System.Drawing.Point(112, 6)
        Me.TreeView1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(535, 459)
        Me.TreeView1.TabIndex = 21
        '
        'DialogPreferences
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(674, 548)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.PanelSave)
        Me.Controls.Add(Me.PanelTemplate)
        Me.Controls.Add(Me.PanelExtras)
        Me.Controls.Add(Me.PanelFormatting)
        Me.Controls.Add(Me.PanelNaming)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogPreferences"
        Me.Text = "Preferences"
        Me.PanelSave.ResumeLayout(False)
        Me.PanelSave.PerformLayout()
        Me.PanelTemplate.ResumeLayout(False)
        Me.PanelTemplate.PerformLayout()
        Me.PanelFormatting.ResumeLayout(False)
        Me.PanelFormatting.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.PanelExtras.ResumeLayout(False)
        Me.PanelExtras.PerformLayout()
        Me.PanelNaming.ResumeLayout(False)
        Me.PanelNaming.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PanelSave As Panel
    Friend WithEvents lblSuffix As Label
    Friend WithEvents txtSuffix As TextBox
    Friend WithEvents ToolStripButton1 As ToolStripButton
    Friend WithEvents lblDocumentFolder As Label
    Friend WithEvents txtDefaultDocumentFolder As TextBox
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ToolStripRibbon As ToolStripButton
    Friend WithEvents ToolStripSave As ToolStripButton
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnSelectDefaultDocumentsFolder As Button
    Friend WithEvents lblWizardIntro As Label
    Friend WithEvents lbSuffixExplain As Label
    Friend WithEvents chkSaveDocuments As CheckBox
    Friend WithEvents PanelTemplate As Panel
    Friend WithEvents lblDefaultTemplateFolder As Label
    Friend WithEvents btnSelectDefaultTemplateFolder As Button
    Friend WithEvents txtDefaultTemplateFolder As TextBox
    Friend WithEvents ToolStripTemplate As ToolStripButton
    Friend WithEvents chkOverwrite As CheckBox
    Friend WithEvents ToolStripExtras As ToolStripButton
    Friend WithEvents ToolStripFormatting As ToolStripButton
    Friend WithEvents PanelExtras As Panel
    Friend WithEvents ChkRecordDocument As CheckBox
    Friend WithEvents ChkCreateMacro As CheckBox
    Friend WithEvents PanelFormatting As Panel
    Friend WithEvents lblDateFormatInFilePath As Label
    Friend WithEvents txtDateFormatInFilePath As TextBox
    Friend WithEvents ToolStripNaming As ToolStripButton
    Friend WithEvents PanelNaming As Panel
    Friend WithEvents lblFriendlynameSelected As Label
    Friend WithEvents txtFriendlynameSelected As TextBox
    Friend WithEvents lblFriendlynameSingle As Label
    Friend WithEvents txtFriendlynameSingle As TextBox
    Friend WithEvents lblFriendlynameAll As Label
    Friend WithEvents txtFriendlynameAll As TextBox
    Friend WithEvents lblProcedurenameSelected As Label
    Friend WithEvents txtProcedurenameSelected As TextBox
    Friend WithEvents lblProcedurenameSingle As Label
    Friend WithEvents txtProcedurenameSingle As TextBox
    Friend WithEvents lblProcedurenameAll As Label
    Friend WithEvents txtProcedurenameAll As TextBox
    Friend WithEvents lblDateFormatInText As Label
    Friend WithEvents txtDateFormatInText As TextBox
    Friend WithEvents lblDefaultTemplateFolderExplanation As Label
    Friend WithEvents lblRecordDocument As Label
    Friend WithEvents lblAddMacroExplanation As Label
    Friend WithEvents lblExtrasExplanation As Label
    Friend WithEvents lblOverwriteExplanation As Label
    Friend WithEvents lblSaveDocumentsExplanation As Label
    Friend WithEvents lblDocumentsFolderExplanation As Label
    Friend WithEvents lblFormattingExplanation As Label
    Friend WithEvents lblNamingExplanation As Label
    Friend WithEvents TreeView1 As TreeView
End Class
