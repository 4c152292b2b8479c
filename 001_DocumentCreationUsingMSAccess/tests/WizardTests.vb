Imports System.Text.RegularExpressions
Imports Microsoft.Vbe.Interop

''' <summary>
''' The document-creation process: DocumentCreationWizard.Execute writes the VBA procedure and its
''' attributes line into the database, as Finish hands it on.
''' </summary>
Public Class WizardTests

    Private Shared Function SavedModule(host As AccessTestHost, name As String) As String
        ' Saved modules are read from a folder named after the database with the extension
        ' .modules. For example, "db.xml" gives "db.modules/DocumentCreationWord.bas".
        Return File.ReadAllText(Path.ChangeExtension(host.Database, ".modules") & "/" & name & ".bas")
    End Function

    ''' <summary>
    ''' Plays the designer: writes the template and the result file the wizard watches, and waits
    ''' until the wizard has read it.
    ''' </summary>
    Private Shared Function TakeDesignerResult(host As AccessTestHost, wizard As DocumentCreationProcessWizard, templateName As String, content As String, ParamArray fields As String()) As String
        Dim template = Path.Combine(host.Folder, templateName)
        File.WriteAllText(template, content)
        Dim resultFile = Path.Combine(host.Folder, "result.tmp")
        ' SetTempFile comes before the file is written, so the wizard is already watching that
        ' path when the result appears.
        wizard.SetTempFile(resultFile)
        ' The result file holds the template path on its first line and then one field per line,
        ' the same layout DesignerDouble writes.
        File.WriteAllLines(resultFile, {template}.Concat(fields))
        Dim until = DateTime.Now.AddSeconds(10)
        ' The wizard enables Next once it has read the result. The loop pumps messages for up to
        ' ten seconds, and the assertion's message names what was being waited for.
        While Not wizard.ButtonNext.Enabled AndAlso DateTime.Now < until
            Application.DoEvents()
        End While
        Assert.True(wizard.ButtonNext.Enabled, "designer result read")
        Return template
    End Function

    Private Shared Sub ChooseCustomersTable(wizard As DocumentCreationProcessWizard, useDatasheet As Boolean)
        wizard.Show()
        ' Index 1 selects the tables tab. Customers is chosen, the datasheet option set, and Next
        ' moves to the following page.
        wizard.TabControlAccess.SelectedIndex = 1
        wizard.ListBoxObjects.SelectedItem = "Customers"
        wizard.CheckBoxUseDatasheet.Checked = useDatasheet
        wizard.ButtonNext.PerformClick()
    End Sub

    ''' <summary>
    ''' Each row gives the application, the Access object and its type number. The number is cast to
    ''' AccessObjectType for the wizard and for the expected attributes line.
    ''' </summary>
    <Theory>
    <InlineData("Word", "Customers", 1)>
    <InlineData("Excel", "qryActiveCustomers", 2)>
    <InlineData("PowerPoint", "frmCustomers", 0)>
    <InlineData("HTML", "Customers", 1)>
    <InlineData("Outlook", "frmCustomers", 0)>
    Public Sub ExecuteWritesTheProcessAndItsAttributes(appName As String, objectName As String, objectType As Integer)
        Using host As New AccessTestHost()
            Dim app = DestApp.GetAppByName(appName)
            DestApp.Current = app
            Dim elements As New List(Of AccessControl)
            ' Type 0 takes the form's suitable controls, and the other types take the object's
            ' fields.
            If objectType = 0 Then
                Dim formControls As New List(Of AccessControl)
                AccessHelper.GetAccessFormSuitableControls(AccessHelper.GetAccessForm(objectName), elements, formControls)
            Else
                elements = AccessHelper.GetFields(objectName)
            End If
            ' Outlook needs a mail item. Its To expression must later appear in the code without
            ' the surrounding quotes, as ".To = ControlValue(Control:=![Email])".
            If TypeOf app Is DestAppOutlook Then CType(app, DestAppOutlook).Items.Add(New OutlookMail() With {.To = "ControlValue(Control:=![Email])", .Subject = """Your order""", .Attachments = New List(Of String)})
            ' The wizard is filled in directly with both procedure names, so Execute must write a
            ' current-record function and an all-records function.
            Dim wizard As New DocumentCreationWizard() With {
                .DestinationApplication = app,
                .ProcedureNameSingleRecord = "CreateLetter_Current", .FriendlyNameSingleRecord = "Letter (current record)",
                .ProcedureNameAllRecords = "CreateLetter_All", .FriendlyNameAllRecords = "Letter (all records)",
                .TemplateFile = Path.Combine(host.Folder, "Letter.dotx"),
                .ObjectType = CType(objectType, DocumentProcessCreatorCore.AccessObjectType), .ObjectName = objectName, .UseDatasheet = True,
                .Elements = elements, .AllElements = elements,
                .SaveCreatedDocument = Not TypeOf app Is DestAppOutlook, .CloseDocumentAfterSaving = True,
                .SaveAsType = app.SaveAsDocumentTypes.FirstOrDefault(),
                .CurrentProjectPath = host.Folder}
            ' Execute must return True without showing any message box.
            Dim messages = AccessTestHost.MessagesOf(Sub() Assert.True(wizard.Execute()))
            Assert.Empty(messages)
            ' The process module's name is DocumentCreation followed by the application name, for
            ' example DocumentCreationExcel.
            Dim code = SavedModule(host, "DocumentCreation" & appName)
            Assert.Contains("Public Function CreateLetter_Current(", code)
            Assert.Contains("Public Function CreateLetter_All(", code)
            ' An empty source makes no document: the recordset is only moved when it has records.
            Assert.Matches("If \.RecordCount <> 0 Then\r\n\t+\.MoveLast\r\n\t+\.MoveFirst\r\n\t+End If\r\n", code)
            If TypeOf app Is DestAppOutlook Then Assert.Contains(".To = ControlValue(Control:=![Email])", code)
            ' Saving the process module saved the project's changed modules: the line is there after reopening.
            host.App.CloseCurrentDatabase()
            host.App.OpenCurrentDatabase(host.Database)
            ' The attributes module is read only after reopening. For the all-records procedure
            ' its line must set ite(1) to ite(4): the name, the friendly name, "ac" followed by
            ' the enum member's name, and the object name.
            Dim attributes = host.App.VBE.ActiveVBProject.VBComponents.Item("DocumentCreationAttributes").CodeModule.ToString()
            Assert.Contains("ite(1) = ""CreateLetter_All"": ite(2) = ""Letter (all records)"": ite(3) = ac" & CType(objectType, DocumentProcessCreatorCore.AccessObjectType).ToString() & ": ite(4) = """ & objectName & """", attributes)
        End Using
    End Sub

    <Fact>
    Public Sub GeneratedProceduresDeclareEachVariableOnce()
        Using host As New AccessTestHost()
            ' A current-record process of a form without its datasheet, whose subform has columns,
            ' saved through the dialog that opens again when the user keeps an existing file; and
            ' an Outlook process attaching two Access objects.
            Dim word = DestApp.GetAppByName("Word")
            DestApp.Current = word
            Dim elements As New List(Of AccessControl), formControls As New List(Of AccessControl)
            AccessHelper.GetAccessFormSuitableControls(AccessHelper.GetAccessForm("frmCustomers"), elements, formControls)
            ' This process is current-record only, on the form, saved through the save-as dialog,
            ' with replacing allowed and a quoted file name expression.
            Dim letter As New DocumentCreationWizard() With {
                .DestinationApplication = word, .ProcedureNameSingleRecord = "CreateLetter_Current",
                .TemplateFile = Path.Combine(host.Folder, "Letter.dotx"), .CurrentProjectPath = host.Folder,
                .ObjectType = DocumentProcessCreatorCore.AccessObjectType.Form, .ObjectName = "frmCustomers",
                .Elements = elements, .AllElements = elements, .SaveCreatedDocument = True, .UseSaveAsDialog = True,
                .AllowReplacingExistingFile = True, .FileName = """Letter""", .SaveAsType = word.SaveAsDocumentTypes.First()}
            Dim outlook = CType(DestApp.GetAppByName("Outlook"), DestAppOutlook)
            outlook.Items.Add(New OutlookMail() With {.To = """a@example.com""", .Attachments = New List(Of String) From {"rptOrders", "rptInvoices"}})
            host.App.RunAnswers("FriendlyNameToProcedureName") = Function(args) "Get" & CStr(args(0))
            Dim mail As New DocumentCreationWizard() With {
                .DestinationApplication = outlook, .ProcedureNameAllRecords = "MailCustomers_All",
                .TemplateFile = Path.Combine(host.Folder, "Mail.html"), .CurrentProjectPath = host.Folder,
                .ObjectType = DocumentProcessCreatorCore.AccessObjectType.Table, .ObjectName = "Customers",
                .Elements = AccessHelper.GetFields("Customers"), .AllElements = AccessHelper.GetFields("Customers")}
            ' Current is switched to Outlook between the two Execute calls, so each process is
            ' written while its own application is current.
            Assert.Empty(AccessTestHost.MessagesOf(Sub()
                                                       Assert.True(letter.Execute())
                                                       DestApp.Current = outlook
                                                       Assert.True(mail.Execute())
                                                   End Sub))
            Dim code = SavedModule(host, "DocumentCreationWord") & SavedModule(host, "DocumentCreationOutlook")
            Assert.Contains("strFile = GetrptInvoices()", code)
            ' Splitting on "Public Function " gives one piece per procedure, and Skip(1) drops the
            ' text before the first. Names are lower-cased because VBA ignores case, and the list
            ' must equal its Distinct form, so no name may be declared twice.
            For Each procedure In code.Split({"Public Function "}, StringSplitOptions.None).Skip(1)
                Dim declared = Regex.Matches(procedure, "\bDim (\w+) As\b", RegexOptions.IgnoreCase).Cast(Of Match)().Select(Function(m) m.Groups(1).Value.ToLower())
                Assert.Equal(declared.Distinct(), declared)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub WizardWalksItsPagesTakesTheDesignerResultAndFinishWritesTheProcess()
        Using host As New AccessTestHost()
            Using wizard As New DocumentCreationProcessWizard(New DestAppWord())
            ChooseCustomersTable(wizard, True)
            ' After the table is chosen, the template page shows, with Next disabled until the
            ' designer result is read.
            Assert.True(wizard.PanelTemplate.Visible, "template page")
            Assert.False(wizard.ButtonNext.Enabled)
            TakeDesignerResult(host, wizard, "Letter.dotx", "<document />", "FirstName", "LastName")

            ' With single-record checked, two Next clicks reach the single-record page, whose
            ' procedure name defaults to CreateCustomers_Current.
            wizard.CheckBoxSingle.Checked = True
            wizard.ButtonNext.PerformClick()
            wizard.ButtonNext.PerformClick()
            Assert.True(wizard.PanelSingleRecord.Visible, "single record page")
            Assert.Equal("CreateCustomers_Current", wizard.TextBoxProcedureNameSingleRecord.Text)
            ' Previous returns to the single-or-multiple page. The two Next clicks that follow
            ' pass the single-record page again and reach the save-as page.
            wizard.ButtonPrevious.PerformClick()
            Assert.True(wizard.PanelSingleOrMultiple.Visible, "previous page")
            wizard.ButtonNext.PerformClick()
            wizard.ButtonNext.PerformClick()
            Assert.True(wizard.PanelSaveAsChoice.Visible, "save as page")
            ' Saving is on and every other option is off, so Next leads straight to the
            ' overwriting page.
            wizard.CheckBoxSaveDocuments.Checked = True
            wizard.CheckBoxOverwriteExisting.Checked = False
            wizard.CheckBoxUseSaveAsDialog.Checked = False
            wizard.CheckBoxSpecifyType.Checked = False
            wizard.CheckBoxSpecifyFolder.Checked = False
            wizard.CheckBoxSpecifyFile.Checked = False
            wizard.ButtonNext.PerformClick()
            Assert.True(wizard.PanelSaveAsNoAutomaticOverwriting.Visible, "overwriting page")
            wizard.RadioButtonSuffixed.Checked = True
            wizard.TextBoxSuffix.Text = "_copy"
            ' A suffix without # gives one message and keeps the page. "_#" passes, and the last
            ' page turns the button into Finish.
            Assert.Contains("Having a # for the number Is required.", AccessTestHost.MessagesOf(Sub() wizard.ButtonNext.PerformClick()).Single())
            wizard.TextBoxSuffix.Text = "_#"
            wizard.ButtonNext.PerformClick()
            Assert.Equal("Finish", wizard.ButtonNext.Text)
            Assert.Empty(AccessTestHost.MessagesOf(Sub() wizard.ButtonNext.PerformClick()))

            ' The code must have a bookmark for FirstName, which the designer result returned, and
            ' none for Email, so only the returned fields are used.
            Dim code = SavedModule(host, "DocumentCreationWord")
            Assert.Contains("Public Function CreateCustomers_Current(", code)
            Assert.Contains("Bookmark:=""FirstName""", code)
            Assert.DoesNotContain("Bookmark:=""Email""", code)
            End Using
        End Using
    End Sub
    <Fact>
    Public Sub SimulatorDrivesTheWizardFromUnitTestXmlAndTheTestGeneratorWritesItsTest()
        ' Each "name=value" pair becomes a control element with name and value attributes. The
        ' file saved at UnitTestXMLFile is what drives the wizard once it is shown.
        Dim settings = New XElement("wizard",
            {"TabControlAccess=TabPageTable", "ListBoxObjects=Customers", "CheckBoxUseDatasheet=False", "ComboBoxBasedOn=AUTOMATIC",
             "CheckBoxSingle=True", "CheckBoxAll=False", "CheckBoxSelected=False", "TextBoxProcedureNameSingleRecord=AUTOMATIC", "TextBoxFriendlyNameSingleRecord=Customer letter",
             "CheckBoxSaveDocuments=True", "ListBoxSaveAsType=AUTOMATIC", "TextBoxCodeSpecifyFolder=AUTOMATIC",
             "TextBoxCodeSpecifyFilename=AUTOMATIC", "RadioButtonSuffixed=True"}.Select(Function(v) New XElement("control", New XAttribute("name", v.Split("="c)(0)), New XAttribute("value", v.Split("="c)(1)))))
        ' The app data folder is created first, because Save needs an existing directory.
        Directory.CreateDirectory(AppSettings.AppDataFolder())
        settings.Save(AppSettings.UnitTestXMLFile())
        Try
            Using host As New AccessTestHost()
                Directory.CreateDirectory(Path.Combine(host.Folder, "Templates"))
                ' A template named after the table is placed in the Templates folder under the
                ' host folder before the wizard is shown.
                File.WriteAllText(Path.Combine(host.Folder, "Templates", "Customers.dotx"), "<document />")
                Using wizard As New DocumentCreationProcessWizard(New DestAppWord())
                    ' Showing the wizard plays the whole script through to the last page. The
                    ' button reads Finish, the procedure name is TRSCustSNG followed by digits,
                    ' and the file name is built from CustomerID.
                    Dim shown = AccessTestHost.MessagesOf(Sub() wizard.Show())
                    Assert.Empty(shown)
                    Assert.Equal("Finish", wizard.ButtonNext.Text)
                    Assert.Matches("^TRSCustSNG\d+$", wizard.TextBoxProcedureNameSingleRecord.Text)
                    Assert.Equal("ReplaceIllegalCharacters(Nz(![CustomerID]), ""_"")", wizard.TextBoxCodeSpecifyFilename.Text)
                    ' Finish must write the procedure into DocumentCreationWord, and the test
                    ' generator must write a file under UnitTestFolder that contains its name.
                    Assert.Empty(AccessTestHost.MessagesOf(Sub() wizard.ButtonNext.PerformClick()))
                    Assert.Contains("Public Function " & wizard.TextBoxProcedureNameSingleRecord.Text & "(", SavedModule(host, "DocumentCreationWord"))
                    Assert.Contains(wizard.TextBoxProcedureNameSingleRecord.Text, String.Join("", Directory.GetFiles(AppSettings.UnitTestFolder()).Select(Function(f) File.ReadAllText(f))))
                End Using
            End Using
        Finally
            ' Finally removes the script and the generated tests whether or not the assertions
            ' passed.
            File.Delete(AppSettings.UnitTestXMLFile())
            Directory.Delete(AppSettings.UnitTestFolder(), True)
        End Try
    End Sub
    <Fact>
    Public Sub TestGeneratorDoublesTheExpressionsQuotesAndClosesTheColumnInitializers()
        DestApp.Current = New DestAppWord()
        Dim orders As New AccessControl() With {.Name = "sfrOrders", .ControlType = 112}
        orders.Columns.Add(New AccessControl() With {.Name = "Amount", .Caption = "Amount", .Bookmark = "2"})
        ' Folder and FileName hold VBA expressions containing quotes. Written as VB string
        ' literals, each quote is doubled, so "C:\Letters" becomes """C:\Letters""" inside the
        ' literal.
        Dim wizard As New DocumentCreationWizard() With {.DestinationApplication = DestApp.Current, .CurrentProjectPath = "C:\Db",
            .Folder = """C:\Letters"" & ""\"" & ![City]", .FileName = "ReplaceIllegalCharacters(Nz(![LastName]), ""_"")",
            .AllElements = New List(Of AccessControl) From {orders}}
        Try
            ' Constructing the generator is enough for it to write P_test.txt under
            ' UnitTestFolder.
            Dim generator As New TestGenerator(wizard, "Public Function P()", "P")
            ' Each written line is valid VB: the quotes of the expressions doubled, the column initializer closed.
            Dim lines = File.ReadAllLines(Path.Combine(AppSettings.UnitTestFolder(), "P_test.txt")).Select(Function(l) l.Trim())
            Assert.Contains(".Folder = """"""C:\Letters"""" & """"\"""" & ![City]"",", lines)
            Assert.Contains(".FileName = ""ReplaceIllegalCharacters(Nz(![LastName]), """"_"""")"",", lines)
            ' The subform's Amount column must be written as a Columns.Add call whose initializer
            ' is closed with "})".
            Assert.Contains("element.Columns.Add(New AccessControl With {.Name = ""Amount"", .Caption = ""Amount"", .Bookmark =""2""})", lines)
            ' Given as lines, the code is the expected code; an HTML process names its application.
            wizard.DestinationApplication = New DestAppHTML()
            ' The overload that takes the code as lines is checked here. The expected-code line
            ' appears with a "<s>" prefix, and the HTML application is named as New DestAppHTML.
            generator = New TestGenerator(wizard, New List(Of String) From {"Public Function Q()", "End Function"}, "Q")
            lines = File.ReadAllLines(Path.Combine(AppSettings.UnitTestFolder(), "Q_test.txt")).Select(Function(l) l.Trim())
            Assert.Contains(".DestinationApplication = New DestAppHTML,", lines)
            Assert.Contains("<s>Public Function Q()", lines)
        Finally
            Directory.Delete(AppSettings.UnitTestFolder(), True)
        End Try
    End Sub

    <Fact>
    Public Sub OutlookWizardTakesRecipientsSubjectAndAttachmentsIntoTheMailCode()
        Using host As New AccessTestHost()
            Dim contacts = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Outlook", "contacts.xml")
            Directory.CreateDirectory(Path.GetDirectoryName(contacts))
            ' The contacts file holds one address, enough to fill the wizard's contacts list.
            File.WriteAllText(contacts, "<contacts><contact email1=""zoe@example.com"" /></contacts>")
            Using wizard As New DocumentCreationProcessWizard(New DestAppOutlook())
            ChooseCustomersTable(wizard, False)
            Assert.True(wizard.PanelMailRecipients.Visible, "recipients page")
            Assert.False(wizard.ButtonNext.Enabled)
            ' [Email] is added to To twice. The entries are joined by "; ", and each field is
            ' wrapped as Nz(![Email]).
            wizard.ListBoxRecipientsSource.SelectedItem = "[Email]"
            wizard.ButtonTo.PerformClick()
            wizard.ButtonTo.PerformClick()
            Assert.Equal("Nz(![Email]) & ""; "" & Nz(![Email])", wizard.TextBoxTo.Text)
            Dim until = DateTime.Now.AddSeconds(10)
            ' The contacts list fills after the page opens, so the loop waits up to ten seconds.
            ' zoe is then added to CC, where it appears as a quoted literal.
            While wizard.ListBoxContacts.Items.Count = 0 AndAlso DateTime.Now < until
                Application.DoEvents()
            End While
            wizard.TabControlRecipientsSource.SelectedTab = wizard.TabPageContacts
            wizard.ListBoxContacts.SelectedItem = "zoe@example.com"
            wizard.ButtonCC.PerformClick()
            ' The contacts file is deleted once the list is filled, before the wizard leaves the
            ' page.
            File.Delete(contacts)
            wizard.ButtonNext.PerformClick()
            Assert.True(wizard.PanelMailSubject.Visible, "subject page")
            ' A field inserted over selected text takes the place of that text.
            wizard.TextBoxSubject.Text = "Your XX order"
            ' Select(5, 2) selects "XX" in "Your XX order". The insert replaces it and splits the
            ' text into quoted parts joined with &, giving "Your " & Nz(![FirstName]) & " order".
            wizard.TextBoxSubject.Select(5, 2)
            wizard.ListBoxSubjectData.SelectedItem = "[FirstName]"
            wizard.ButtonSubjectInsert.PerformClick()
            Assert.Equal("""Your "" & Nz(![FirstName]) & "" order""", wizard.TextBoxSubject.Text)
            wizard.ButtonNext.PerformClick()
            Assert.True(wizard.PanelTemplate.Visible, "template page")

            Dim template = TakeDesignerResult(host, wizard, "Mail.html", "<html><body>[FirstName]</body></html>", "FirstName")
            wizard.ButtonNext.PerformClick()
            Assert.True(wizard.PanelMailAttachments.Visible, "attachments page")
            ' The template path is added straight to the attachments list's Items, and must come
            ' out as a quoted .Attachments.Add line.
            wizard.ListBoxAttachments.Items.Add(template)
            wizard.ButtonNext.PerformClick()
            Assert.True(wizard.PanelAllRecords.Visible, "all records page")
            wizard.ButtonNext.PerformClick()
            Assert.Equal("Finish", wizard.ButtonNext.Text)
            Assert.Empty(AccessTestHost.MessagesOf(Sub() wizard.ButtonNext.PerformClick()))

            Dim code = SavedModule(host, "DocumentCreationOutlook")
            Assert.Contains(".To = Nz(![Email]) & ""; "" & Nz(![Email])", code)
            Assert.Contains(".CC = ""zoe@example.com""", code)
            Assert.Contains(".Subject = ""Your "" & Nz(![FirstName]) & "" order""", code)
            Assert.Contains(".Attachments.Add """ & template & """", code)
            End Using
        End Using
    End Sub
    <Fact>
    Public Sub TakenProcedureNameIsRefusedAndPreviewWritesTemp4TOPSWhichCloseRemoves()
        Using host As New AccessTestHost()
            ' Module1 already holds CreateCustomers_All, so the wizard's default all-records name
            ' is expected to become CreateCustomers_All_1.
            Dim existing = host.App.VBE.ActiveVBProject.VBComponents.Add(vbext_ComponentType.vbext_ct_StdModule)
            existing.Name = "Module1"
            existing.CodeModule.AddFromString("Public Sub CreateCustomers_All()" & vbCrLf & "End Sub")
            Dim wizard As New DocumentCreationProcessWizard(New DestAppWord())
            ChooseCustomersTable(wizard, False)
            TakeDesignerResult(host, wizard, "Letter.dotx", "<document />", "FirstName")
            Assert.True(wizard.ButtonPreview.Enabled)
            ' Preview must add the Temp4TOPS module to the project and call CreateCustomers_All_1
            ' through Run, with no message box.
            Assert.Empty(AccessTestHost.MessagesOf(Sub() wizard.ButtonPreview.PerformClick()))
            Dim components = host.App.VBE.ActiveVBProject.VBComponents
            Assert.Contains("Temp4TOPS", components.Cast(Of VBComponent)().Select(Function(c) c.Name))
            Assert.Contains(host.App.RunCalls, Function(c) CStr(c(0)) = "CreateCustomers_All_1")
            wizard.ButtonNext.PerformClick()
            Assert.True(wizard.PanelAllRecords.Visible, "all records page")
            Assert.Equal("CreateCustomers_All_1", wizard.TextBoxProcedureNameAllRecords.Text)
            ' "createcustomers_all" differs from the existing Sub only in case and is still
            ' refused, so the name check ignores case. An empty name disables Next.
            wizard.TextBoxProcedureNameAllRecords.Text = "createcustomers_all"
            Assert.Contains("The procedure name Is already in use!", AccessTestHost.MessagesOf(Sub() wizard.ButtonNext.PerformClick()).Single())
            wizard.TextBoxProcedureNameAllRecords.Text = ""
            Assert.False(wizard.ButtonNext.Enabled)

            ' Closing the wizard must remove Temp4TOPS from the project again.
            wizard.Close()
            Assert.DoesNotContain("Temp4TOPS", components.Cast(Of VBComponent)().Select(Function(c) c.Name))
        End Using
    End Sub
    <Fact>
    Public Sub SavePagesBuildTheFolderFileNameAndTypeIntoTheCode()
        Using host As New AccessTestHost()
            Using wizard As New DocumentCreationProcessWizard(New DestAppWord())
            ChooseCustomersTable(wizard, False)
            TakeDesignerResult(host, wizard, "Letter.dotx", "<document />", "FirstName")
            ' Two Next clicks take the all-records flow from the template page to the save-as
            ' page.
            wizard.ButtonNext.PerformClick()
            wizard.ButtonNext.PerformClick()
            Assert.True(wizard.PanelSaveAsChoice.Visible, "save as page")
            wizard.CheckBoxSaveDocuments.Checked = True
            wizard.CheckBoxUseSaveAsDialog.Checked = False
            ' With type, folder and file each turned on, Next visits their pages in turn, then the
            ' overwriting page, then the intermediate-file page.
            wizard.CheckBoxSpecifyType.Checked = True
            wizard.CheckBoxSpecifyFolder.Checked = True
            wizard.CheckBoxSpecifyFile.Checked = True
            wizard.CheckBoxOverwriteExisting.Checked = False
            wizard.ButtonNext.PerformClick()
            Assert.True(wizard.PanelSpecifyType.Visible, "type page")
            ' The first non-native type is chosen. The code must then use the ".pdf" extension and
            ' export with ExportAsFixedFormat.
            wizard.ListBoxSaveAsType.SelectedItem = wizard.ListBoxSaveAsType.Items.Cast(Of SaveAsType)().First(Function(t) t.NonNativeType)
            wizard.ButtonNext.PerformClick()
            Assert.True(wizard.PanelSpecifyFolder.Visible, "folder page")
            wizard.TextBoxCodeSpecifyFolder.Text = ""
            wizard.TextBoxCodeSpecifyFolder.Text = "D:\Letters"
            wizard.ListBoxDataToFolder.SelectedItem = "[City]"
            ' Appending a field to the folder adds & "\" & _ and a new line, then the field
            ' wrapped in ReplaceIllegalCharacters(Nz(...), "_").
            wizard.ButtonAppendDataToFolder.PerformClick()
            Assert.Equal("""D:\Letters"" & ""\"" & _" & Environment.NewLine & "ReplaceIllegalCharacters(Nz(![City]), ""_"")", wizard.TextBoxCodeSpecifyFolder.Text)
            wizard.ButtonNext.PerformClick()
            Assert.True(wizard.PanelSpecifyFilename.Visible, "file name page")
            wizard.ListBoxDataToFilename.SelectedItem = "[LastName]"
            wizard.ButtonAppendDataToFilename.PerformClick()
            wizard.ListBoxDataToFilename.SelectedItem = "[FirstName]"
            wizard.ButtonAppendDataToFilename.PerformClick()
            ' The two file-name fields are joined with & _ and a line break, without the "\" used
            ' between folder parts.
            wizard.ButtonNext.PerformClick()
            Assert.True(wizard.PanelSaveAsNoAutomaticOverwriting.Visible, "overwriting page")
            wizard.RadioButtonSuffixed.Checked = True
            wizard.TextBoxSuffix.Text = "_#"
            wizard.ButtonNext.PerformClick()
            Assert.True(wizard.PanelAdditionalCloseBehaviour.Visible, "intermediate page")
            ' Deleting the intermediate file is turned on. Next then reaches Finish, which must
            ' show no message box.
            wizard.CheckBoxDeleteIntermediate.Checked = True
            wizard.ButtonNext.PerformClick()
            Assert.Empty(AccessTestHost.MessagesOf(Sub() wizard.ButtonNext.PerformClick()))
            Dim code = SavedModule(host, "DocumentCreationWord")
            Assert.Contains("strFileName = ReplaceIllegalCharacters(Nz(![LastName]), ""_"") & _" & vbCrLf & "ReplaceIllegalCharacters(Nz(![FirstName]), ""_"")", code)
            ' In the saved code, CreateFolder strFolder follows the folder expression on the next
            ' line, indented by three tabs.
            Assert.Contains("strFolder = ""D:\Letters"" & ""\"" & _" & vbCrLf & "ReplaceIllegalCharacters(Nz(![City]), ""_"")" & vbCrLf & vbTab & vbTab & vbTab & "CreateFolder strFolder", code)
            Assert.Contains("Const cstrExtension As String = "".pdf""", code)
            ' Because overwriting is off and the suffix is "_#", the file name is passed through
            ' MakeFileNameWithSuffix before the export.
            Assert.Contains("strFullFileName = MakeFileNameWithSuffix(strFullFileName)", code)
            Assert.Contains("doc.ExportAsFixedFormat OutputFileName:=strFullFileName, ExportFormat:=wdExportFormatPDF", code)
            End Using
        End Using
    End Sub
End Class
