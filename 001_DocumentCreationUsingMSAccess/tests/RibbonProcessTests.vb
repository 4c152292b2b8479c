Imports Microsoft.Vbe.Interop

''' <summary>
''' Create documents, Manage processes and Open documents, with Run answered as the database's VBA
''' modules would answer it.
''' </summary>
Public Class RibbonProcessTests

    ''' <summary>
    ''' A licensed host whose database has the add-in's modules and one Word process of
    ''' frmCustomers; Run answers for the VBA procedures.
    ''' </summary>
    Private Shared Function HostWithProcess(Optional processes As Integer = 1) As AccessTestHost
        Dim host As New AccessTestHost()
        ' A key dated 100 days ahead makes the host licensed.
        LicenseManager.Activate(License.EncodeDate(Today.AddDays(100)))
        ' ModuleInsertionManager.Execute must succeed, putting the add-in's modules into the
        ' project before the process module is added.
        Assert.True(New ModuleInsertionManager().Execute())
        Dim processModule = host.App.VBE.ActiveVBProject.VBComponents.Add(vbext_ComponentType.vbext_ct_StdModule)
        processModule.Name = "DocumentCreationWord"
        ' The module gets a function named after the process, so opening the process's code can
        ' find it.
        processModule.CodeModule.AddFromString("Public Function CreateCustomers_Current()" & vbCrLf & "End Function")
        ' Array.CreateInstance with lower bound 1 gives a VBA-style array indexed 1 to 12. It
        ' holds the procedure name at 1, the friendly name at 2, the value 2 at 3, the form at 4
        ' and the application at 6; the other slots stay Nothing.
        Dim item = Array.CreateInstance(GetType(Object), {12}, {1})
        item.SetValue("CreateCustomers_Current", 1)
        item.SetValue("Letter", 2)
        item.SetValue(2, 3)
        item.SetValue("frmCustomers", 4)
        item.SetValue("Word", 6)
        ' The same item is repeated processes times, so processes:=0 yields an empty collection.
        Dim collection As New ProcessCollection(Enumerable.Repeat(item, processes).ToList())
        ' RunAnswers maps a VBA procedure name to a function of the call's arguments. Each Run the
        ' add-in makes for these names is answered from here instead of by VBA.
        With host.App.RunAnswers
            .Item("ProcedureAttributes") = Function(args) collection
            .Item("DocumentCreationMacros") = Function(args) Enumerable.Repeat("CreateCustomers_Current", processes).ToArray()
            .Item("ProcedureNameToFriendlyName") = Function(args) "Letter"
            .Item("FriendlyNameToProcedureName") = Function(args) "CreateCustomers_Current"
            .Item("GetDocumentsTableName") = Function(args) "Orders"
        End With
        Return host
    End Function

    <Fact>
    Public Sub CreateDocumentsChecksProcessesSelectionAndFormState()
        Using host = HostWithProcess(processes:=0)
            ' The checks come in sequence: no processes at all, then nothing selected, then a
            ' selected form that is not open, then one open in design view. Each gives its own
            ' single message.
            Assert.Contains("No Document Creation processes have been defined", AccessTestHost.MessagesOf(Sub() host.Click("CreateDocuments")).Single())
        End Using
        Using host = HostWithProcess()
            Assert.Contains("There is no valid selected object.", AccessTestHost.MessagesOf(Sub() host.Click("CreateDocuments")).Single())
            host.App.CurrentObjectName = "frmCustomers"
            host.App.CurrentObjectType = Microsoft.Office.Interop.Access.AcObjectType.acForm
            Assert.Contains("Procedures can only be run if the selected frmCustomers is open", AccessTestHost.MessagesOf(Sub() host.Click("CreateDocuments")).Single())
            host.App.DoCmd.OpenForm("frmCustomers", Microsoft.Office.Interop.Access.AcFormView.acDesign)
            Assert.Contains("is open and not in design mode", AccessTestHost.MessagesOf(Sub() host.Click("CreateDocuments")).Single())
        End Using
    End Sub

    <Fact>
    Public Sub CreateDocumentsRunsTheChosenProcessAndRequeriesTheDocumentsDatasheet()
        Using host = HostWithProcess()
            ' Orders is opened as a datasheet, so Screen.ActiveDatasheet is the one whose
            ' RequeryCount is watched.
            host.App.DoCmd.OpenTable("Orders")
            host.App.DoCmd.OpenForm("frmCustomers")
            Dim listed As String() = Nothing
            ' runChosen clicks CreateDocuments and answers the selection dialog by taking the
            ' first listed process and pressing OK. listed keeps the names the dialog offered.
            Dim runChosen = Function() AccessTestHost.MessagesOf(Sub() host.Click("CreateDocuments"), dialog:=Sub(shown)
                                                                                                                  Dim selection = CType(shown, DialogSelectProcedure)
                                                                                                                  listed = selection.ListBoxProcedures.Items.Cast(Of String)().ToArray()
                                                                                                                  selection.ListBoxProcedures.SelectedIndex = 0
                                                                                                                  selection.cmdOK.PerformClick()
                                                                                                              End Sub)
            ' A process that records no documents: the imported modules still answer for the table.
            host.App.RunAnswers.Remove("GetDocumentsTableName")
            Assert.Empty(runChosen())
            Assert.Equal({"Letter"}, listed)
            ' RunCalls records each Run. A call carrying only the procedure name must be among
            ' them.
            Assert.Contains(host.App.RunCalls, Function(c) c.Length = 1 AndAlso CStr(c(0)) = "CreateCustomers_Current")
            ' Without the test's answer for GetDocumentsTableName there is no requery. Once
            ' "Orders" is answered, the active datasheet is requeried exactly once.
            Assert.Equal(0, host.App.Screen.ActiveDatasheet.RequeryCount)
            host.App.RunAnswers("GetDocumentsTableName") = Function(args) "Orders"
            Assert.Empty(runChosen())
            Assert.Equal(1, host.App.Screen.ActiveDatasheet.RequeryCount)
        End Using
    End Sub

    <Fact>
    Public Sub ManageListsTheProcessesAndOpensTheChosenOnesCode()
        Using host = HostWithProcess()
            host.App.CurrentObjectName = "frmCustomers"
            host.App.CurrentObjectType = Microsoft.Office.Interop.Access.AcObjectType.acForm
            Dim messages = AccessTestHost.MessagesOf(Sub() host.Click("Manage"), dialog:=Sub(shown)
                                                                                             Dim manage = CType(shown, DialogManageProcedures)
                                                                                             manage.ListBoxProcedures.SelectedIndex = 0
                                                                                             manage.ButtonOpen.PerformClick()
                                                                                         End Sub)
            Assert.Empty(messages)
            Assert.True(host.App.VBE.MainWindow.Visible)
            Dim pane = host.App.VBE.ActiveCodePane
            Assert.Equal("DocumentCreationWord", pane.CodeModule.Name)
            Assert.Equal(1, pane.StartLine)
        End Using
        Using host = HostWithProcess()
            ' An empty DocumentCreationMacros answer while the table Customers is selected must
            ' give a message that names both the object type and the object name.
            host.App.RunAnswers("DocumentCreationMacros") = Function(args) New String() {}
            host.App.CurrentObjectName = "Customers"
            host.App.CurrentObjectType = Microsoft.Office.Interop.Access.AcObjectType.acTable
            Assert.Contains("No Document Creation processes have been defined for Table Customers", AccessTestHost.MessagesOf(Sub() host.Click("Manage")).Single())
        End Using
    End Sub

    <Fact>
    Public Sub OpenDocumentsOpensTheDocumentsTableWhenItHasRows()
        Using host = HostWithProcess()
            ' While the documents table is Orders, the click opens it.
            ' tblDocumentCreationDocuments is expected to have no rows, so the message shows
            ' instead.
            Assert.Empty(AccessTestHost.MessagesOf(Sub() host.Click("OpenDocuments")))
            Assert.True(host.App.CurrentData.AllTables("Orders").IsLoaded)
            host.App.RunAnswers("GetDocumentsTableName") = Function(args) "tblDocumentCreationDocuments"
            Assert.Contains("So far, no document records have been added.", AccessTestHost.MessagesOf(Sub() host.Click("OpenDocuments")).Single())
        End Using
    End Sub
End Class

''' <summary>
''' Answers like the VBA Collection ProcedureAttributes returns: Count and Item are methods.
''' </summary>
Public Class ProcessCollection
    ''' <summary>
    ''' The items are the 1-based arrays built in HostWithProcess.
    ''' </summary>
    Private ReadOnly _items As List(Of Array)
    Friend Sub New(items As List(Of Array))
        _items = items
    End Sub
    Public Function Count() As Integer
        Return _items.Count
    End Function
    ''' <summary>
    ''' Item is 1-based like the VBA Collection: Item(1) returns _items(0), and Item(0) throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Function Item(index As Integer) As Object
        Return _items(index - 1)
    End Function
End Class
