Imports System.IO.MemoryMappedFiles
Imports System.Runtime.InteropServices
Imports Extensibility
Imports Microsoft.Office.Core

''' <summary>
''' The DestApp side of the template-designer hand-off, against the Office stand-ins.
''' </summary>
Public Class DestAppTests

    ''' <summary>
    ''' The theory runs once with Word and .dotx and once with Excel and .xltx.
    ''' </summary>
    <Theory>
    <InlineData("Word", "dotx")>
    <InlineData("Excel", "xltx")>
    Public Sub CreateThenOpenTemplateSavesItAndHandsTheDesignerItsParameters(appName As String, extension As String)
        Using host As New AccessTestHost()
            Dim template = Path.Combine(host.Folder, "Letter." & extension)
            Dim resultFile = Path.Combine(host.Folder, "result.tmp")
            ' The wizard makes its DestApp the current one; bookmark names follow its rules.
            DestApp.Current = DestApp.GetAppByName(appName)
            ' The catalogue of the Customers fields is built once and used for both the create
            ' call and the open call. Its ToString is the text the designer must receive.
            Dim xml = XML2DestApp.CreateXDocument("Customers", "Table", AccessHelper.GetFields("Customers"))
            ' Calls is shared by every designer class and by every test, so it is cleared before
            ' each part of this test reads it.
            DesignerDouble.Calls.Clear()
            Dim created As Boolean
            ' MessagesOf wraps the call, so any message box makes the empty check fail.
            ' visible:=False keeps the application window hidden.
            Assert.Empty(AccessTestHost.MessagesOf(Sub() created = DestApp.Current.CreateTemplate(Nothing, template, resultFile, "", xml, visible:=False)))
            Assert.True(created)
            Assert.True(File.Exists(template))
            ' This is the exact order expected: the designer add-in connects, then receives
            ' TempFile, NewTemplate=1, the XML and HasLicenseKey=0, and last the task pane is
            ' shown.
            Assert.Equal({appName & "TemplateDesigner.Connect connected", "TempFile=" & resultFile, "NewTemplate=1", "XML=" & xml.ToString(), "HasLicenseKey=0", "ShowTaskPane"}, DesignerDouble.Calls)

            DesignerDouble.Calls.Clear()
            Dim opened As Boolean
            ' A fresh instance from GetAppByName opens the saved template. Only creation passes
            ' NewTemplate=1, while the task pane is shown in both cases.
            Assert.Empty(AccessTestHost.MessagesOf(Sub() opened = DestApp.GetAppByName(appName).OpenTemplate(template, resultFile, xml, visible:=False)))
            Assert.True(opened)
            Assert.DoesNotContain("NewTemplate=1", DesignerDouble.Calls)
            Assert.Contains("ShowTaskPane", DesignerDouble.Calls)
        End Using
    End Sub

    <Fact>
    Public Sub MissingDesignerIsReportedWithItsMessage()
        Using host As New AccessTestHost()
            Dim created As Boolean = True
            ' This file declares designer classes only for the Word and Excel ProgIds. The
            ' PowerPoint call must therefore return False and show a single message naming the
            ' missing designer.
            Dim messages = AccessTestHost.MessagesOf(Sub() created = New DestAppPowerPoint().CreateTemplate(Nothing, Path.Combine(host.Folder, "Slides.potx"), Path.Combine(host.Folder, "r.tmp"), "", New XDocument(New XElement("Table")), visible:=False))
            Assert.False(created)
            Assert.Contains("PowerPoint Template Designer is not installed!", messages.Single())
        End Using
    End Sub

    <Fact>
    Public Sub FiltersKeepTheirOneBasedIndex()
        Using host As New AccessTestHost()
            ' The filter list of a Word application must start at Index 1 with Word Document. The
            ' last filter's Index must equal the number of filters.
            Dim filters = DestApp.GetFilters(CreateObject("Word.Application"))
            Assert.Equal(1, filters(0).Index)
            Assert.Equal("Word Document", filters(0).Description)
            Assert.Equal(filters.Count, filters.Last().Index)
        End Using
    End Sub

    <Fact>
    Public Sub FormCatalogueMarksOnlyTheMultiSelectListBoxAsAListAndTakesColumnCaptions()
        Using host As New AccessTestHost()
            ' frmCustomers has the multi-select list box Interests before the datasheet subform sfrOrders.
            DestApp.Current = DestApp.GetAppByName("Excel")
            ' A toggle button column of the datasheet subform carries its own caption.
            host.App.CloseCurrentDatabase()
            ' The database file is edited as XML, so it is closed before the edit. Reopening it
            ' after Save makes the added column part of the loaded subform.
            Dim database = XDocument.Load(host.Database)
            ' Worked example: the added control is named Paid, captioned "Paid?" and has
            ' columnOrder 3. The Columns value of sfrOrders must end with
            ' ";Paid,Paid?,sfrOrders_Paid", which is name, caption, then the subform name and the
            ' control name joined by an underscore.
            database.Root.Elements("form").Single(Function(f) CStr(f.Attribute("name")) = "frmOrdersSub").Add(XElement.Parse("<control name=""Paid"" type=""122"" caption=""Paid?"" columnOrder=""3"" columnWidth=""600"" />"))
            database.Save(host.Database)
            host.App.OpenCurrentDatabase(host.Database)
            Dim elements As New List(Of AccessControl), formControls As New List(Of AccessControl)
            Dim shown = AccessTestHost.MessagesOf(Sub() AccessHelper.GetAccessFormSuitableControls(AccessHelper.GetAccessForm("frmCustomers"), elements, formControls))
            Dim catalogue = XML2DestApp.CreateXDocument("frmCustomers", "Form", elements)
            Assert.Empty(shown)
            ' Of all the catalogue's controls, only Interests may carry a MultiSelect attribute.
            ' Control names are read from the n attribute.
            Assert.Equal({"Interests"}, catalogue.Root.Elements("Control").Where(Function(c) c.Attribute("MultiSelect") IsNot Nothing).Select(Function(c) CStr(c.Attribute("n"))))
            Assert.EndsWith(";Paid,Paid?,sfrOrders_Paid", catalogue.Root.Elements("Control").Single(Function(c) CStr(c.Attribute("n")) = "sfrOrders").Element("Columns").Value)
        End Using
    End Sub

    <Fact>
    Public Sub OutlookIsSupportedAndFillsTheContactsFromItsContacts()
        Using host As New AccessTestHost()
            Dim contacts = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Outlook", "contacts.xml")
            Directory.CreateDirectory(Path.GetDirectoryName(contacts))
            ' The file lists zoe, anna and then bob. The second contact carries a folder
            ' attribute, and the first contact has two addresses.
            File.WriteAllText(contacts, "<contacts><contact email1=""zoe@example.com"" email2=""anna@example.com"" /><contact folder=""30"" email1=""bob@example.com"" /></contacts>")
            Try
                Assert.Empty(AccessTestHost.MessagesOf(Sub() Assert.True(DestAppOutlook.IsOutlookSupported())))
                Dim outlook As New DestAppOutlook()
                ' Emails may still be empty right after construction. The loop pumps Windows
                ' messages for up to ten seconds until it has entries.
                Dim until = DateTime.Now.AddSeconds(10)
                While outlook.Emails.Count = 0 AndAlso DateTime.Now < until
                    Application.DoEvents()
                End While
                ' All three addresses are expected, email2 included, in alphabetical order rather
                ' than file order.
                Assert.Equal({"anna@example.com", "bob@example.com", "zoe@example.com"}, outlook.Emails)
            Finally
                File.Delete(contacts)
            End Try
        End Using
    End Sub
    <Fact>
    Public Sub HiddenHtmlDesignerGetsEightFieldsEachPathQuotedOnceAndTheCatalogueInAMemoryMap()
        Using host As New AccessTestHost()
            Dim html As New DestAppHTML() With {.Preferences = New Preferences()}
            ' The space in "my page.html" means the path must arrive inside a single argument. The
            ' fields compare equal to the bare paths, so no quotes are left around them.
            Dim basedOn = Path.Combine(host.Folder, "my page.html")
            File.WriteAllText(basedOn, "<html></html>")
            Dim newTemplate = Path.Combine(host.Folder, "New page.html")
            Dim resultFile = Path.Combine(host.Folder, "result.tmp")
            Dim xml As New XDocument(New XElement("Table", New XAttribute("n", "Customers")))
            ' DesignerArguments puts a recording script in place of HTMLEditor, runs
            ' CreateTemplate, and returns the ";" fields of the one argument the script received.
            Dim fields = DesignerArguments(host, html, Function() html.CreateTemplate(Nothing, newTemplate, resultFile, basedOn, xml, visible:=False))
            ' Eight fields are expected: an empty first field, the new template, the result file
            ' and the based-on page, then the memory-map name and its length, then "1" and "0".
            Assert.Equal({"", newTemplate, resultFile, basedOn}, fields.Take(4))
            Assert.Equal({"1", "0"}, fields.Skip(6))
            ' Field 4 names the memory-mapped file and field 5 gives the byte count of the view.
            ' That view, read as UTF-8 and trimmed, must hold exactly the catalogue XML.
            Using map = MemoryMappedFile.OpenExisting(fields(4)), reader As New StreamReader(map.CreateViewStream(0, CLng(fields(5))), System.Text.Encoding.UTF8)
                Assert.Equal(xml.ToString(), reader.ReadToEnd().Trim())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub OutlookDesignerStartsANewMailFromEmailBodyInTheTemplateFolder()
        Using host As New AccessTestHost()
            Dim prefs As New Preferences()
            ' The template folder is set to the host folder, because that is where EmailBody.html
            ' is expected to be found.
            prefs.TemplateFolder = host.Folder
            Dim outlook As New DestAppOutlook() With {.Preferences = prefs}
            Dim newTemplate = Path.Combine(host.Folder, "Mail.html")
            ' The Outlook process starts its designer through outlook.DestAppHTML, so that is the
            ' object whose HTMLEditor the script replaces.
            Dim fields = DesignerArguments(host, outlook.DestAppHTML, Function() outlook.CreateTemplate(Nothing, newTemplate, Path.Combine(host.Folder, "r.tmp"), "", New XDocument(New XElement("Form"))))
            ' No based-on file is given, so field 3 must be EmailBody.html in the template folder.
            ' The last two fields must be "" and "1", where the hidden HTML case gives "1" and
            ' "0".
            Assert.Equal(Path.Combine(host.Folder, "EmailBody.html"), fields(3))
            Assert.Equal({"", "1"}, fields.Skip(6))
        End Using
    End Sub

    ''' <summary>
    ''' Starts the designer through the action, with a script in place of the designer program that
    ''' writes each argument it gets on a line; returns the ";" fields of its single argument.
    ''' </summary>
    Private Shared Function DesignerArguments(host As AccessTestHost, html As DestAppHTML, start As Func(Of Boolean)) As String()
        Dim argumentsFile = Path.Combine(host.Folder, "arguments.txt")
        html.HTMLEditor = Path.Combine(host.Folder, "designer.sh")
        ' The script writes each argument it gets ("$@") on its own line into arguments.txt. The
        ' Single call at the end therefore fails unless the designer was given exactly one
        ' argument.
        File.WriteAllText(html.HTMLEditor, "#!/bin/sh" & vbLf & "printf '%s\n' ""$@"" > """ & argumentsFile & """" & vbLf)
        ' chmod +x makes the script executable. WaitForExit ensures the permission is in place
        ' before the designer is started.
        Process.Start("chmod", "+x """ & html.HTMLEditor & """").WaitForExit()
        Dim started As Boolean
        ' start must return True and show no message box.
        Assert.Empty(AccessTestHost.MessagesOf(Sub() started = start()))
        Assert.True(started)
        ' The script runs as a separate process, so the file is polled every 50 ms for up to ten
        ' seconds. The extra 100 ms lets printf finish writing after the file first appears.
        Dim until = DateTime.Now.AddSeconds(10)
        While Not File.Exists(argumentsFile) AndAlso DateTime.Now < until
            Threading.Thread.Sleep(50)
        End While
        Threading.Thread.Sleep(100)
        Return File.ReadAllLines(argumentsFile).Single().Split(";"c)
    End Function
End Class

''' <summary>
''' Plays a template designer add-in for the Word and Excel stand-ins and records what 001 hands it.
''' </summary>
Public MustInherit Class DesignerDouble
    Implements IDTExtensibility2

    ''' <summary>
    ''' Calls is Shared, so the Word and Excel classes record into one list that lasts across tests.
    ''' Readers clear it before the calls they check.
    ''' </summary>
    Friend Shared ReadOnly Calls As New List(Of String)

    Public Sub OnConnection(Application As Object, ConnectMode As ext_ConnectMode, AddInInst As Object, ByRef custom As Array) Implements IDTExtensibility2.OnConnection
        ' Setting the COMAddIn's Object to Me gives the caller AddParameter, FillOutput and
        ' ShowTaskPane through the add-in. The recorded ProgId comes from the subclass's ProgId
        ' attribute.
        CType(AddInInst, COMAddIn).Object = Me
        Calls.Add(CType(AddInInst, AddIn).ProgId & " connected")
    End Sub

    Private _tempFile As String
    Private _output As String() = {}

    Public Sub AddParameter(name As String, value As String)
        Calls.Add(name & "=" & value)
        ' Only TempFile is kept, because it is the path that OnDisconnection writes the output to.
        If name = "TempFile" Then _tempFile = value
    End Sub

    ''' <summary>As the designers do: the document's path, then its fields (none here).</summary>
    Public Sub FillOutput(document As Object)
        _output = {CStr(document.FullName)}
    End Sub

    Public Sub ShowTaskPane()
        Calls.Add("ShowTaskPane")
    End Sub

    Public Sub OnDisconnection(RemoveMode As ext_DisconnectMode, ByRef custom As Array) Implements IDTExtensibility2.OnDisconnection
        ' Nothing is written unless a TempFile parameter arrived. If FillOutput was never called,
        ' _output is still the empty array and the file is written with no lines.
        If _tempFile IsNot Nothing Then File.WriteAllLines(_tempFile, _output)
    End Sub
    Public Sub OnAddInsUpdate(ByRef custom As Array) Implements IDTExtensibility2.OnAddInsUpdate
    End Sub
    Public Sub OnStartupComplete(ByRef custom As Array) Implements IDTExtensibility2.OnStartupComplete
    End Sub
    Public Sub OnBeginShutdown(ByRef custom As Array) Implements IDTExtensibility2.OnBeginShutdown
    End Sub
End Class

''' <summary>
''' The ProgId gives this class the name that the recorded "connected" line shows, for example
''' "WordTemplateDesigner.Connect connected".
''' </summary>
<ProgId("WordTemplateDesigner.Connect")>
Public Class WordDesignerDouble
    Inherits DesignerDouble
End Class

<ProgId("ExcelTemplateDesigner.Connect")>
Public Class ExcelDesignerDouble
    Inherits DesignerDouble
End Class
