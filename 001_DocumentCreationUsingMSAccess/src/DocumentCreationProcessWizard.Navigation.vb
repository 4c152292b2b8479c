' Drives page-to-page navigation of a wizard that builds document-creation procedures from a
' Microsoft Access object and a template, and keeps the option controls behind those pages
' consistent. ButtonNext_Click validates the current page and picks the next one into
' _currentWizardPageIndex from the destination app type (Outlook or not) and the checkbox states,
' then calls SelectWizardPage. ButtonPrevious_Click goes back through the _visitedPages stack.
' EnableNextPrevious recomputes the button state whenever a watched control changes.
' SetProcedureName prepares positional name lists for the single, all and selected record
' variants, and the template helpers back up, validate and create the template file.
Imports System.ComponentModel
Imports System.IO
Imports DocumentCreationUsingMSAccess.DocumentProcessCreatorCore
Imports DocumentCreationUsingMSAccess.DocumentProcessCreatorCore.AllowedFileExtension
Imports DocumentCreationUsingMSAccess.FileDialogs

Partial Public Class DocumentCreationProcessWizard
	Inherits Form

	''' <summary>
	''' Rebuilds _procedureName and _friendlyName as parallel lists in the fixed order single, all,
	''' selected, so index 0, 1 and 2 always refer to those three variants. A preference such as
	''' "Print_[Template]" has its placeholder replaced by the normalized template name for
	''' procedure names but by the raw file name for friendly names. Without a preference, the
	''' default is "Create" plus ObjectName(), normalized, then "_" and the ProcessRecord member
	''' name, for example "CreateOrders_Current".
	''' </summary>
	Private Sub SetProcedureName()
		Try

			' Clearing first lets this run again after the template changes without appending a
			' second set of three entries.
			_procedureName.Clear()
			_friendlyName.Clear()

			Dim templateName = Path.GetFileNameWithoutExtension(_templateFile)
			Dim normalizedTemplateName = Helper.NormalizeVBAName(templateName, 255, "_")
			Dim defaultSingleProcedureName = Helper.NormalizeVBAName("Create" & ObjectName(), 255, "_")
			Dim procedureNameSingle As String = String.Empty
			Dim friendlyNameSingle As String = String.Empty
			If Not String.IsNullOrEmpty(_prefs.ProcedurenameSingle) Then
				procedureNameSingle = _prefs.ProcedurenameSingle.Replace("[Template]", normalizedTemplateName)
			Else
				procedureNameSingle = defaultSingleProcedureName & "_" & ProcessRecord.Current.ToString()
			End If

			If Not String.IsNullOrEmpty(_prefs.FriendlynameSingle) Then
				friendlyNameSingle = _prefs.FriendlynameSingle.Replace("[Template]", templateName)
			End If
			' An empty friendly name is still added, so the list keeps its three positions.
			_friendlyName.Add(friendlyNameSingle)

			Dim procedureNameAll As String = String.Empty
			Dim friendlyNameAll As String = String.Empty
			If Not String.IsNullOrEmpty(_prefs.ProcedurenameAll) Then
				procedureNameAll = _prefs.ProcedurenameAll.Replace("[Template]", normalizedTemplateName)
			Else
				procedureNameAll = defaultSingleProcedureName & "_" & ProcessRecord.All.ToString()
			End If
			If Not String.IsNullOrEmpty(_prefs.FriendlynameAll) Then
				friendlyNameAll = _prefs.FriendlynameAll.Replace("[Template]", templateName)
			End If
			_friendlyName.Add(friendlyNameAll)

			Dim procedureNameSelected As String = String.Empty
			Dim friendlyNameSelected As String = String.Empty
			If Not String.IsNullOrEmpty(_prefs.ProcedurenameSelected) Then
				procedureNameSelected = _prefs.ProcedurenameSelected.Replace("[Template]", normalizedTemplateName)
			Else
				procedureNameSelected = defaultSingleProcedureName & "_" & ProcessRecord.Selected.ToString()
			End If
			If Not String.IsNullOrEmpty(_prefs.FriendlynameSelected) Then
				friendlyNameSelected = _prefs.FriendlynameSelected.Replace("[Template]", templateName)
			End If
			_friendlyName.Add(friendlyNameSelected)

			' Appends an increasing numeric suffix until the name is free. If
			' "CreateOrders_Current" and "CreateOrders_Current_1" already exist, the stored name
			' becomes "CreateOrders_Current_2".
			Dim name = procedureNameSingle
			Dim i = 0
			Do While _existingProcedures.Contains(name)
				i += 1
				name = procedureNameSingle & "_" & i.ToString()
			Loop
			_procedureName.Add(name)
			i = 0
			name = procedureNameAll
			Do While _existingProcedures.Contains(name)
				i += 1
				name = procedureNameAll & "_" & i.ToString()
			Loop
			_procedureName.Add(name)
			i = 0
			name = procedureNameSelected
			Do While _existingProcedures.Contains(name)
				i += 1
				name = procedureNameSelected & "_" & i.ToString()
			Loop
			_procedureName.Add(name)

		Catch ex As Exception
			' If an exception occurs here, the lists may hold fewer than three entries.
			Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
		End Try
	End Sub

	''' <summary>
	''' Changing the Access object tab reloads the object list for the newly chosen tab.
	''' </summary>
	Private Sub TabControlAccess_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControlAccess.SelectedIndexChanged
		ProcessingAccess()
	End Sub

	''' <summary>
	''' Handles teh click event of the Next button, each tiem moves us to the neaxt page
	''' </summary>
	Friend Sub ButtonNext_Click(sender As Object, e As EventArgs) Handles ButtonNext.Click
		' Each case either leaves the page unchanged with Exit Sub, so SelectWizardPage is not
		' reached and the user stays to correct input, or assigns the next page and falls through
		' to SelectWizardPage.
		Try
			Select Case _currentWizardPageIndex
				' Code is the last page, so Next acts as Finish there.
				Case WizardPageIndex.Code
					' finish
					Me.Close()
					Finish()
					Exit Sub
				Case WizardPageIndex.Source
					' On the first tab, if no controls have been collected yet, the selected form
					' is opened in Access and the selection handler is rerun to gather them. The
					' count is then checked again.
					If _elements.Count = 0 AndAlso TabControlAccess.SelectedIndex = 0 Then
						AccessHelper.OpenForm(CStr(ListBoxObjects.SelectedItem), AccessHelper.FormView.Normal, AccessHelper.WindowMode.Normal)
						ListBoxObjects_SelectedIndexChanged(Nothing, Nothing)
					End If
					If _elements.Count = 0 Then
						MessageBox.Show(Connect.Handle, "There are no controls to use in the template.", AppSettings.AppProduct(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
						Exit Sub
					End If
					' Outlook processes ask for recipients first; every other destination goes
					' straight to the template page.
					If TypeOf _destApp Is DestAppOutlook Then
						_currentWizardPageIndex = WizardPageIndex.MailRecipients
					Else
						_currentWizardPageIndex = WizardPageIndex.Template
					End If
				Case WizardPageIndex.Template
					' A disabled template panel with a template path means the template already
					' exists, and it must not be open in another program before continuing.
					If Not PanelTemplate.Enabled AndAlso Not String.IsNullOrEmpty(_templateFile) Then
						If Helper.FileIsOpen(_templateFile) Then
							MessageBox.Show(Connect.Handle, "Please close  """ & _templateFile & """!", AppSettings.AppProduct(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
							Exit Sub
						End If
					End If
					If TypeOf _destApp Is DestAppOutlook Then
						_currentWizardPageIndex = WizardPageIndex.MailAttachments
					Else
						' Without the datasheet option there is no record-scope choice, and the
						' all-records page is used directly.
						If Not CheckBoxUseDatasheet.Checked Then
							_currentWizardPageIndex = WizardPageIndex.AllRecords
						Else
							_currentWizardPageIndex = WizardPageIndex.SingleOrMultipleRecords
						End If
					End If
				Case WizardPageIndex.MailAttachments
					If Not CheckBoxUseDatasheet.Checked Then
						_currentWizardPageIndex = WizardPageIndex.AllRecords
					Else
						_currentWizardPageIndex = WizardPageIndex.SingleOrMultipleRecords
					End If
				Case WizardPageIndex.SingleOrMultipleRecords
					' Takes the first checked scope in the order single, all, selected.
					' EnableNextPrevious keeps Next disabled until at least one of them is
					' checked.
					If CheckBoxSingle.Checked Then
						_currentWizardPageIndex = WizardPageIndex.SingleRecord
					ElseIf CheckBoxAll.Checked Then
						_currentWizardPageIndex = WizardPageIndex.AllRecords
					Else
						_currentWizardPageIndex = WizardPageIndex.SelectedRecords
					End If
				Case WizardPageIndex.SingleRecord
					' check name
					If _existingProcedures.Contains(SingleRecordProcedureName, StringComparer.OrdinalIgnoreCase) Then
						ProcedureNameAlreadyInUse(TextBoxProcedureNameSingleRecord)
						Exit Sub
					ElseIf Not FriendlyNameIsUnique(SingleRecordFriendlyName) Then
						FriendlyNameAlreadyInUse(TextBoxFriendlyNameSingleRecord)
						Exit Sub
					Else
						If CheckBoxAll.Checked Then
							_currentWizardPageIndex = WizardPageIndex.AllRecords
						ElseIf CheckBoxSelected.Checked Then
							_currentWizardPageIndex = WizardPageIndex.SelectedRecords
						ElseIf TypeOf _destApp Is DestAppOutlook Then
							' Outlook items have no save options, so the scope pages lead straight
							' to the code page.
							_currentWizardPageIndex = WizardPageIndex.Code
						Else
							_currentWizardPageIndex = WizardPageIndex.SaveAsChoice
						End If
					End If
				Case WizardPageIndex.AllRecords
					' check name
					If _existingProcedures.Contains(AllRecordsProcedureName, StringComparer.OrdinalIgnoreCase) Then
						ProcedureNameAlreadyInUse(TextBoxProcedureNameAllRecords)
						Exit Sub
					ElseIf Not FriendlyNameIsUnique(AllRecordsFriendlyName) Then
						FriendlyNameAlreadyInUse(TextBoxFriendlyNameAllRecords)
						Exit Sub
					Else
						If CheckBoxSelected.Checked Then
							_currentWizardPageIndex = WizardPageIndex.SelectedRecords
						ElseIf TypeOf _destApp Is DestAppOutlook Then
							_currentWizardPageIndex = WizardPageIndex.Code
						Else
							_currentWizardPageIndex = WizardPageIndex.SaveAsChoice
						End If
					End If
				Case WizardPageIndex.SelectedRecords
					' check name
					If _existingProcedures.Contains(SelectedRecordsProcedureName, StringComparer.OrdinalIgnoreCase) Then
						ProcedureNameAlreadyInUse(TextBoxProcedureNameSelectedRecords)
						Exit Sub
					ElseIf Not FriendlyNameIsUnique(SelectedRecordsFriendlyName) Then
						FriendlyNameAlreadyInUse(TextBoxFriendlyNameSelectedRecords)
						Exit Sub
					Else
						If TypeOf _destApp Is DestAppOutlook Then
							_currentWizardPageIndex = WizardPageIndex.Code
						Else
							_currentWizardPageIndex = WizardPageIndex.SaveAsChoice
						End If
					End If
				' Visits the first checked save option in the order type, folder, file. If none is
				' checked and neither overwriting nor the Save As dialog is chosen, the
				' no-overwrite handling page comes next.
				Case WizardPageIndex.SaveAsChoice
					If Me.CheckBoxSaveDocuments.Checked Then
						If Me.CheckBoxSpecifyType.Checked Then
							_currentWizardPageIndex = WizardPageIndex.SpecifyType
						ElseIf Me.CheckBoxSpecifyFolder.Checked Then
							_currentWizardPageIndex = WizardPageIndex.SpecifyFolder
						ElseIf Me.CheckBoxSpecifyFile.Checked Then
							_currentWizardPageIndex = WizardPageIndex.SpecifyFilename
						ElseIf Not Me.CheckBoxOverwriteExisting.Checked AndAlso Not Me.CheckBoxUseSaveAsDialog.Checked Then
							_currentWizardPageIndex = WizardPageIndex.SaveAsNoAutomaticOverwriting
						Else
							_currentWizardPageIndex = WizardPageIndex.Code
						End If
					Else
						_currentWizardPageIndex = WizardPageIndex.Code
					End If
				' Continues the same chain from the type page. A non-native save type also adds
				' the close-behaviour page before the code page.
				Case WizardPageIndex.SpecifyType
					If Me.CheckBoxSpecifyFolder.Checked Then
						_currentWizardPageIndex = WizardPageIndex.SpecifyFolder
					ElseIf Me.CheckBoxSpecifyFile.Checked Then
						_currentWizardPageIndex = WizardPageIndex.SpecifyFilename
					ElseIf Me.CheckBoxOverwriteExisting.Checked OrElse Me.CheckBoxUseSaveAsDialog.Checked Then
						If ListBoxSaveAsType.SelectedItem IsNot Nothing AndAlso DirectCast(ListBoxSaveAsType.SelectedItem, SaveAsType).NonNativeType Then
							_currentWizardPageIndex = WizardPageIndex.AdditionalCloseBehaviour
						Else
							_currentWizardPageIndex = WizardPageIndex.Code
						End If
					Else
						_currentWizardPageIndex = WizardPageIndex.SaveAsNoAutomaticOverwriting
					End If
				' Continues the chain from the folder page, with the same rules for the
				' no-overwrite page and for non-native types.
				Case WizardPageIndex.SpecifyFolder
					If Me.CheckBoxSpecifyFile.Checked Then
						_currentWizardPageIndex = WizardPageIndex.SpecifyFilename
					ElseIf Not Me.CheckBoxOverwriteExisting.Checked AndAlso Not Me.CheckBoxUseSaveAsDialog.Checked Then
						_currentWizardPageIndex = WizardPageIndex.SaveAsNoAutomaticOverwriting
					ElseIf ListBoxSaveAsType.SelectedItem IsNot Nothing AndAlso DirectCast(ListBoxSaveAsType.SelectedItem, SaveAsType).NonNativeType Then
						_currentWizardPageIndex = WizardPageIndex.AdditionalCloseBehaviour
					Else
						_currentWizardPageIndex = WizardPageIndex.Code
					End If
				Case WizardPageIndex.SpecifyFilename
					If Me.CheckBoxOverwriteExisting.Checked OrElse Me.CheckBoxUseSaveAsDialog.Checked Then
						If ListBoxSaveAsType.SelectedItem IsNot Nothing AndAlso DirectCast(ListBoxSaveAsType.SelectedItem, SaveAsType).NonNativeType Then
							_currentWizardPageIndex = WizardPageIndex.AdditionalCloseBehaviour
						Else
							_currentWizardPageIndex = WizardPageIndex.Code
						End If
					Else
						_currentWizardPageIndex = WizardPageIndex.SaveAsNoAutomaticOverwriting
					End If
				Case WizardPageIndex.SaveAsNoAutomaticOverwriting
					' The suffix must contain "#" as the place for the running number, for example
					' " (#)".
					If RadioButtonSuffixed.Checked AndAlso Not TextBoxSuffix.Text.Contains("#") Then
						MessageBox.Show(Connect.Handle, "Having a # for the number Is required.", "CALVETRO Document Creation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
						TextBoxSuffix.Focus()
						Exit Sub
					End If

					If ListBoxSaveAsType.SelectedItem IsNot Nothing AndAlso DirectCast(ListBoxSaveAsType.SelectedItem, SaveAsType).NonNativeType Then
						_currentWizardPageIndex = WizardPageIndex.AdditionalCloseBehaviour
					Else
						_currentWizardPageIndex = WizardPageIndex.Code
					End If
				' Pages without special routing advance by one. Only a single excluded page is
				' skipped per click, because the exclusion check runs once.
				Case Else
					_currentWizardPageIndex += 1
					If _pagesNotIncluded.Contains(_currentWizardPageIndex) Then _currentWizardPageIndex += 1
			End Select
			SelectWizardPage()

		Catch ex As Exception
			Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
		End Try
	End Sub

	''' <summary>
	''' Shared warning for a procedure name that is taken. Focus goes back to the offending text box
	''' so the user can edit it.
	''' </summary>
	Private Sub ProcedureNameAlreadyInUse(textBox As TextBox)
		MessageBox.Show(Connect.Handle, "The procedure name Is already in use!", AppSettings.AppProduct(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
		textBox.Focus()
	End Sub

	Private Sub FriendlyNameAlreadyInUse(textBox As TextBox)
		MessageBox.Show(Connect.Handle, "There Is already a process with this name, please use another name!", AppSettings.AppProduct(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
		textBox.Focus()
	End Sub

	''' <summary>
	''' Handles the click event of the Previous button, each time moves us to the
	''' previous page
	''' </summary>
	Private Sub ButtonPrevious_Click(sender As Object, e As EventArgs) Handles ButtonPrevious.Click
		' Removes the current page from the stack and reads the previous one without removing it,
		' so that page is on top again while it is displayed.
		_visitedPages.Pop()
		_currentWizardPageIndex = _visitedPages.Peek
		SelectWizardPage()
	End Sub

	''' <summary>
	''' Previous starts enabled and is turned off only for specific pages. Next depends on the
	''' minimum input each page needs.
	''' </summary>
	Private Sub EnableNextPrevious()
		Me.ButtonPrevious.Enabled = True

		Select Case _currentWizardPageIndex
			Case WizardPageIndex.Source
				Me.ButtonPrevious.Enabled = False
				Me.ButtonNext.Enabled = Me.ListBoxObjects.SelectedIndex <> -1
			Case WizardPageIndex.MailRecipients
				Me.ButtonNext.Enabled = Not String.IsNullOrEmpty(TextBoxTo.Text)
				' Once the template file exists, going back from the recipients page is blocked.
				Me.ButtonPrevious.Enabled = Not File.Exists(_templateFile)
			Case WizardPageIndex.MailSubject
				Me.ButtonNext.Enabled = Not String.IsNullOrEmpty(TextBoxSubject.Text)
			Case WizardPageIndex.Template
				Me.ButtonNext.Enabled = Not String.IsNullOrEmpty(_templateFile) AndAlso File.Exists(_templateFile)
				If TypeOf _destApp Is DestAppOutlook Then
					Me.ButtonPrevious.Enabled = True
				Else
					' For non-Outlook destinations the same rule applies on the template page:
					' after the template has been created, Previous is disabled.
					Me.ButtonPrevious.Enabled = Not File.Exists(_templateFile)
				End If
			Case WizardPageIndex.SingleOrMultipleRecords
				Me.ButtonNext.Enabled = CheckBoxSingle.Checked OrElse CheckBoxAll.Checked OrElse CheckBoxSelected.Checked
			Case WizardPageIndex.SingleRecord
				Me.ButtonNext.Enabled = Not String.IsNullOrEmpty(SingleRecordProcedureName)
			Case WizardPageIndex.AllRecords
				Me.ButtonNext.Enabled = Not String.IsNullOrEmpty(AllRecordsProcedureName)
			Case WizardPageIndex.SelectedRecords
				Me.ButtonNext.Enabled = Not String.IsNullOrEmpty(SelectedRecordsProcedureName)
			Case WizardPageIndex.SaveAsChoice
				Me.ButtonNext.Enabled = True
			Case WizardPageIndex.SpecifyType
				Me.ButtonNext.Enabled = True
			Case WizardPageIndex.AdditionalCloseBehaviour
				Me.ButtonNext.Enabled = True
			Case WizardPageIndex.SpecifyFolder
				Me.ButtonNext.Enabled = Not String.IsNullOrEmpty(TextBoxCodeSpecifyFolder.Text.Trim())
			Case WizardPageIndex.SpecifyFilename
				Me.ButtonNext.Enabled = Not String.IsNullOrEmpty(TextBoxCodeSpecifyFilename.Text.Trim())
		End Select
	End Sub

	''' <summary>
	''' Missing or empty paths are ignored. Delete failures are swallowed unless showErrorMessage is
	''' True.
	''' </summary>
	Private Sub DeleteFile(fileName As String, Optional showErrorMessage As Boolean = False)
		If Not String.IsNullOrEmpty(fileName) AndAlso File.Exists(fileName) Then
			Try
				File.Delete(fileName)
			Catch ex As Exception
				If showErrorMessage Then Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", fileName)
			End Try
		End If
	End Sub

	''' <summary>
	''' Starts the dialog in the folder of the path already typed in the combo box when that folder
	''' exists, and otherwise in the folder used last. The folder of a confirmed choice is
	''' remembered for the next browse.
	''' </summary>
	Private Sub ButtonSelectBasedOn_Click(sender As Object, e As EventArgs) Handles ButtonSelectTemplate.Click
		Dim templateFile As String = Nothing

		Using openFileDialog As New FileDialogs.OpenFileDialog
			Dim initialFolder As String = _initialBasedOnFolder
			If Not String.IsNullOrEmpty(Me.ComboBoxBasedOn.Text) Then
				If Directory.Exists(Path.GetDirectoryName(Me.ComboBoxBasedOn.Text)) Then
					initialFolder = Path.GetDirectoryName(Me.ComboBoxBasedOn.Text)
				End If
			End If

			openFileDialog.InitialDirectory = initialFolder
			openFileDialog.Filter = _destApp.TemplateBasedOnFilter
			openFileDialog.DefaultExt = _destApp.DefaultTemplateExtension
			openFileDialog.Title = "Select file to base template on"
			openFileDialog.AddExtension = True
			openFileDialog.CheckPathExists = True
			openFileDialog.Multiselect = False
			If openFileDialog.ShowDialog = DialogResult.OK Then
				If Not String.IsNullOrEmpty(openFileDialog.FileName) Then
					templateFile = openFileDialog.FileName
					_initialBasedOnFolder = Path.GetDirectoryName(templateFile)
				End If
			End If
		End Using

		If templateFile IsNot Nothing Then
			Me.ComboBoxBasedOn.Text = templateFile
		End If
	End Sub

	''' <summary>
	''' Before editing, copies the template into a "BAK" subfolder under the first free numbered
	''' name. "Letter.dotx" becomes "BAK\Letter (1).dotx", then "Letter (2).dotx" on the next edit.
	''' A failed copy is reported, and the edit continues.
	''' </summary>
	Private Sub ButtonEditTemplate_Click(sender As Object, e As EventArgs) Handles ButtonEditTemplate.Click
		' create backup
		If Not String.IsNullOrEmpty(_templateFile) AndAlso File.Exists(_templateFile) Then
			Dim templateFolder = Path.GetDirectoryName(_templateFile)
			Dim backupFolder As String = Path.Combine(templateFolder, "BAK")
			If Not Directory.Exists(backupFolder) Then Directory.CreateDirectory(backupFolder)
			Dim templateFilenameFormat = Path.Combine(backupFolder, Path.GetFileNameWithoutExtension(_templateFile) & " ({0})" & Path.GetExtension(_templateFile))
			Dim i As Integer = 1
			Dim backupFile = String.Format(templateFilenameFormat, i.ToString())
			While File.Exists(backupFile)
				i += 1
				backupFile = String.Format(templateFilenameFormat, i.ToString())
			End While
			Try
				File.Copy(_templateFile, backupFile)
			Catch ex As Exception
				Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
			End Try
		End If

		_destApp.AddReference()

		' Short-circuit evaluation means the new-template name is validated only when no template
		' file is set yet.
		If Not String.IsNullOrEmpty(_templateFile) OrElse TemplateNameIsValid() Then
			CreateTemplate()
		End If
	End Sub

	''' <summary>
	''' Builds the full template path from the folder and name boxes and returns True only when a
	''' new file may be created there. With macro-enabled checked, the first three characters of the
	''' default extension get an "m", so "dotx" becomes ".dotm". Otherwise the default extension is
	''' used, unless the based-on file exists and has an "htm" extension, which is then kept.
	''' </summary>
	Private Function TemplateNameIsValid() As Boolean
		Try
			Dim foldername As String = Me.TextBoxTemplateFolder.Text.Trim()
			If Not Directory.Exists(foldername) Then
				MessageBox.Show(Connect.Handle, $"The directory ""{foldername}"" does Not exist.{Environment.NewLine}Please specify an existing directory.", "CALVETRO Document Creation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
				TextBoxTemplateFolder.Focus()
				Return False
			End If

			Dim templatename As String = Me.TextBoxTemplateName.Text.Trim()
			Dim ext As String = $".{_destApp.DefaultTemplateExtension.Substring(0, 3)}"
			If Me.CheckBoxMacroEnabled.Checked Then
				ext &= "m"
			Else
				ext = $".{_destApp.DefaultTemplateExtension}"
				If Not String.IsNullOrEmpty(ComboBoxBasedOn.Text.Trim()) AndAlso
				   File.Exists(ComboBoxBasedOn.Text.Trim()) AndAlso
				   Not String.IsNullOrEmpty(Path.GetExtension(ComboBoxBasedOn.Text.Trim())) AndAlso
				   Path.GetExtension(ComboBoxBasedOn.Text.Trim()).IndexOf("htm", StringComparison.InvariantCultureIgnoreCase) > -1 Then
					ext = Path.GetExtension(ComboBoxBasedOn.Text.Trim())
				End If
			End If
			templatename = Path.Combine(foldername, $"{templatename}{ext}")
			' An existing file is never overwritten. The user may reuse it, in which case it is
			' opened here, but False is returned in both branches so the caller does not create a
			' new template.
			If File.Exists(templatename) Then
				Dim message As String = "A template with this name already exists, do you want to use it in this process?"
				If MessageBox.Show(Connect.Handle, message, "CALVETRO Document Creation", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.Cancel Then
					TextBoxTemplateName.Focus()
				Else
					_defaultTemplateFile = templatename
					OpenTemplate(templatename)
				End If
				Return False
			Else
				' The chosen folder is saved to preferences only when it differs, avoiding a save
				' on every template.
				If foldername <> _prefs.TemplateFolder Then
					_prefs.TemplateFolder = foldername
					_prefs.Save()
				End If
				_defaultTemplateFile = templatename
			End If
		Catch ex As Exception
			Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
			Return False
		End Try

		Return True
	End Function

	''' <summary>
	''' Reads each stored process late-bound through its 1-based Item member, for indices 1 through
	''' _proceduresCount. Its FriendlyName attribute is compared in lower case, so "Invoice" clashes
	''' with "INVOICE". With a count of zero the name is unique.
	''' </summary>
	Private Function FriendlyNameIsUnique(friendlyName As String) As Boolean
		For i = 1 To _proceduresCount
			If _procedures.GetType().InvokeMember("Item", Reflection.BindingFlags.InvokeMethod, Nothing, _procedures, New Object() {i})(ProcedureAttributes.Attribute.FriendlyName).ToString.ToLower = friendlyName.ToLower Then
				Return False
			End If
		Next

		Return True
	End Function


	''' <summary>
	''' Builds one mail item from the recipient, subject and attachment controls, set to be
	''' displayed rather than sent. DirectCast throws unless _destApp is an Outlook destination.
	''' </summary>
	Private Sub AddMailItem()
		Dim mail As New OutlookMail() With {
				.[To] = TextBoxTo.Text.Trim(),
				.CC = TextBoxCC.Text.Trim(),
				.BCC = TextBoxBCC.Text.Trim(),
				.[Subject] = TextBoxSubject.Text.Trim(),
				.Attachments = ListBoxAttachments.Items.OfType(Of String)().ToList(),
				.Action = OutlookItem.ItemAction.Display
			}
		DirectCast(_destApp, DestAppOutlook).Items.Add(mail)
	End Sub

	''' <summary>
	''' Opens the help page mapped to the current wizard page. Setting Cancel stops the form's
	''' default help-cursor mode.
	''' </summary>
	Private Sub TemplateDesigner_HelpButtonClicked(sender As Object, e As CancelEventArgs) Handles Me.HelpButtonClicked
		Dim fileName As String = _panelHelpPages.Item(_currentWizardPageIndex)
		Process.Start(Helper.UrlCombine("https://www.calvetro.example/document-creation-using-microsoft-access/", fileName))
		e.Cancel = True
	End Sub
	''' <summary>
	''' One handler for all inputs that affect button state. For the file-name box it also relabels
	''' the data button to "Insert" when the box is empty and "Append" otherwise.
	''' </summary>
	Private Sub Control_ChangeHandler(sender As Object, e As EventArgs) _
	Handles TextBoxProcedureNameSingleRecord.TextChanged,
			TextBoxProcedureNameAllRecords.TextChanged,
			TextBoxProcedureNameSelectedRecords.TextChanged,
			CheckBoxSingle.CheckedChanged,
			CheckBoxAll.CheckedChanged,
			CheckBoxSelected.CheckedChanged,
			TextBoxCodeSpecifyFolder.TextChanged,
			TextBoxCodeSpecifyFilename.TextChanged,
			TextBoxTo.TextChanged, TextBoxSubject.TextChanged

		If sender Is TextBoxCodeSpecifyFilename Then ButtonAppendDataToFilename.Text = CStr(IIf(String.IsNullOrEmpty(CType(sender, TextBox).Text.Trim), "Insert", "Append"))
		EnableNextPrevious()
	End Sub

	''' <summary>
	''' Shows the dependent save options only while saving is on, and unchecks them when hidden,
	''' because the Next routing reads their Checked values even when they are invisible.
	''' </summary>
	Private Sub CheckBoxSaveDocuments_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxSaveDocuments.CheckedChanged
		Me.CheckBoxUseSaveAsDialog.Visible = Me.CheckBoxSaveDocuments.Checked
		If Not Me.CheckBoxUseSaveAsDialog.Visible Then Me.CheckBoxUseSaveAsDialog.Checked = False
		' Called directly because setting Checked to its current value raises no CheckedChanged
		' event, and the dialog-dependent defaults must be applied anyway.
		CheckBoxUseSaveAsDialog_CheckedChanged(Nothing, Nothing)

		Me.CheckBoxOverwriteExisting.Visible = Me.CheckBoxSaveDocuments.Checked
		If Not Me.CheckBoxOverwriteExisting.Visible Then
			Me.CheckBoxOverwriteExisting.Checked = False
		Else
			Me.CheckBoxOverwriteExisting.Checked = _prefs.Overwrite
		End If

		Me.CheckBoxSpecifyFolder.Visible = Me.CheckBoxSaveDocuments.Checked
		Me.CheckBoxSpecifyFile.Visible = Me.CheckBoxSaveDocuments.Checked
		If Not Me.CheckBoxSaveDocuments.Checked Then
			Me.CheckBoxSpecifyFolder.Checked = False
		End If
		If Not Me.CheckBoxSaveDocuments.Checked Then
			Me.CheckBoxSpecifyFile.Checked = False
		End If

		Me.CheckBoxCloseDocuments.Visible = Me.CheckBoxSaveDocuments.Checked
		If Not Me.CheckBoxCloseDocuments.Visible Then
			Me.CheckBoxCloseDocuments.Checked = False
		Else
			' Closing documents is turned on automatically when all records are processed.
			If CheckBoxAll.Checked Then
				Me.CheckBoxCloseDocuments.Checked = True
			End If
		End If

		Me.CheckBoxRecordDocuments.Visible = Me.CheckBoxSaveDocuments.Checked
		If Me.CheckBoxRecordDocuments.Visible Then
			Me.CheckBoxRecordDocuments.Checked = _prefs.RecordDocument
		Else
			Me.CheckBoxRecordDocuments.Checked = False
		End If

		' HTML destinations get no save-type choice, and a macro-enabled template also clears that
		' choice.
		Me.CheckBoxSpecifyType.Visible = (Me.CheckBoxSaveDocuments.Checked AndAlso Not TypeOf _destApp Is DestAppHTML)
		If Not Me.CheckBoxSpecifyType.Visible OrElse Me.CheckBoxMacroEnabled.Checked Then
			Me.CheckBoxSpecifyType.Checked = False
		End If
	End Sub

	''' <summary>
	''' The suffix text and its label are editable only while suffixed naming is selected.
	''' </summary>
	Private Sub RadioButtonSuffixed_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonSuffixed.CheckedChanged
		Me.TextBoxSuffix.Enabled = Me.RadioButtonSuffixed.Checked
		LabelSuffix.Enabled = Me.RadioButtonSuffixed.Checked
	End Sub

	''' <summary>
	''' With the Save As dialog, folder and file are not preset, overwriting is allowed and suffixed
	''' naming is cleared. Without it, folder and file specification become checked and the file
	''' option is locked. Overwrite returns to the preference and suffixed naming becomes the
	''' default.
	''' </summary>
	Private Sub CheckBoxUseSaveAsDialog_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxUseSaveAsDialog.CheckedChanged
		If CheckBoxUseSaveAsDialog.Checked Then
			CheckBoxSpecifyFile.Enabled = True
			CheckBoxSpecifyFolder.Checked = False
			CheckBoxSpecifyFile.Checked = False
			CheckBoxOverwriteExisting.Checked = True
			CheckBoxOverwriteExisting.Text = "Allow overwriting the existing file"
			RadioButtonSuffixed.Checked = False
		Else
			CheckBoxSpecifyFile.Enabled = False
			CheckBoxSpecifyFolder.Checked = True
			CheckBoxSpecifyFile.Checked = True
			CheckBoxOverwriteExisting.Checked = _prefs.Overwrite
			CheckBoxOverwriteExisting.Text = "Overwrite existing file"
			RadioButtonSuffixed.Checked = True
		End If
	End Sub
End Class
