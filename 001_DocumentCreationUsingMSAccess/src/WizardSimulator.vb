' Drives a DocumentCreationProcessWizard through its pages without user input, taking each
' control's setting from the XML file named by AppSettings.UnitTestXMLFile. Run loads that file
' into _root once, and GetValue looks up values by control name for each page in order: source
' object, template, record scope, procedure names and save options. Between pages it checks
' wizard.ButtonNext.Enabled and closes the wizard when a setting leaves it disabled. For the
' template page it starts Word late-bound, creates and saves the template through a COM add-in,
' and releases the COM references held in its local variables. It ends by recording visited pages
' and showing the Code page.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml.Linq

Friend Class WizardSimulator
    ''' <summary>
    ''' Root element of the test XML. Run sets it at the start of each call, and GetValue searches
    ''' it; before the first Run it is Nothing, so GetValue returns Nothing.
    ''' </summary>
    Private _root As XElement

    Sub New()
        _root = Nothing
    End Sub

    ''' <summary>
    ''' A setting is applied only when GetValue returns a non-empty string, so an absent entry
    ''' leaves the wizard's own state. Boolean settings go through Boolean.Parse, which throws
    ''' FormatException on anything other than true or false; outside the Word block such an
    ''' exception is not caught here. Each failure path that is checked closes the wizard and exits.
    ''' </summary>
    Friend Sub Run(wizard As DocumentCreationProcessWizard)
        Dim value As String = Nothing

        ' F, T or Q for a form, table or query source. It prefixes automatic procedure names; when
        ' it is F, it selects ControlValue in filename code and allows the start-from-button
        ' setting. An unmatched TabControlAccess value leaves it at F.
        Dim procedureNamePart = "F"

        _root = XDocument.Load(AppSettings.UnitTestXMLFile).Root

        'Page: Source

        value = GetValue("TabControlAccess")
        Select Case value
            Case "TabPageForm"
                wizard.TabControlAccess.SelectedTab = wizard.TabPageForm
            Case "TabPageTable"
                wizard.TabControlAccess.SelectedTab = wizard.TabPageTable
                procedureNamePart = "T"
            Case "TabPageQuery"
                wizard.TabControlAccess.SelectedTab = wizard.TabPageQuery
                procedureNamePart = "Q"
        End Select

        ' Runs after the source tab is chosen and before the object is selected, so the steps
        ' below work on the wizard state this call leaves.
        wizard.ProcessingAccess()

        Dim listBoxObjectsValue = GetValue("ListBoxObjects")
        ' The raw name is kept because it also builds the automatic template path and the first
        ' four characters of generated procedure names.
        wizard.ListBoxObjects.SelectedItem = listBoxObjectsValue

        ' The datasheet option is read only while the checkbox is visible. Its checked state later
        ' picks DS or RS in table and query procedure names, and ControlValue or Nz in filename
        ' code.
        If wizard.CheckBoxUseDatasheet.Visible Then
            value = GetValue("CheckBoxUseDatasheet")
            If Not String.IsNullOrEmpty(value) Then
                wizard.CheckBoxUseDatasheet.Checked = Boolean.Parse(value)
            End If
        End If


        'Page: Template
        If wizard.ButtonNext.Enabled Then
            ' A disabled Next button ends the run with an "Incorrect Object" message instead of
            ' moving to the template page.
            wizard.SetPageIndex(DocumentCreationProcessWizard.WizardPageIndex.Template)
        Else
            MsgBox("Incorrect Object " & listBoxObjectsValue)
            wizard.Close()
            Exit Sub
        End If
        Dim templateName As String
        value = GetValue("ComboBoxBasedOn")
        ' AUTOMATIC builds the project path plus Templates\<object>.dotx, and the result is also
        ' shown in ComboBoxBasedOn. For example, object Invoices in C:\Db gives
        ' C:\Db\Templates\Invoices.dotx. Any other value is used as given if that file exists;
        ' otherwise it is looked up as a name under the same Templates folder.
        If value = "AUTOMATIC" Then
            templateName = Path.Combine(AccessHelper.Application.CurrentProject.Path, "Templates", listBoxObjectsValue & ".dotx")
            wizard.ComboBoxBasedOn.Text = templateName
        Else
            templateName = value
            If Not File.Exists(templateName) Then
                templateName = Path.Combine(AccessHelper.Application.CurrentProject.Path, "Templates", templateName)
            End If
        End If
        ' Both branches end here, so a template that exists under neither path stops the run
        ' before Word is started.
        If Not File.Exists(templateName) Then
            MessageBox.Show("File " & templateName & " is missing")
            wizard.Close()
            Exit Sub
        End If

        ' Create the template
        Dim appType As Type
        Dim app As Object = Nothing
        Dim documents As Object = Nothing
        Dim doc As Object = Nothing
        Dim comAddIns As Object = Nothing
        Dim addIn As Object = Nothing
        Dim addInObject As Object = Nothing
        Try
            ' Word is late-bound through CreateObject, so every call below is resolved at run
            ' time, either through InvokeMember or through late binding on Object.
            app = CreateObject("Word.Application")
            appType = app.GetType()
            If app IsNot Nothing Then
                wizard.FileDialogFilters = DestApp.GetFilters(app)
                ' The temp file name comes from a fresh GUID, giving Path.GetTempPath\_<guid>.tmp.
                ' The same path goes to the wizard and, as TempFile, to the add-in, so both refer
                ' to one file.
                Dim destAppTempFile As String = Path.Combine(Path.GetTempPath, String.Format("_{0}.tmp", Guid.NewGuid))
                wizard.SetTempFile(destAppTempFile)

                ' The WordTemplateDesigner.Connect add-in is taken from Word's COMAddIns and
                ' connected if it is not already connected, because its Object is used below for
                ' AddParameter and FillOutput.
                comAddIns = appType.InvokeMember("COMAddIns", System.Reflection.BindingFlags.GetProperty, Nothing, app, Nothing)
                addIn = comAddIns.Item("WordTemplateDesigner.Connect")
                If Not addIn.Connect Then
                    addIn.Connect = True
                End If

                documents = app.GetType().InvokeMember("Documents", System.Reflection.BindingFlags.GetProperty, Nothing, app, Nothing)
                Dim args = {templateName, True, 0, True}
                ' Documents.Add creates a new document based on templateName. The array supplies
                ' Word's Add parameters by position.
                doc = documents.GetType.InvokeMember("Add", System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.InvokeMethod, Nothing, documents, args)

                addInObject = addIn.Object
                ' The parameters reach the add-in after the document exists and before it is
                ' saved.
                addInObject.AddParameter("TempFile", destAppTempFile)
                addInObject.AddParameter("NewTemplate", "1")

                ' The current DisplayAlerts value is read first, so the save runs with the value
                ' set just below and the earlier setting is restored afterwards.
                Dim propertyValue =
                        app.GetType.InvokeMember("DisplayAlerts",
                                                 System.Reflection.BindingFlags.GetProperty,
                                                 Nothing,
                                                 app,
                                                 Nothing)

                args = {0}
                app.GetType.InvokeMember("DisplayAlerts",
                                         System.Reflection.BindingFlags.SetProperty,
                                         Nothing,
                                         app,
                                         args)

                '14 - wdFormatXMLTemplate
                args = {templateName, 14,
                        AccessHelper.MissingValue, AccessHelper.MissingValue, False, AccessHelper.MissingValue,
                        AccessHelper.MissingValue, AccessHelper.MissingValue,
                        AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue,
                        AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue}

                ' SaveAs writes to templateName itself, so the file the document was based on is
                ' replaced by the newly built template. The arguments are positional, and
                ' MissingValue fills the parameters left at Word's defaults.
                doc.GetType.InvokeMember("SaveAs",
                                         System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.InvokeMethod,
                                         Nothing,
                                         doc,
                                         args)

                ' Reset DisplayAlerts
                args = {propertyValue}
                app.GetType.InvokeMember("DisplayAlerts",
                                         System.Reflection.BindingFlags.SetProperty,
                                         Nothing,
                                         app,
                                         args)

                ' FillOutput receives the saved document while it is still open.
                addInObject.FillOutput(doc)

                ' Close the document
                args = {-1, AccessHelper.MissingValue, AccessHelper.MissingValue}
                ' The document is closed before Word is told to quit.
                doc.GetType.InvokeMember("Close",
                                         System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.InvokeMethod,
                                         Nothing,
                                         doc,
                                         args)

                ' Quit
                app.GetType.InvokeMember("Quit", System.Reflection.BindingFlags.InvokeMethod, Nothing, app, args)
            End If
        Catch ex As Exception
            ' Any COM or reflection failure inside the block shows the full exception text. Exit
            ' Sub here still runs the Finally block, so the references are released before Run
            ' returns.
            MsgBox(ex.ToString)
            ' A Word started above is closed without saving, so it does not stay in the background.
            If app IsNot Nothing Then
                Try
                    app.GetType.InvokeMember("Quit", System.Reflection.BindingFlags.InvokeMethod, Nothing, app, {0, AccessHelper.MissingValue, AccessHelper.MissingValue})
                Catch
                End Try
            End If
            wizard.Close()
            Exit Sub
        Finally
            ' https://blogs.msdn.microsoft.com/vsod/2010/04/20/rot-less-unit-testing/
            ' Check http://stackoverflow.com/questions/163397/why-is-finalreleasecomobject-evil
            If doc IsNot Nothing Then Helper.MarshalReleaseComObject(doc)
            If documents IsNot Nothing Then Helper.MarshalReleaseComObject(documents)
            If addInObject IsNot Nothing Then Helper.MarshalReleaseComObject(addInObject)
            If addIn IsNot Nothing Then Helper.MarshalReleaseComObject(addIn)
            If comAddIns IsNot Nothing Then Helper.MarshalReleaseComObject(comAddIns)
            ' Each reference is released only if it was obtained, with the document first and the
            ' application last, after the objects obtained from it. This runs on both the success
            ' path and the Catch path.
            If app IsNot Nothing Then Helper.MarshalReleaseComObject(app)
        End Try

        ' The template page must leave Next enabled for the run to reach the record-scope page.
        If wizard.ButtonNext.Enabled Then
            wizard.SetPageIndex(DocumentCreationProcessWizard.WizardPageIndex.SingleOrMultipleRecords)
        Else
            MessageBox.Show("Template is not created")
            wizard.Close()
            Exit Sub
        End If

        ' Single, All and Selected are applied independently. Each checked one calls SetPageIndex,
        ' so the last checked one in this order decides the page the wizard is left on.
        value = GetValue("CheckBoxSingle")
        If Not String.IsNullOrEmpty(value) Then
            wizard.CheckBoxSingle.Checked = Boolean.Parse(value)
            If wizard.CheckBoxSingle.Checked Then
                wizard.SetPageIndex(DocumentCreationProcessWizard.WizardPageIndex.SingleRecord)
            End If
        End If
        value = GetValue("CheckBoxMultiple")
        If Not String.IsNullOrEmpty(value) Then
            wizard.CheckBoxAll.Checked = Boolean.Parse(value)
        End If
        value = GetValue("CheckBoxAll")
        If Not String.IsNullOrEmpty(value) Then
            wizard.CheckBoxAll.Checked = Boolean.Parse(value)
            If wizard.CheckBoxAll.Checked Then
                wizard.SetPageIndex(DocumentCreationProcessWizard.WizardPageIndex.AllRecords)
            End If
        End If
        value = GetValue("CheckBoxSelected")
        If Not String.IsNullOrEmpty(value) Then
            wizard.CheckBoxSelected.Checked = Boolean.Parse(value)
            If wizard.CheckBoxSelected.Checked Then
                wizard.SetPageIndex(DocumentCreationProcessWizard.WizardPageIndex.SelectedRecords)
            End If
        End If

        ' This check comes after all three scope settings, so a combination that leaves Next
        ' disabled stops the run.
        If Not wizard.ButtonNext.Enabled Then
            MsgBox("Incorrect settings")
            wizard.Close()
            Exit Sub
        End If

        ' This value is read here only to shape generated procedure names. The same key is read
        ' again on the SaveAs page to set the checkbox.
        value = GetValue("CheckBoxUseSaveAsDialog")
        Dim useSaveAsDialog = False
        If Not String.IsNullOrEmpty(value) Then
            useSaveAsDialog = Boolean.Parse(value)
        End If

        ' Prepare a date template
        ' Use date/minutes/seconds parts of date to differentiate
        ' Use DLG suffix when Save As dialog is used
        Dim differential = listBoxObjectsValue.Substring(0, 4) & "{0}" &
        If(useSaveAsDialog, "DLG", "") & Date.Now.ToString("MMddmss")

        ' Single
        If wizard.CheckBoxSingle.Checked Then
            ' Automatic names join procedureNamePart, then DS or RS for tables and queries, then
            ' differential with {0} replaced by SNG, MUL or SEL. For example, object Customers
            ' from a table with the datasheet unchecked, the Save As dialog on, and MMddmss
            ' yielding 0307509 gives the differential Cust{0}DLG0307509 and the name
            ' TRSCustSNGDLG0307509. The object name needs at least four characters for
            ' Substring(0, 4).
            value = GetValue("TextBoxProcedureNameSingleRecord")
            Dim procedureName As String = procedureNamePart
            If value = "AUTOMATIC" Then
                If procedureNamePart <> "F" Then
                    procedureName &= If(wizard.CheckBoxUseDatasheet.Checked, "DS", "RS")
                End If
                procedureName &= String.Format(differential, "SNG")
            Else
                procedureName = value
            End If
            ' A missing or empty setting fails here, because only AUTOMATIC produces a generated
            ' name, and a generated name starts with the non-empty procedureNamePart.
            If String.IsNullOrEmpty(procedureName) Then
                MsgBox("Incorrect TextBoxProcedureNameSingleRecord")
                wizard.Close()
                Exit Sub
            End If
            wizard.TextBoxProcedureNameSingleRecord.Text = procedureName
            value = GetValue("TextBoxFriendlyNameSingleRecord")
            If Not String.IsNullOrEmpty(value) Then
                wizard.TextBoxFriendlyNameSingleRecord.Text = value
            End If
            value = GetValue("CheckBoxCreateMacroSingle")
            If Not String.IsNullOrEmpty(value) Then
                wizard.CheckBoxCreateMacroSingle.Checked = Boolean.Parse(value)
            End If
        End If

        ' All
        If wizard.CheckBoxAll.Checked Then
            ' Uses the same naming rules as the single-record block, with MUL as the {0} part.
            value = GetValue("TextBoxProcedureNameAllRecords")
            Dim procedureName As String = procedureNamePart
            If value = "AUTOMATIC" Then
                If procedureNamePart <> "F" Then
                    procedureName &= If(wizard.CheckBoxUseDatasheet.Checked, "DS", "RS")
                End If
                procedureName &= String.Format(differential, "MUL")
            Else
                procedureName = value
            End If
            If String.IsNullOrEmpty(procedureName) Then
                MsgBox("Incorrect TextBoxProcedureNameAllRecords")
                wizard.Close()
                Exit Sub
            End If
            wizard.TextBoxProcedureNameAllRecords.Text = procedureName
            value = GetValue("TextBoxFriendlyNameAllRecords")
            If Not String.IsNullOrEmpty(value) Then
                wizard.TextBoxFriendlyNameAllRecords.Text = value
            End If
            value = GetValue("CheckBoxCreateMacroAll")
            If Not String.IsNullOrEmpty(value) Then
                wizard.CheckBoxCreateMacroAll.Checked = Boolean.Parse(value)
            End If
        End If

        ' Selected
        If wizard.CheckBoxSelected.Checked Then
            ' Uses the same naming rules, with SEL as the {0} part. This block also reads
            ' CheckBoxStartFromButton, but only for form sources.
            value = GetValue("TextBoxProcedureNameSelectedRecords")
            Dim procedureName As String = procedureNamePart
            If value = "AUTOMATIC" Then
                If procedureNamePart <> "F" Then
                    procedureName &= If(wizard.CheckBoxUseDatasheet.Checked, "DS", "RS")
                End If
                procedureName &= String.Format(differential, "SEL")
            Else
                procedureName = value
            End If
            If String.IsNullOrEmpty(procedureName) Then
                MsgBox("Incorrect TextBoxProcedureNameSelectedRecords")
                wizard.Close()
                Exit Sub
            End If
            wizard.TextBoxProcedureNameSelectedRecords.Text = procedureName
            value = GetValue("TextBoxFriendlyNameSelectedRecords")
            If Not String.IsNullOrEmpty(value) Then
                wizard.TextboxFriendlyNameSelectedRecords.Text = value
            End If
            value = GetValue("CheckBoxCreateMacroSelected")
            If Not String.IsNullOrEmpty(value) Then
                wizard.CheckBoxCreateMacroSelected.Checked = Boolean.Parse(value)
            End If
            If procedureNamePart = "F" Then
                value = GetValue("CheckBoxStartFromButton")
                If Not String.IsNullOrEmpty(value) Then
                    wizard.CheckBoxStartFromButton.Checked = Boolean.Parse(value)
                End If
            End If
        End If

        'Page: SaveAs Choice
        wizard.SetPageIndex(DocumentCreationProcessWizard.WizardPageIndex.SaveAsChoice)

        ' Saving documents turns the folder and filename choices on and locks them. A Save As
        ' dialog then clears and unlocks them and turns overwriting on. The CheckBoxSpecifyFolder
        ' and CheckBoxSpecifyFile values read below override both defaults because they are
        ' applied later.
        value = GetValue("CheckBoxSaveDocuments")
        If Not String.IsNullOrEmpty(value) Then
            wizard.CheckBoxSaveDocuments.Checked = Boolean.Parse(value)
            If wizard.CheckBoxSaveDocuments.Checked Then
                wizard.CheckBoxSpecifyFolder.Checked = True
                wizard.CheckBoxSpecifyFile.Checked = True
                wizard.CheckBoxSpecifyFolder.Enabled = False
                wizard.CheckBoxSpecifyFile.Enabled = False
            End If
        End If

        If wizard.CheckBoxSaveDocuments.Checked Then
            value = GetValue("CheckBoxUseSaveAsDialog")
            If Not String.IsNullOrEmpty(value) Then
                wizard.CheckBoxUseSaveAsDialog.Checked = Boolean.Parse(value)
                If wizard.CheckBoxUseSaveAsDialog.Checked Then
                    wizard.CheckBoxSpecifyFolder.Checked = False
                    wizard.CheckBoxSpecifyFile.Checked = False
                    wizard.CheckBoxSpecifyFolder.Enabled = True
                    wizard.CheckBoxSpecifyFile.Enabled = True
                    wizard.CheckBoxOverwriteExisting.Checked = True
                    wizard.CheckBoxOverwriteExisting.Text = "Allow overwriting the existing file"
                End If
            End If
            value = GetValue("CheckBoxSpecifyType")
            If Not String.IsNullOrEmpty(value) Then
                wizard.CheckBoxSpecifyType.Checked = Boolean.Parse(value)
            End If
            value = GetValue("CheckBoxSpecifyFolder")
            If Not String.IsNullOrEmpty(value) Then
                wizard.CheckBoxSpecifyFolder.Checked = Boolean.Parse(value)
            End If
            value = GetValue("CheckBoxSpecifyFile")
            If Not String.IsNullOrEmpty(value) Then
                wizard.CheckBoxSpecifyFile.Checked = Boolean.Parse(value)
            End If
            value = GetValue("CheckBoxOverwriteExisting")
            If Not String.IsNullOrEmpty(value) Then
                wizard.CheckBoxOverwriteExisting.Checked = Boolean.Parse(value)
            End If
            value = GetValue("CheckBoxCloseDocuments")
            If Not String.IsNullOrEmpty(value) Then
                wizard.CheckBoxCloseDocuments.Checked = Boolean.Parse(value)
            End If
            value = GetValue("CheckBoxRecordDocuments")
            If Not String.IsNullOrEmpty(value) Then
                wizard.CheckBoxRecordDocuments.Checked = Boolean.Parse(value)
            End If
            ' AUTOMATIC selects the first entry. Any other value selects the first item whose
            ' SaveAsType.Type matches it ignoring case; if nothing matches, the selection stays as
            ' it was.
            value = GetValue("ListBoxSaveAsType")
            If Not String.IsNullOrEmpty(value) Then
                If value = "AUTOMATIC" Then
                    wizard.ListBoxSaveAsType.SelectedIndex = 0
                Else
                    For i = 0 To wizard.ListBoxSaveAsType.Items.Count - 1 Step 1
                        If CType(wizard.ListBoxSaveAsType.Items(i), SaveAsType).Type.ToLower = value.ToLower Then
                            wizard.ListBoxSaveAsType.SelectedIndex = i
                            Exit For
                        End If
                    Next i
                End If
            End If
            If wizard.CheckBoxSpecifyFolder.Checked Then
                value = GetValue("TextBoxCodeSpecifyFolder")
                If Not String.IsNullOrEmpty(value) Then
                    If value = "AUTOMATIC" Then
                        Dim s1 As String
                        s1 = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                        If Not String.IsNullOrEmpty(s1) Then
                            Dim s2 As String
                            s2 = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                            Dim prefix As String = ""
                            If s1.ToLower.StartsWith(s2.ToLower) Then
                                prefix = "Environ$(" & Chr(34) & "USERPROFILE" & Chr(34) & ") & "
                                s1 = s1.Substring(s2.Length)
                            End If
                            wizard.TextBoxCodeSpecifyFolder.Text = prefix & Chr(34) & s1 & Chr(34)
                        End If
                    Else
                        wizard.TextBoxCodeSpecifyFolder.Text = value
                    End If
                End If
                ' An empty folder textbox stops the run, whether it comes from a missing setting
                ' or an empty Documents path.
                If String.IsNullOrEmpty(wizard.TextBoxCodeSpecifyFolder.Text) Then
                    MsgBox("Incorrect Folder")
                    wizard.Close()
                    Exit Sub
                End If
            End If
            If wizard.CheckBoxSpecifyFile.Checked Then
                ' AUTOMATIC builds code from the name of wizard.Elements(0), which must exist.
                ' Forms and datasheets use ControlValue, and other table or query sources use Nz;
                ' for example, a column named ID gives ReplaceIllegalCharacters(Nz(![ID]), "_").
                ' Any other value is wrapped in double quotes as a string literal, unlike the
                ' folder.
                value = GetValue("TextBoxCodeSpecifyFilename")
                If Not String.IsNullOrEmpty(value) Then
                    If value = "AUTOMATIC" Then
                        Dim nameCol = wizard.Elements(0).Name
                        If procedureNamePart = "F" OrElse
                            wizard.CheckBoxUseDatasheet.Checked Then
                            wizard.TextBoxCodeSpecifyFilename.Text =
                                String.Format("ReplaceIllegalCharacters({0}(![{1}]), ""_"")", "ControlValue", nameCol)
                        Else
                            wizard.TextBoxCodeSpecifyFilename.Text =
                                String.Format("ReplaceIllegalCharacters({0}(![{1}]), ""_"")", "Nz", nameCol)
                        End If
                    Else
                        wizard.TextBoxCodeSpecifyFilename.Text = Chr(34) & value & Chr(34)
                    End If
                End If
                If String.IsNullOrEmpty(wizard.TextBoxCodeSpecifyFilename.Text) Then
                    MsgBox("Incorrect Filename")
                    wizard.Close()
                    Exit Sub
                End If
            End If

            ' Without the Save As dialog, the existing-file behaviour is chosen in the order
            ' Suffixed, then AllowReplacing. It falls back to RadioButtonUseSaveAsDialog when
            ' neither ends up checked.
            If Not wizard.CheckBoxUseSaveAsDialog.Checked Then
                value = GetValue("RadioButtonSuffixed")
                If Not String.IsNullOrEmpty(value) Then
                    wizard.RadioButtonSuffixed.Checked = Boolean.Parse(value)
                End If
                If Not wizard.RadioButtonSuffixed.Checked Then
                    value = GetValue("RadioButtonAllowReplacing")
                    If Not String.IsNullOrEmpty(value) Then
                        wizard.RadioButtonAllowReplacing.Checked = Boolean.Parse(value)
                    End If
                    If Not wizard.RadioButtonAllowReplacing.Checked Then
                        wizard.RadioButtonUseSaveAsDialog.Checked = True
                    End If
                End If
            End If

            ' The intermediate-file options apply only when the selected SaveAsType has
            ' NonNativeType set.
            If wizard.ListBoxSaveAsType.SelectedItem IsNot Nothing Then
                If CType(wizard.ListBoxSaveAsType.SelectedItem, SaveAsType).NonNativeType Then
                    value = GetValue("CheckBoxCloseIntermediate")
                    If Not String.IsNullOrEmpty(value) Then
                        wizard.CheckBoxCloseIntermediate.Checked = Boolean.Parse(value)
                    End If
                    value = GetValue("CheckBoxDeleteIntermediate")
                    If Not String.IsNullOrEmpty(value) Then
                        wizard.CheckBoxDeleteIntermediate.Checked = Boolean.Parse(value)
                    End If
                    value = GetValue("CheckBoxOpenExportedDocument")
                    If Not String.IsNullOrEmpty(value) Then
                        wizard.CheckBoxOpenExportedDocument.Checked = Boolean.Parse(value)
                    End If
                End If
            End If

        End If

        ' Records as visited, in wizard order, each page that the options now set make part of the
        ' path, and then shows the Code page.
        wizard.AddVisitedPage(DocumentCreationProcessWizard.WizardPageIndex.Source)
        wizard.AddVisitedPage(DocumentCreationProcessWizard.WizardPageIndex.Template)
        wizard.AddVisitedPage(DocumentCreationProcessWizard.WizardPageIndex.SingleOrMultipleRecords)
        If wizard.CheckBoxSingle.Checked Then
            wizard.AddVisitedPage(DocumentCreationProcessWizard.WizardPageIndex.SingleRecord)
        End If
        If wizard.CheckBoxAll.Checked Then
            wizard.AddVisitedPage(DocumentCreationProcessWizard.WizardPageIndex.AllRecords)
        End If
        If wizard.CheckBoxSelected.Checked Then
            wizard.AddVisitedPage(DocumentCreationProcessWizard.WizardPageIndex.SelectedRecords)
        End If
        wizard.AddVisitedPage(DocumentCreationProcessWizard.WizardPageIndex.SaveAsChoice)
        If wizard.CheckBoxSaveDocuments.Checked Then
            If wizard.CheckBoxSpecifyType.Checked Then
                wizard.AddVisitedPage(DocumentCreationProcessWizard.WizardPageIndex.SpecifyType)
            End If
            If wizard.CheckBoxSpecifyFolder.Checked Then
                wizard.AddVisitedPage(DocumentCreationProcessWizard.WizardPageIndex.SpecifyFolder)
            End If
            If wizard.CheckBoxSpecifyFile.Checked Then
                wizard.AddVisitedPage(DocumentCreationProcessWizard.WizardPageIndex.SpecifyFilename)
            End If
            If wizard.CheckBoxSpecifyFile.Checked Then
                wizard.AddVisitedPage(DocumentCreationProcessWizard.WizardPageIndex.SpecifyFilename)
            End If
            ' The no-automatic-overwriting page counts only when overwriting is off and no Save As
            ' dialog is used.
            If Not wizard.CheckBoxOverwriteExisting.Checked AndAlso
                Not wizard.CheckBoxUseSaveAsDialog.Checked Then
                wizard.AddVisitedPage(DocumentCreationProcessWizard.WizardPageIndex.SaveAsNoAutomaticOverwriting)
            End If
            If wizard.ListBoxSaveAsType.SelectedItem IsNot Nothing Then
                If CType(wizard.ListBoxSaveAsType.SelectedItem, SaveAsType).NonNativeType Then
                    wizard.AddVisitedPage(DocumentCreationProcessWizard.WizardPageIndex.AdditionalCloseBehaviour)
                End If
            End If
        End If
        wizard.SetPageIndex(DocumentCreationProcessWizard.WizardPageIndex.Code)

    End Sub

    ''' <summary>
    ''' Returns the value attribute of the first element anywhere under _root whose name attribute
    ''' equals controlName. If no element matches, or the match has no value attribute, the
    ''' resulting NullReferenceException is swallowed and Nothing is returned, which callers treat
    ''' as "leave unchanged".
    ''' </summary>
    Private Function GetValue(controlName As String) As String
        Dim result As String = Nothing
        Try
            result =
                (From e In _root.Descendants
                 Where CStr(e.Attribute("name")) = controlName).FirstOrDefault.
                 Attribute("value").Value
        Catch
        End Try
        Return result
    End Function

End Class
