Imports Microsoft.Vbe.Interop

''' <summary>
''' Load, ribbon, trust and help jobs of the add-in, run through Connect as Access runs them.
''' </summary>
Public Class ConnectTests

    <Fact>
    Public Sub LoadInitialisesLicenceUnpacksDemoAndFollowsProjects()
        ' The demo folder under My Documents is removed first, so the existence checks below can
        ' pass only if loading the add-in unpacked the demo again.
        Dim demo = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "CALVETRO Document Creation Demo")
        If Directory.Exists(demo) Then Directory.Delete(demo, True)
        ' The add-in deletes the zip from its folder once unpacked, so a fresh copy goes there,
        ' without the folder entries a zip need not have.
        Dim addInFolder = AppSettings.AppPath()
        Dim zip = Path.Combine(addInFolder, "4topsdocumentcreationdemo.zip")
        File.Copy(Path.Combine(addInFolder, "demo", "4topsdocumentcreationdemo.zip"), zip, True)
        Using archive = Compression.ZipFile.Open(zip, Compression.ZipArchiveMode.Update)
            ' ToList copies the matching entries first, because deleting entries while walking the
            ' Entries collection itself would change the collection during the loop.
            archive.Entries.Where(Function(e) e.Name = "").ToList().ForEach(Sub(e) e.Delete())
        End Using
        ' Creating the host starts the add-in as Access would. StartMessages collects any message
        ' box shown during that start. The test expects none, plus a loaded licence and both demo
        ' files in place.
        Using host As New AccessTestHost()
            Assert.Empty(host.StartMessages)
            Assert.NotNull(LicenseManager.License)
            Assert.True(File.Exists(Path.Combine(demo, "DocumentCreationDemo.xml")))
            Assert.True(File.Exists(Path.Combine(demo, "Templates", "readme.txt")))
            ' Opening the database reached the add-in through the VBA project events.
            Assert.True(Connect.RibbonManager.ProjectIsTrusted)
            ' The ribbon handed to the add-in is cast to the host's Ribbon class so the test can
            ' read its recorded ActiveTab and Invalidated count.
            Dim ribbon = CType(Connect.RibbonManager.Ribbon, AccessTestHost.Ribbon)
            ' Closing the database is expected to switch the ribbon to TabCreate and to invalidate
            ' it at least once.
            host.App.CloseCurrentDatabase()
            Assert.Equal("TabCreate", ribbon.ActiveTab)
            Assert.True(ribbon.Invalidated > 0)
        End Using
        ' Once the Using block has disposed the host, AccessHelper.Application must be Nothing, so
        ' no reference to the closed Access application remains.
        Assert.Null(AccessHelper.Application)
    End Sub

    <Fact>
    Public Sub RibbonGroupsFollowProjectRuntimeAndPreferences()
        ' With no database open, grpUse must be hidden. Opening one must make both grpDefine and
        ' grpUse visible.
        Using host As New AccessTestHost(openDatabase:=False)
            Assert.False(host.Visible("grpUse"))
            host.App.OpenCurrentDatabase(host.Database)
            Assert.True(host.Visible("grpDefine"))
            Assert.True(host.Visible("grpUse"))
            ' GetImage is asked for the WordWizard control's image and must return one.
            Assert.NotNull(host.AddIn.GetImage(New AccessTestHost.Control("WordWizard")))
            ' IsRunTimeAccess is shared state on RibbonManager. Finally sets it back, so later
            ' tests see full Access even when an assertion here fails.
            Connect.RibbonManager.IsRunTimeAccess = True
            Try
                Assert.False(host.Visible("grpDefine"))
                Assert.True(host.Visible("grpUse"))
            Finally
                Connect.RibbonManager.IsRunTimeAccess = False
            End Try
            host.App.CloseCurrentDatabase()
            ' Reading a group's visibility after the database is closed must hide grpUse without
            ' showing any message box.
            Assert.Empty(AccessTestHost.MessagesOf(Sub() Assert.False(host.Visible("grpUse"))))
        End Using
    End Sub

    <Fact>
    Public Sub UntrustedProjectGetsTheMacroMessageAndNothingRuns()
        Using host As New AccessTestHost(trusted:=False)
            ' The project is opened untrusted, so the VisualBasic button must show the "Enable all
            ' macros" message and leave the editor window hidden.
            Dim messages = AccessTestHost.MessagesOf(Sub() host.Click("VisualBasic"))
            Assert.Contains(messages, Function(m) m.Contains("Enable all macros"))
            Assert.False(host.App.VBE.MainWindow.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub VisualBasicShowsTheEditorAndTheFirstDocumentCreationModule()
        Using host As New AccessTestHost()
            Dim project = host.App.VBE.ActiveVBProject
            ' A module named Other is added before the wanted one, so the button has to pick the
            ' DocumentCreation module by its name rather than take the first module.
            project.VBComponents.Add(vbext_ComponentType.vbext_ct_StdModule).Name = "Other"
            Dim wanted = project.VBComponents.Add(vbext_ComponentType.vbext_ct_StdModule)
            wanted.Name = "DocumentCreationWord"
            host.Click("VisualBasic")
            Assert.True(host.App.VBE.MainWindow.Visible)
            ' Assert.Same checks that the editor's active pane is the wanted module's own code
            ' pane, not merely a pane showing similar text.
            Assert.Same(wanted.CodeModule.CodePane, host.App.VBE.ActiveCodePane)
        End Using
    End Sub

    <Fact>
    Public Sub UnlicensedWizardShowsTheBuyPromptAndGoesNoFurther()
        Using host As New AccessTestHost()
            LicenseManager.Activate("0000000000")
            ' DialogResult.No answers the prompt. Exactly one message, the buy question, must
            ' appear, and no DocumentCreationProcessWizard may be among the open forms.
            Dim messages = AccessTestHost.MessagesOf(Sub() host.Click("HTMLWizard"), DialogResult.No)
            Assert.Single(messages)
            Assert.Contains("Do you want to buy a new license?", messages(0))
            Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(f) TypeOf f Is DocumentCreationProcessWizard)
        End Using
    End Sub
End Class
