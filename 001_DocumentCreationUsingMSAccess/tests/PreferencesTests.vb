''' <summary>
''' The preferences dialog: its checks, the HTML templates it copies into a new template folder,
''' preferences.xml and the ribbon controls it hides.
''' </summary>
Public Class PreferencesTests

    <Fact>
    Public Sub OkChecksSuffixAndFolderCopiesTemplatesSavesAndHidesAButton()
        Using host As New AccessTestHost()
            ' The preferences file is deleted here and again at the end, so the test starts from
            ' defaults and leaves no saved preferences behind.
            File.Delete(New Preferences().PreferenceFullFilename)
            Dim ribbon = CType(Connect.RibbonManager.Ribbon, AccessTestHost.Ribbon)
            Dim folder = Path.Combine(host.Folder, "Templates")
            Directory.CreateDirectory(folder)
            ' Under default preferences the Manage button starts visible.
            Assert.True(host.Visible("Manage"))
            Using dialog As New DialogPreferences()
                dialog.Show()
                dialog.txtSuffix.Text = "_no number"
                ' Each invalid input, a suffix without # and then a folder that does not exist,
                ' must give exactly one message.
                Assert.Contains("Having a # for the number is required.", AccessTestHost.MessagesOf(Sub() dialog.btnOK.PerformClick()).Single())
                dialog.txtSuffix.Text = "_#"
                dialog.txtDefaultTemplateFolder.Text = Path.Combine(host.Folder, "missing")
                Assert.Contains("Select an existing directory!", AccessTestHost.MessagesOf(Sub() dialog.btnOK.PerformClick()).Single())
                dialog.txtDefaultTemplateFolder.Text = folder
                ' The tree holds group nodes with item nodes beneath them. The "Manage Processes"
                ' item is searched across every group and unchecked.
                dialog.TreeView1.Nodes.Cast(Of TreeNode)().SelectMany(Function(g) g.Nodes.Cast(Of TreeNode)()).Single(Function(n) n.Text = "Manage Processes").Checked = False
                ' The invalidation count is taken before OK, so the assertion after the click
                ' proves OK refreshed the ribbon.
                Dim invalidated = ribbon.Invalidated
                Assert.Empty(AccessTestHost.MessagesOf(Sub() dialog.btnOK.PerformClick()))
                Assert.True(ribbon.Invalidated > invalidated)
            End Using
            ' After OK, the folder holds both HTML templates. A new Preferences reads back the
            ' suffix "_#", and the unchecked item hides Manage.
            Assert.True(File.Exists(Path.Combine(folder, "WebPage.html")))
            Assert.True(File.Exists(Path.Combine(folder, "EmailBody.html")))
            Assert.Equal("_#", New Preferences().Suffix)
            Assert.False(host.Visible("Manage"))
            Assert.True(host.Visible("Preferences"))
            ' An id the preferences do not list reads as hidden.
            Assert.False(host.Visible("Unknown"))
            File.Delete(New Preferences().PreferenceFullFilename)
        End Using
    End Sub
End Class
