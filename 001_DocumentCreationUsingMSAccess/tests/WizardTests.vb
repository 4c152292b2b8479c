Imports Microsoft.Vbe.Interop

''' <summary>
''' The document-creation process: DocumentCreationWizard.Execute writes the VBA procedure and its
''' attributes line into the database, as Finish hands it on.
''' </summary>
Public Class WizardTests

    Private Shared Function SavedModule(host As AccessTestHost, name As String) As String
        Return File.ReadAllText(Path.ChangeExtension(host.Database, ".modules") & "/" & name & ".bas")
    End Function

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
            If objectType = 0 Then
                Dim formControls As New List(Of AccessControl)
                AccessHelper.GetAccessFormSuitableControls(AccessHelper.GetAccessForm(objectName), elements, formControls)
            Else
                elements = AccessHelper.GetFields(objectName)
            End If
            If TypeOf app Is DestAppOutlook Then CType(app, DestAppOutlook).Items.Add(New OutlookMail() With {.To = "ControlValue(Control:=![Email])", .Subject = """Your order""", .Attachments = New List(Of String)})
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
            Dim messages = AccessTestHost.MessagesOf(Sub() Assert.True(wizard.Execute()))
            Assert.Empty(messages)
            Dim code = SavedModule(host, "DocumentCreation" & appName)
            Assert.Contains("Public Function CreateLetter_Current(", code)
            Assert.Contains("Public Function CreateLetter_All(", code)
            If TypeOf app Is DestAppOutlook Then Assert.Contains(".To = ControlValue(Control:=![Email])", code)
            Dim attributes = host.App.VBE.ActiveVBProject.VBComponents.Item("DocumentCreationAttributes").CodeModule.ToString()
            Assert.Contains("ite(1) = ""CreateLetter_All"": ite(2) = ""Letter (all records)"": ite(3) = ac" & CType(objectType, DocumentProcessCreatorCore.AccessObjectType).ToString() & ": ite(4) = """ & objectName & """", attributes)
        End Using
    End Sub
End Class
