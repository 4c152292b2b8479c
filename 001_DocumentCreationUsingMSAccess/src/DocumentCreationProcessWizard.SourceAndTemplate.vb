Imports System.IO
Imports Microsoft.Office.Interop

''' <summary>
''' Page selection, the source object and its elements, the template hand-off to the designer
''' and Finish.
''' </summary>
Partial Public Class DocumentCreationProcessWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The name of the form, table or query chosen on the Source page.
    ''' </summary>
    Friend Function ObjectName() As String
        Return CStr(ListBoxObjects.SelectedItem)
    End Function

    Private Function ObjectTypeName() As String
        Return CType(TabControlAccess.SelectedIndex, DocumentProcessCreatorCore.AccessObjectType).ToString()
    End Function

    ''' <summary>
    ''' Shows the panel of the current page, records the page as visited and sets the buttons.
    ''' </summary>
    Private Sub SelectWizardPage()
        Dim panels As Panel() = {PanelSource, PanelMailRecipients, PanelMailSubject, PanelTemplate, PanelMailOptions,
                                 PanelMailAttachments, PanelSingleOrMultiple, PanelSingleRecord, PanelAllRecords,
                                 PanelSelectedRecords, PanelSaveAsChoice, PanelSpecifyType, PanelSpecifyFolder,
                                 PanelSpecifyFilename, PanelSaveAsNoAutomaticOverwriting, PanelAdditionalCloseBehaviour, PanelCode}
        For i As Integer = 0 To panels.Length - 1
            panels(i).Visible = (i = _currentWizardPageIndex)
        Next
        AddVisitedPage(_currentWizardPageIndex)
        ' The name pages start with the default names of the processes.
        If _currentWizardPageIndex >= WizardPageIndex.SingleRecord AndAlso _currentWizardPageIndex <= WizardPageIndex.SelectedRecords Then
            SetProcedureName()
            Dim i As Integer = _currentWizardPageIndex - WizardPageIndex.SingleRecord
            Dim nameBox As TextBox = {TextBoxProcedureNameSingleRecord, TextBoxProcedureNameAllRecords, TextBoxProcedureNameSelectedRecords}(i)
            Dim friendlyBox As TextBox = {TextBoxFriendlyNameSingleRecord, TextBoxFriendlyNameAllRecords, TextboxFriendlyNameSelectedRecords}(i)
            If nameBox.Text.Trim().Length = 0 Then nameBox.Text = _procedureName(i)
            If friendlyBox.Text.Trim().Length = 0 Then friendlyBox.Text = _friendlyName(i)
        End If
        ButtonNext.Text = If(_currentWizardPageIndex = WizardPageIndex.Code, "Finish", "Next")
        EnableNextPrevious()
    End Sub

    ''' <summary>
    ''' Lists the forms, tables or queries of the chosen tab.
    ''' </summary>
    Friend Sub ProcessingAccess()
        _selectedObjectType = {Access.AcObjectType.acForm, Access.AcObjectType.acTable, Access.AcObjectType.acQuery}(Math.Max(TabControlAccess.SelectedIndex, 0))
        ListBoxObjects.Items.Clear()
        _elements.Clear()
        Dim names As List(Of String)
        Select Case _selectedObjectType
            Case Access.AcObjectType.acForm
                names = AccessHelper.Forms()
            Case Access.AcObjectType.acTable
                names = AccessHelper.Tables()
            Case Else
                names = AccessHelper.Queries()
        End Select
        ListBoxObjects.Items.AddRange(names.ToArray())
        EnableNextPrevious()
    End Sub

    ''' <summary>
    ''' Reads the elements of the chosen object: a form's suitable controls, or the fields of a
    ''' table or query.
    ''' </summary>
    Private Sub ListBoxObjects_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBoxObjects.SelectedIndexChanged
        _elements.Clear()
        _subFormControls.Clear()
        If ListBoxObjects.SelectedItem IsNot Nothing Then
            If _selectedObjectType = Access.AcObjectType.acForm Then
                Dim close As Boolean = False
                Dim accessForm As Object = AccessHelper.GetAccessForm(ObjectName(), close)
                If accessForm IsNot Nothing Then AccessHelper.GetAccessFormSuitableControls(accessForm, _elements, _subFormControls)
                If close Then AccessHelper.CloseForm(ObjectName())
            Else
                _elements.AddRange(AccessHelper.GetFields(ObjectName()))
            End If
        End If
        EnableNextPrevious()
    End Sub

    ''' <summary>
    ''' Starts the designer on a new template (or the default template when it exists).
    ''' </summary>
    Private Sub CreateTemplate()
        Dim xml As XDocument = PrepareTemplateHandOff()
        If _destApp.CreateTemplate(_templateFile, _defaultTemplateFile, _tempFile, ComboBoxBasedOn.Text.Trim(), xml) Then
            FileDialogFilters = _destApp.FileDialogFilters
        End If
    End Sub

    ''' <summary>
    ''' Starts the designer on an existing template.
    ''' </summary>
    Private Sub OpenTemplate(templateFile As String)
        Dim xml As XDocument = PrepareTemplateHandOff()
        If _destApp.OpenTemplate(templateFile, _tempFile, xml) Then
            FileDialogFilters = _destApp.FileDialogFilters
        End If
    End Sub

    ''' <summary>
    ''' Makes the result file the designer writes, notes the designer processes already running,
    ''' hands on the preferences and licence state, and builds the field catalogue.
    ''' </summary>
    Private Function PrepareTemplateHandOff() As XDocument
        SetTempFile(Path.Combine(Path.GetTempPath(), "_" & Guid.NewGuid().ToString() & ".tmp"))
        If Not String.IsNullOrEmpty(_destApp.ProcessName) Then
            _existingDestAppProcesses.AddRange(Process.GetProcessesByName(_destApp.ProcessName).Select(Function(p) p.Id))
        End If
        _destApp.Preferences = _prefs
        _destApp.HasLicenseKey = LicenseManager.IsLicensed
        Return XML2DestApp.CreateXDocument(ObjectName(), ObjectTypeName(), _elements)
    End Function

    ''' <summary>
    ''' Reads the designer's result: line 1 the template, then a bookmark or a "Table,column,..."
    ''' line per field. An empty file means nothing was saved. Runs on a pool thread.
    ''' </summary>
    Private Sub TempFileCreated(sender As Object, e As FileSystemEventArgs)
        Dim lines As String() = Nothing
        For attempt As Integer = 1 To 10
            Try
                lines = File.ReadAllLines(e.FullPath)
                Exit For
            Catch ex As IOException
                Threading.Thread.Sleep(100)
            End Try
        Next
        If lines Is Nothing OrElse lines.Length = 0 OrElse Not IsHandleCreated Then Return
        BeginInvoke(New Action(Sub() ReadTemplateResult(lines)))
    End Sub

    Private Sub ReadTemplateResult(lines As String())
        _templateFile = lines(0)
        _selectedElements.Clear()
        For Each line As String In lines.Skip(1).Where(Function(l) l.Trim().Length > 0)
            Dim parts As String() = line.Split(","c)
            Dim element As AccessControl = _elements.FirstOrDefault(Function(c) c.Bookmark = parts(0))
            If element Is Nothing OrElse _selectedElements.Contains(element) Then Continue For
            If parts.Length > 1 AndAlso element.Columns IsNot Nothing Then
                element.Columns = parts.Skip(1).Select(Function(n) element.Columns.FirstOrDefault(Function(c) c.Name = n)).Where(Function(c) c IsNot Nothing).ToList()
            End If
            _selectedElements.Add(element)
        Next
        ' With the template there, the process can be previewed.
        ButtonPreview.Enabled = File.Exists(_templateFile)
        EnableNextPrevious()
    End Sub

    ''' <summary>
    ''' Fills the lists and defaults: existing procedures and processes, recent templates, the
    ''' template folder and save defaults from the preferences, the save-as types, the objects.
    ''' </summary>
    Private Sub DocumentCreationProcessWizard_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            For Each moduleName As String In AccessHelper.StandardModules()
                _existingProcedures.AddRange(AccessHelper.ModuleProcedures(moduleName, False))
            Next
            If AccessHelper.ProcedureExists("ProcedureAttributes") Then
                _procedures = AccessHelper.Run("ProcedureAttributes")
                _proceduresCount = CInt(_procedures.GetType().InvokeMember("Count", Reflection.BindingFlags.InvokeMethod, Nothing, _procedures, Nothing))
                For i = 1 To _proceduresCount
                    ListBoxProcedures.Items.Add(_procedures.GetType().InvokeMember("Item", Reflection.BindingFlags.InvokeMethod, Nothing, _procedures, New Object() {i})(ProcedureAttributes.Attribute.FriendlyName))
                Next
            End If
        Catch ex As DocumentCreationException
            ' No process has been recorded yet.
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
        End Try
        If File.Exists(_lastUsedTemplatesFile) Then
            _templates.AddRange(File.ReadAllLines(_lastUsedTemplatesFile).Where(Function(t) File.Exists(t)))
            ComboBoxBasedOn.Items.AddRange(_templates.ToArray())
        End If
        TextBoxTemplateFolder.Text = _prefs.TemplateFolder
        TextBoxSuffix.Text = _prefs.Suffix
        TextBoxCodeSpecifyFolder.Text = _prefs.DocumentFolder
        CheckBoxSaveDocuments.Checked = _prefs.SaveDocuments
        CheckBoxOverwriteExisting.Checked = _prefs.Overwrite
        CheckBoxRecordDocuments.Checked = _prefs.RecordDocument
        CheckBoxCreateMacroSingle.Checked = _prefs.CreateMacro
        CheckBoxCreateMacroAll.Checked = _prefs.CreateMacro
        CheckBoxCreateMacroSelected.Checked = _prefs.CreateMacro
        ListBoxSaveAsType.Items.Clear()
        ListBoxSaveAsType.Items.AddRange(_destApp.SaveAsDocumentTypes.ToArray())
        ProcessingAccess()
        SelectWizardPage()
        If AppSettings.UseWizardSimulator() Then
            Dim simulator As New WizardSimulator()
            simulator.Run(Me)
        End If
    End Sub

    ''' <summary>
    ''' Runs the process as a preview: its code goes into module Temp4TOPS, which Close removes.
    ''' </summary>
    Private Sub ButtonPreview_Click(sender As Object, e As EventArgs) Handles ButtonPreview.Click
        SetProcedureName()
        Dim preview As DocumentCreationWizard = CreateProcess()
        preview.IsPreview = True
        preview.OpenVBE = False
        preview.ProcedureNameSingleRecord = Nothing
        preview.ProcedureNameAllRecords = Nothing
        preview.ProcedureNameSelectedRecords = Nothing
        Dim procedureName As String = _procedureName(If(CheckBoxUseDatasheet.Checked, DocumentProcessCreatorCore.ProcessRecord.Current, DocumentProcessCreatorCore.ProcessRecord.All))
        If CheckBoxUseDatasheet.Checked Then preview.ProcedureNameSingleRecord = procedureName Else preview.ProcedureNameAllRecords = procedureName
        If preview.Execute() Then AccessHelper.Application.Run(Helper.NormalizeVBAName(procedureName, 255, "_"))
    End Sub

    Private Sub ListBoxProcedures_DoubleClick(sender As Object, e As EventArgs) Handles ListBoxProcedures.DoubleClick
        ButtonAddDocumentToAttachment_Click(sender, e)
    End Sub

    Private Sub PanelMailRecipients_VisibleChanged(sender As Object, e As EventArgs) Handles PanelMailRecipients.VisibleChanged
        FillFieldLists()
    End Sub

    Private Sub PanelSpecifyFilename_VisibleChanged(sender As Object, e As EventArgs) Handles PanelSpecifyFilename.VisibleChanged, PanelSpecifyFolder.VisibleChanged
        FillFieldLists()
    End Sub

    ''' <summary>
    ''' The fields of the chosen object, by full name, for the recipient, subject, folder and file
    ''' name expressions.
    ''' </summary>
    Private Sub FillFieldLists()
        Dim names As Object() = _elements.Select(Function(c) CObj(c.FullName)).ToArray()
        For Each list As ListBox In {ListBoxRecipientsSource, ListBoxSubjectData, ListBoxDataToFolder, ListBoxDataToFilename}
            list.Items.Clear()
            list.Items.AddRange(names)
        Next
    End Sub

    ''' <summary>
    ''' Builds the process from the pages and writes its code into the database.
    ''' </summary>
    Private Sub Finish()
        If TypeOf _destApp Is DestAppOutlook Then AddMailItem()
        ShowVBE = CheckBoxOpenVBE.Checked
        CreateProcess().Execute()
    End Sub

    Private Function CreateProcess() As DocumentCreationWizard
        Return New DocumentCreationWizard() With {
            .DestinationApplication = _destApp,
            .ProcedureNameSingleRecord = SingleRecordProcedureName,
            .FriendlyNameSingleRecord = SingleRecordFriendlyName,
            .CreateMacroSingleRecord = CheckBoxCreateMacroSingle.Checked,
            .ProcedureNameAllRecords = AllRecordsProcedureName,
            .FriendlyNameAllRecords = AllRecordsFriendlyName,
            .CreateMacroAllRecords = CheckBoxCreateMacroAll.Checked,
            .ProcedureNameSelectedRecords = SelectedRecordsProcedureName,
            .FriendlyNameSelectedRecords = SelectedRecordsFriendlyName,
            .CreateMacroSelectedRecords = CheckBoxCreateMacroSelected.Checked,
            .TemplateFile = _templateFile,
            .TempFile = _tempFile,
            .ObjectType = CType(TabControlAccess.SelectedIndex, DocumentProcessCreatorCore.AccessObjectType),
            .ObjectName = ObjectName(),
            .Elements = If(_selectedElements.Count > 0, _selectedElements, _elements),
            .AllElements = _elements,
            .UseDatasheet = CheckBoxUseDatasheet.Checked,
            .StartFromButton = CheckBoxStartFromButton.Checked,
            .OpenVBE = CheckBoxOpenVBE.Checked,
            .SaveCreatedDocument = CheckBoxSaveDocuments.Checked AndAlso _visitedPages.Contains(WizardPageIndex.SaveAsChoice),
            .UseSaveAsDialog = CheckBoxUseSaveAsDialog.Checked,
            .OverwriteExistingFile = CheckBoxOverwriteExisting.Checked,
            .AddSuffix = RadioButtonSuffixed.Checked,
            .Suffix = TextBoxSuffix.Text.Trim(),
            .AllowReplacingExistingFile = RadioButtonAllowReplacing.Checked,
            .UseSaveAsDialogIfFileAlreadyExists = RadioButtonUseSaveAsDialog.Checked,
            .Folder = If(CheckBoxSpecifyFolder.Checked, TextBoxCodeSpecifyFolder.Text.Trim(), Nothing),
            .FileName = If(CheckBoxSpecifyFile.Checked, TextBoxCodeSpecifyFilename.Text.Trim(), Nothing),
            .CloseDocumentAfterSaving = CheckBoxCloseDocuments.Checked,
            .RecordDocuments = CheckBoxRecordDocuments.Checked,
            .SaveAsType = If(TryCast(ListBoxSaveAsType.SelectedItem, SaveAsType), _destApp.SaveAsDocumentTypes.FirstOrDefault()),
            .FilterIndex = _filterIndex,
            .CloseIntermediate = CheckBoxCloseIntermediate.Checked,
            .DeleteIntermediate = CheckBoxDeleteIntermediate.Checked,
            .OpenExportedDocument = CheckBoxOpenExportedDocument.Checked,
            .CurrentProjectPath = AccessHelper.Application.CurrentProject.Path
        }
    End Function
End Class
