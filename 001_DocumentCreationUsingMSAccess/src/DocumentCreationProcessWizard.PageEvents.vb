' Event handlers for the wizard form that let the user build VBA expression text for a destination
' folder, a file name, a mail subject and mail recipients, and that manage the attachments, the
' template folder and the save-as options. When a field is inserted it is formatted through
' AddPathPattern or InsertDataPattern, as a "ControlValue" call when CheckBoxUseDatasheet is
' checked and as an "Nz" call otherwise. DateFormat adds a Format argument for date fields.
' NormalizeTextForCode turns mixed literal words and field calls into one concatenation
' expression; the subject insert button and the subject panel's visibility change both use it.
' Closing the form removes the temporary VBA module, deletes the files queued in
' _filesToDeleteOnClose and kills some destination-application processes.
Option Explicit On

Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic
Imports Microsoft.Vbe.Interop

Partial Public Class DocumentCreationProcessWizard
  Inherits System.Windows.Forms.Form

  Private Sub ButtonSelectFolder_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ButtonSelectFolder.Click
    ' The folder dialog opens at the last folder chosen, and _initialDocumentFolder is updated
    ' only when the user does not cancel.
    Dim destinationFolder As String = _initialDocumentFolder
    destinationFolder = Helper.SelectFolder(Me.Handle, destinationFolder)
    If Not String.IsNullOrEmpty(destinationFolder) Then
      _initialDocumentFolder = destinationFolder
      Dim userProfileFolder = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
      Dim headTextEnv = ""
      If destinationFolder.ToLower.StartsWith(userProfileFolder.ToLower) Then
        headTextEnv = "Environ$(""USERPROFILE"") & "
        destinationFolder = destinationFolder.Substring(userProfileFolder.Length)
      End If
      TextBoxCodeSpecifyFolder.Text = headTextEnv & """" & destinationFolder & """"
      ' Puts the caret at the end with nothing selected, so the next append or typing continues
      ' after the expression.
      TextBoxCodeSpecifyFolder.SelectionStart = TextBoxCodeSpecifyFolder.Text.Length
      TextBoxCodeSpecifyFolder.SelectionLength = 0
    End If
  End Sub

  Private Sub TextBoxSubject_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBoxSubject.TextChanged
  End Sub

  Private Sub TextBoxCodeSpecifyFolder_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBoxCodeSpecifyFolder.TextChanged
    ' When the box was empty before and now holds more than one character with no quote, the text
    ' is wrapped in quotes so it becomes a VBA string literal. Setting Text raises this handler
    ' again; the quote test stops the nested call from wrapping a second time.
    If String.IsNullOrEmpty(_TextBoxCodeSpecifyFolderOldText) AndAlso Len(TextBoxCodeSpecifyFolder.Text) > 1 AndAlso InStr(TextBoxCodeSpecifyFolder.Text, """") = 0 Then
      TextBoxCodeSpecifyFolder.Text = """" & TextBoxCodeSpecifyFolder.Text & """"
      TextBoxCodeSpecifyFolder.SelectionStart = TextBoxCodeSpecifyFolder.Text.Length
      TextBoxCodeSpecifyFolder.SelectionLength = 0
    End If
    _TextBoxCodeSpecifyFolderOldText = TextBoxCodeSpecifyFolder.Text
    ' A folder field can only be appended once a base folder expression exists.
    ButtonAppendDataToFolder.Enabled = (Not String.IsNullOrEmpty(TextBoxCodeSpecifyFolder.Text))
  End Sub

  Private Sub ButtonAppendDataToFolder_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ButtonAppendDataToFolder.Click
    Try
      ' Each field is appended after a backslash literal and a VBA line continuation, so it
      ' becomes a further subfolder level of the base folder.
      TextBoxCodeSpecifyFolder.Text &= " & ""\"" & _" & Environment.NewLine
      ' The date Format argument is used only in the ControlValue branch; the Nz form always gets
      ' an empty third argument.
      Dim dateFormatText As String = DateFormat(ListBoxDataToFolder.SelectedItem)
      If CheckBoxUseDatasheet.Checked Then
        TextBoxCodeSpecifyFolder.Text &= String.Format(AddPathPattern, "ControlValue", ListBoxDataToFolder.SelectedItem, dateFormatText)
      Else
        TextBoxCodeSpecifyFolder.Text &= String.Format(AddPathPattern, "Nz", ListBoxDataToFolder.SelectedItem, String.Empty)
      End If
      TextBoxCodeSpecifyFolder.SelectionStart = TextBoxCodeSpecifyFolder.Text.Length
      TextBoxCodeSpecifyFolder.SelectionLength = 0
    Catch ex As Exception
      Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
    End Try
  End Sub


  Private Sub ButtonAppendDataToFilename_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ButtonAppendDataToFilename.Click
    Try
      ' The " & _" joiner is added only when text already exists, so the first field starts the
      ' expression by itself.
      If Not String.IsNullOrEmpty(TextBoxCodeSpecifyFilename.Text) Then
        TextBoxCodeSpecifyFilename.Text &= " & _" & Environment.NewLine
      End If
      Dim dateFormatText As String = DateFormat(ListBoxDataToFilename.SelectedItem)
      If CheckBoxUseDatasheet.Checked Then
        TextBoxCodeSpecifyFilename.Text &= String.Format(AddPathPattern, "ControlValue", ListBoxDataToFilename.SelectedItem, dateFormatText)
      Else
        TextBoxCodeSpecifyFilename.Text &= String.Format(AddPathPattern, "Nz", ListBoxDataToFilename.SelectedItem, String.Empty)
      End If
      TextBoxCodeSpecifyFilename.SelectionStart = TextBoxCodeSpecifyFilename.Text.Length
      TextBoxCodeSpecifyFilename.SelectionLength = 0
    Catch ex As Exception
      Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
    End Try
  End Sub

  ''' <summary>
  ''' Finds the element whose FullName matches the list entry. It returns a named Format argument,
  ''' for example , Format:="yyyy-mm-dd", only when that element is a DAO date field and a date
  ''' format preference is set. In every other case, including any exception, it returns an empty
  ''' string.
  ''' </summary>
  Private Function DateFormat(ByVal ctlFullName As String) As String
    Dim result As String = String.Empty
    Dim ctl As AccessControl = Nothing
    Try
      ctl = _elements.Where(Function(x) x.FullName = ctlFullName).FirstOrDefault
      If ctl IsNot Nothing Then
        If (ctl.DataType = AccessHelper.DaoDataType.dbDate) AndAlso (Not String.IsNullOrEmpty(_prefs.DateFormatInFilePath)) Then
          result = $", Format:=""{_prefs.DateFormatInFilePath}"""
        End If
      End If
    Catch
    End Try
    Return result
  End Function

  Private Sub ListBoxDataToFolder_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ListBoxDataToFolder.DoubleClick
    ' Unlike the file name list, a folder double-click is ignored until a base folder expression
    ' exists, because it mirrors the append button's enabled state.
    If ButtonAppendDataToFolder.Enabled AndAlso (ListBoxDataToFolder.SelectedItem IsNot Nothing) Then
      ' The click handler does not read sender or e, so Nothing is passed for both.
      ButtonAppendDataToFolder_Click(Nothing, Nothing)
    End If
  End Sub

  Private Sub ListBoxDataToFilename_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ListBoxDataToFilename.DoubleClick
    If (ListBoxDataToFilename.SelectedItem IsNot Nothing) Then
      ButtonAppendDataToFilename_Click(Nothing, Nothing)
    End If
  End Sub


  Private Sub ListBoxSaveAsType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListBoxSaveAsType.SelectedIndexChanged
    ' Looks up the first dialog filter whose extensions start with the selected type's extensions
    ' and remembers its Index in _filterIndex. If no filter matches, the previous index is kept.
    Dim selectedType As SaveAsType = ListBoxSaveAsType.SelectedItem
    Dim fileDialogType As String = selectedType.Extensions
    If FileDialogFilters IsNot Nothing Then
      For Each fType As SaveAsType In FileDialogFilters
        If fType.Extensions.StartsWith(fileDialogType) Then
          _filterIndex = fType.Index
          Exit For
        End If
      Next
    End If
    ' Setting CheckBoxCloseIntermediate can raise CheckBoxCloseDocuments_CheckedChanged, which
    ' rewrites the other two boxes. The two assignments after it therefore get the final say, and
    ' all three follow NonNativeType.
    CheckBoxCloseIntermediate.Checked = selectedType.NonNativeType
    CheckBoxDeleteIntermediate.Checked = selectedType.NonNativeType
    CheckBoxOpenExportedDocument.Checked = selectedType.NonNativeType
  End Sub

  Private Sub CheckBoxCloseDocuments_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBoxCloseDocuments.CheckedChanged, CheckBoxCloseIntermediate.CheckedChanged
    ' The open-exported option is offered only when documents stay open but intermediates are
    ' closed. Each box's Checked state follows its Visible state, so a hidden option never stays
    ' checked.
    CheckBoxOpenExportedDocument.Visible = (Not CheckBoxCloseDocuments.Checked AndAlso CheckBoxCloseIntermediate.Checked)
    CheckBoxDeleteIntermediate.Visible = CheckBoxCloseIntermediate.Checked
    CheckBoxOpenExportedDocument.Checked = CheckBoxOpenExportedDocument.Visible
    CheckBoxDeleteIntermediate.Checked = CheckBoxDeleteIntermediate.Visible
  End Sub

  Private Sub CheckBoxUseDatasheet_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBoxUseDatasheet.CheckedChanged
    ' Without the datasheet, single-record and selected-record modes are not available, so the
    ' mode falls back to all records.
    If (Not CheckBoxUseDatasheet.Checked) Then
      CheckBoxSingle.Checked = False
      CheckBoxSelected.Checked = False
      CheckBoxAll.Checked = True
    End If
  End Sub

  Private Sub ButtonTemplateFolder_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ButtonTemplateFolder.Click
    Dim folder As String = TextBoxTemplateFolder.Text
    ' The starting folder is chosen from, in order, the text box, the TemplateFolder preference,
    ' and a Templates folder under the current project's path, which is created if it does not
    ' exist.
    If String.IsNullOrEmpty(folder) OrElse (Not Directory.Exists(folder)) Then
      folder = _prefs.TemplateFolder
    End If
    If String.IsNullOrEmpty(folder) OrElse (Not Directory.Exists(folder)) Then
      folder = Path.Combine(AccessHelper.Application.CurrentProject.Path, "Templates")
      If (Not Directory.Exists(folder)) Then
        Directory.CreateDirectory(folder)
      End If
    End If

    ' A cancelled dialog returns an empty string and leaves the text box unchanged.
    folder = Helper.SelectFolder(Me.Handle, folder)
    If Not String.IsNullOrEmpty(folder) Then
      TextBoxTemplateFolder.Text = folder
    End If
  End Sub

  Private Sub CheckBoxMacroEnabled_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBoxMacroEnabled.CheckedChanged
    ' The specify-type option is disabled while macro-enabled is checked.
    CheckBoxSpecifyType.Enabled = Not CheckBoxMacroEnabled.Checked
  End Sub

  Private Sub NewTemplateFullNameChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBoxTemplateName.TextChanged, TextBoxTemplateFolder.TextChanged
    ' The warning fires on every change that leaves the folder empty, including edits to the
    ' template name.
    If String.IsNullOrEmpty(TextBoxTemplateFolder.Text) Then
      MessageBox.Show(Connect.Handle, "Please specify an existing directory in the Template path.", AppSettings.AppTitle, MessageBoxButtons.OK,
                        MessageBoxIcon.Exclamation)
      TextBoxTemplateFolder.Focus()
    End If
    ButtonEditTemplate.Enabled = (Not String.IsNullOrEmpty(TextBoxTemplateName.Text) AndAlso
                                (Not String.IsNullOrEmpty(TextBoxTemplateFolder.Text)))
  End Sub

  Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
    ' F1 opens help through the help button handler. Returning True consumes the key so the base
    ' class does not handle it as well.
    If keyData = Keys.F1 Then
      Me.TemplateDesigner_HelpButtonClicked(Me, New System.ComponentModel.CancelEventArgs())
      Return True
    End If
    Return MyBase.ProcessCmdKey(msg, keyData)
  End Function

  Private Sub DocumentCreationProcessWizard_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed
    Dim tempMod As VBComponent = Nothing
    ' Detaches the Outlook accounts handler so the destination object no longer calls back into
    ' the closed form.
    If TypeOf _destApp Is DestAppOutlook Then
      RemoveHandler DirectCast(_destApp, DestAppOutlook).GetOutlookAccountsComplete, AddressOf GetOutlookAccountsComplete
    End If
    Try
      ' Item throws when no component has that name; the error is swallowed and tempMod stays
      ' Nothing, so nothing is removed.
      Try
        tempMod = AccessHelper.Application.VBE.ActiveVBProject.VBComponents.Item(TempModuleName)
      Catch
      End Try
      If tempMod IsNot Nothing Then
        AccessHelper.Application.VBE.ActiveVBProject.VBComponents.Remove(tempMod)
      End If
      ' Each failed delete is ignored on its own, so the remaining files are still attempted.
      For Each filename In _filesToDeleteOnClose
        Try
          File.Delete(filename)
        Catch
        End Try
      Next
      ' Kills only destination-application processes whose ids are not in
      ' _existingDestAppProcesses and that have no main window title. Recorded processes and
      ' processes with a visible window are left running.
      For Each proc As Process In Process.GetProcessesByName(_destApp.ProcessName)
        If (Not _existingDestAppProcesses.Contains(proc.Id)) AndAlso String.IsNullOrEmpty(proc.MainWindowTitle) Then
          proc.Kill()
        End If
      Next
    Catch ex As Exception
      Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
    End Try
  End Sub

  Private Sub AddRecipient(sender As Object, e As EventArgs) Handles ButtonTo.Click, ButtonCC.Click, ButtonBCC.Click
    Dim lbxSource As ListBox = Nothing
    ' The source list depends on the active tab; on any other tab the handler does nothing.
    If TabControlRecipientsSource.SelectedTab Is TabPageSource Then
      lbxSource = ListBoxRecipientsSource
    ElseIf TabControlRecipientsSource.SelectedTab Is TabPageContacts Then
      lbxSource = ListBoxContacts
    End If
    If lbxSource IsNot Nothing Then
      Dim txtDest As TextBox = Nothing
      ' The sender picks the target box; the double-click handlers pass ButtonTo to add to To.
      If sender Is ButtonTo Then
        txtDest = TextBoxTo
      ElseIf sender Is ButtonCC Then
        txtDest = TextBoxCC
      ElseIf sender Is ButtonBCC Then
        txtDest = TextBoxBCC
      End If
      ' Existing recipients are joined with a "; " literal inside the VBA concatenation.
      If txtDest.Text.Length > 0 Then
        txtDest.Text &= " & ""; "" & "
      End If
      ' Relies on RecipientSourceChanged, which enables the buttons only while the active list has
      ' a selection.
      Dim data As String = lbxSource.SelectedItem.ToString
      If lbxSource Is ListBoxRecipientsSource Then
        If CheckBoxUseDatasheet.Checked Then
          data = String.Format(InsertDataPattern, "ControlValue", data, String.Empty)
        Else
          data = String.Format(InsertDataPattern, "Nz", data, String.Empty)
        End If
      Else
        data = """" & data & """"
      End If
      txtDest.Text &= data
    End If
  End Sub

  Private Sub ButtonAddFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonAddFileToAttachments.Click
    Dim filenames() As String = Nothing
    Using openFileDlg As New FileDialogs.OpenFileDialog()
      ' The first attachment dialog opens in the document folder; later dialogs reuse the folder
      ' of the previous pick.
      If String.IsNullOrEmpty(_lastFolderUsedForAttachment) Then
        _lastFolderUsedForAttachment = _initialDocumentFolder
      End If
      openFileDlg.InitialDirectory = _lastFolderUsedForAttachment
      openFileDlg.Title = "Attach File(s)"
      openFileDlg.CheckPathExists = True
      openFileDlg.Multiselect = True
      If openFileDlg.ShowDialog = DialogResult.OK Then
        If Not String.IsNullOrEmpty(openFileDlg.FileName(0)) Then
          filenames = openFileDlg.FileNames
          ' Only the directory of the first selected file is remembered for the next dialog.
          _lastFolderUsedForAttachment = System.IO.Path.GetDirectoryName(filenames(0))
        End If
      End If
    End Using
    If filenames IsNot Nothing Then
      For Each filename As String In filenames
        ' Files already in the list are skipped, so no path appears twice.
        If Not ListBoxAttachments.Items.Contains(filename) Then ListBoxAttachments.Items.Add(filename)
      Next
    End If
  End Sub

  Private Sub ButtonRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonRemoveAttachment.Click
    If ListBoxAttachments.SelectedItem IsNot Nothing Then
      ListBoxAttachments.Items.Remove(ListBoxAttachments.SelectedItem)
    End If
  End Sub

  Private Sub ListBoxAttachments_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListBoxAttachments.SelectedIndexChanged
    ButtonRemoveAttachment.Enabled = (ListBoxAttachments.SelectedItem IsNot Nothing)
  End Sub

  Private Sub ListBoxProcedures_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListBoxProcedures.SelectedIndexChanged
    ButtonAddDocumentToAttachment.Enabled = (ListBoxProcedures.SelectedItem IsNot Nothing)
  End Sub

  Private Sub ButtonAddDocumentToAttachment_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonAddDocumentToAttachment.Click
    ' The selected procedure's text is added as an attachment entry unless it is already listed.
    If (ListBoxProcedures.SelectedItem IsNot Nothing) AndAlso (Not ListBoxAttachments.Items.Contains(ListBoxProcedures.SelectedItem.ToString)) Then
      ListBoxAttachments.Items.Add(ListBoxProcedures.SelectedItem.ToString)
    End If
  End Sub

  Private Sub RecipientSourceChanged(sender As Object, e As EventArgs) Handles TabControlRecipientsSource.SelectedIndexChanged, ListBoxRecipientsSource.SelectedIndexChanged, ListBoxContacts.SelectedIndexChanged
    ' To, CC and BCC are enabled only while the active tab's list has a selection, and CC and BCC
    ' mirror To. On any other tab, To keeps its previous state.
    If (TabControlRecipientsSource.SelectedTab Is TabPageContacts) Then
      ButtonTo.Enabled = ListBoxContacts.SelectedIndex >= 0
    ElseIf (TabControlRecipientsSource.SelectedTab Is TabPageSource) Then
      ButtonTo.Enabled = ListBoxRecipientsSource.SelectedIndex >= 0
    End If
    ButtonCC.Enabled = ButtonTo.Enabled
    ButtonBCC.Enabled = ButtonTo.Enabled
  End Sub

  Private Sub ButtonSubjectInsert_Click(sender As Object, e As EventArgs) Handles ButtonSubjectInsert.Click
    If TextBoxSubject.Text.Length > 0 Then
      Try
        Dim text = TextBoxSubject.Text()
        Dim selStart As Integer = TextBoxSubject.SelectionStart()
        Dim selLen As Integer = TextBoxSubject.SelectionLength()

        ' Lazy patterns match ControlValue(!name) and Nz(!name) calls up to the first closing
        ' parenthesis, giving the spans that an insertion must not split.
        Dim pat1 = "ControlValue\(\!(.*?)\)"
        Dim pat2 = "Nz\(\!(.*?)\)"

        Dim m1 As MatchCollection = Regex.Matches(text, pat1)
        Dim m2 As MatchCollection = Regex.Matches(text, pat2)

        If (m1.Count() + m2.Count()) > 0 Then
          ' Check if the selection intersects with a Function call: cannot insert here:
          Dim firstPos As New List(Of Tuple(Of Integer, Integer))
          For Each m As Match In m1
            firstPos.Add(New Tuple(Of Integer, Integer)(m.Index(), m.Length()))
          Next
          For Each m As Match In m2
            firstPos.Add(New Tuple(Of Integer, Integer)(m.Index(), m.Length()))
          Next
          firstPos = firstPos.OrderBy(Function(i) i.Item1).ToList

          For Each f In firstPos
            ' Rejects a selection whose start or end falls strictly inside a call span; the span's
            ' boundaries are allowed. Example: for a call at index 5 of length 20, positions 5 and
            ' 25 pass and 6 to 24 are refused.
            If ((selStart > f.Item1) AndAlso (selStart < (f.Item1 + f.Item2))) OrElse
           ((selStart + selLen > f.Item1) AndAlso (selStart + selLen < (f.Item1 + f.Item2))) Then
              MessageBox.Show(Connect.Handle, "Incorrect insertion position!", "CALVETRO Document Creation", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
              ' Leaves the handler without inserting anything.
              Exit Sub
            End If
          Next
        End If
      Catch ex As Exception
        Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
      End Try
    End If

    Try
      If (ListBoxSubjectData.SelectedItem IsNot Nothing) Then
        ' As in the path handlers, the date Format text is kept only in the ControlValue branch.
        Dim controlText As String = DateFormat(ListBoxSubjectData.SelectedItem.ToString)
        If CheckBoxUseDatasheet.Checked Then
          controlText = String.Format(InsertDataPattern, "ControlValue", ListBoxSubjectData.SelectedItem.ToString, controlText)
        Else
          controlText = String.Format(InsertDataPattern, "Nz", ListBoxSubjectData.SelectedItem, String.Empty)
        End If
        Dim pos As Integer = TextBoxSubject.SelectionStart()
        ' The current selection is dropped, and the new field is placed between the text before it
        ' and the text after it.
        Dim headText As String = TextBoxSubject.Text.Substring(0, TextBoxSubject.SelectionStart)
        Dim trailText As String = TextBoxSubject.Text.Substring(TextBoxSubject.SelectionStart + TextBoxSubject.SelectionLength, TextBoxSubject.Text.Length - TextBoxSubject.SelectionStart - TextBoxSubject.SelectionLength)
        ' Normalization is skipped when the whole subject is a single function call, or when the
        ' text before the caret has more "(" than ")", meaning the caret is inside an open call;
        ' the field is then inserted raw.
        Dim pat = "^\p{L}\w+\(.*?\)$"
        If (Not System.Text.RegularExpressions.Regex.IsMatch(TextBoxSubject.Text, pat)) AndAlso (headText.Count(Function(c) c = "(") <= headText.Count(Function(c) c = ")")) Then
          ' if we are in the middle of a qualified sentence, normalize the head and trailing text and add them to the data:
          If (Not String.IsNullOrEmpty(headText)) Then
            ' Head and tail are normalized into VBA expressions, and dangling spaces and
            ' ampersands are trimmed so the joiners can be rebuilt consistently.
            headText = NormalizeTextForCode(headText).TrimEnd(" "c, "&"c)
          End If
          If (Not String.IsNullOrEmpty(trailText)) Then
            trailText = NormalizeTextForCode(trailText).TrimStart(" "c, "&"c)
          End If
          ' Adds a space inside the head literal's closing quote so the inserted value does not
          ' touch the preceding word, for example "Invoice" becomes "Invoice ".
          If (Not String.IsNullOrEmpty(headText)) AndAlso (headText.EndsWith("""")) AndAlso (Not headText.EndsWith(" """)) Then
            headText = headText.Substring(0, headText.Length - 1) & " """
          End If
          ' Mirrors the head fix for the tail: "paid" becomes " paid".
          If (Not String.IsNullOrEmpty(trailText)) AndAlso (trailText.StartsWith("""")) AndAlso (Not trailText.StartsWith(""" ")) Then
            trailText = """ " & trailText.Substring(1, trailText.Length - 1)
          End If
          Dim pre As String = String.Empty
          Dim post As String = String.Empty
          ' Adds " & " joiners only where the head or tail does not already supply one. Example:
          ' head "Invoice " and tail " paid" produce "Invoice " & ControlValue(!No) & " paid".
          If Not String.IsNullOrEmpty(headText) Then
            If Not headText.Trim.EndsWith("&") Then
              pre = "& "
            End If
            If Not headText.EndsWith(" ") Then
              pre = " " & pre
            End If
          End If
          If Not String.IsNullOrEmpty(trailText) Then
            If Not trailText.Trim.StartsWith("&") Then
              post = " &"
            End If
            If Not trailText.StartsWith(" ") Then
              post &= " "
            End If
          End If
          controlText = pre & controlText & post
        End If
        TextBoxSubject.Text = headText & controlText & trailText
        ' Puts the caret just after the inserted field.
        TextBoxSubject.SelectionStart = headText.Length + controlText.Length
      End If
    Catch ex As Exception
      Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
    End Try
  End Sub

  Private Sub ListBoxSubjectData_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ListBoxSubjectData.DoubleClick
    ' A double-click inserts the selected field exactly as the button does.
    ButtonSubjectInsert_Click(Nothing, Nothing)
  End Sub

  Private Sub ListBoxRecipientsSource_DoubleClick(sender As Object, e As EventArgs) Handles ListBoxRecipientsSource.DoubleClick
    If (ListBoxRecipientsSource.SelectedItem IsNot Nothing) Then
      ' A double-click on a source field always adds it to To.
      AddRecipient(ButtonTo, Nothing)
    End If
  End Sub

  Private Sub ListBoxContacts_DoubleClick(sender As Object, e As EventArgs) Handles ListBoxContacts.DoubleClick
    If (ListBoxContacts.SelectedItem IsNot Nothing) Then
      ' A double-click on a contact also always adds it to To.
      AddRecipient(ButtonTo, Nothing)
    End If
  End Sub

  ''' <summary>
  ''' Returns the input unchanged when it is empty or is a single function call. Otherwise it
  ''' rewrites free text around ControlValue, Nz or ReplaceIllegalCharacters calls as a VBA
  ''' concatenation of quoted literals and calls.
  ''' </summary>
  Function NormalizeTextForCode(ByVal sentence As String) As String
    Dim result As String = sentence
    If Not String.IsNullOrEmpty(sentence) Then
      Dim pat1 = "^\p{L}\w+\(.*?\)$"
      If Not Regex.IsMatch(sentence, pat1) Then
        ' trim leading and trailing " " and "&":
        sentence = sentence.Trim(" "c, "&"c)
        Dim fieldPattern1 = "ReplaceIllegalCharacters\(ControlValue\(\!(.*?)\), ""_""\)"
        Dim fieldPattern2 = "ControlValue\(\!(.*?)\)"
        Dim fieldPattern3 = "Nz\(\!(.*?)\)"
        Dim mx1 As MatchCollection = Regex.Matches(sentence, fieldPattern1)
        Dim mx2 As MatchCollection = Regex.Matches(sentence, fieldPattern2)
        Dim mx3 As MatchCollection = Regex.Matches(sentence, fieldPattern3)
        ' Text with no field call is simply quoted, so Invoice becomes "Invoice".
        If mx1.Count + mx2.Count + mx3.Count = 0 Then
          ' There are no field in the text:
          ' Makes sure the text begin and end with apostrophes:
          If Not sentence.StartsWith("""") Then
            result = """" & result
          End If
          If Not sentence.EndsWith("""") Then
            result &= """"
          End If
        Else
          ' there are fields in the text:
          ' 1) Get the list of positions of text
          Dim pText As New List(Of Tuple(Of Integer, Integer))
          ' When any ReplaceIllegalCharacters wrapper exists, only those spans are used, because
          ' the ControlValue calls inside them would overlap. Any bare calls then count as literal
          ' text.
          If mx1.Count > 0 Then
            For Each m As Match In mx1
              pText.Add(New Tuple(Of Integer, Integer)(m.Index, m.Length))
            Next
          Else
            For Each m As Match In mx2
              pText.Add(New Tuple(Of Integer, Integer)(m.Index, m.Length))
            Next
            For Each m As Match In mx3
              pText.Add(New Tuple(Of Integer, Integer)(m.Index, m.Length))
            Next
          End If
          ' Spans are sorted by index so the text between them can be taken left to right.
          pText = pText.OrderBy(Function(i) i.Item1).ToList


          ' 2) belongings to pText are sorted by index
          result = String.Empty
          Dim currentPos As Integer = 0
          For Each t In pText
            ' Overlapping spans cannot be split cleanly, so the trimmed sentence is returned as it
            ' is.
            If t.Item1 < currentPos Then
              Return sentence
            End If
            Dim field As String = String.Empty
            Dim text As String = sentence.Substring(t.Item1, t.Item2)
            ' The text between the previous span and this call is a literal. Its stray spaces,
            ' ampersands, quotes, underscores and line breaks are stripped, and it is re-quoted
            ' with a trailing space, plus a leading space when it is not first.
            field = sentence.Substring(currentPos, t.Item1 - currentPos)
            If Not String.IsNullOrEmpty(field) Then
              field = field.TrimEnd(" "c, "&"c, "_"c, vbCr, vbLf, """"c).TrimStart(" "c, "&"c, """"c)
              ' encloses text by apostrophes
              If Not String.IsNullOrEmpty(result) Then
                field = """ " & field & " """
              Else
                field = """" & field & " """
              End If
            End If
            If Not String.IsNullOrEmpty(field) Then
              text = " & " & text
            End If
            ' A trailing joiner is added only when more text follows the call.
            If sentence.Length > (t.Item1 + t.Item2) Then
              text &= " & "
            End If
            result &= field & text
            currentPos = t.Item1 + t.Item2
          Next
          ' Worked example: Invoice ControlValue(!No) paid gives "Invoice " & ControlValue(!No) &
          ' then the remainder " paid", whose literal gets a leading space inside its quotes.
          If currentPos < sentence.Length Then
            Dim field As String = sentence.Substring(currentPos)
            field = field.TrimEnd(" "c, "&"c, """"c).TrimStart(" "c, "&"c, """"c)
            field = """ " & field & """"
            result &= field
          End If
          ' An empty literal left between two joiners becomes a single-space literal, so two
          ' adjacent fields stay separated.
          result = result.Replace("& """" &", "& "" "" &")
        End If
      End If
    End If
    Return result
  End Function

  Private Sub PanelMailSubject_VisibleChanged(sender As Object, e As EventArgs) Handles PanelMailSubject.VisibleChanged
    ' The subject is normalized whenever the panel is shown or hidden, and the caret moves to the
    ' end.
    TextBoxSubject.Text = NormalizeTextForCode(TextBoxSubject.Text)
    TextBoxSubject.SelectionStart = TextBoxSubject.Text.Length
    TextBoxSubject.SelectionLength = 0
  End Sub

End Class
