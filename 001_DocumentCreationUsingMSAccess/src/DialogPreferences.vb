' A preferences dialog loads stored settings into its controls, lets the user edit them, and
' writes them back. On load, LoadOptions fills the text boxes and check boxes from a Preferences
' object and keeps that object's XML document in a field. makeTreeView1 then builds a two-level
' checked tree of ribbon groups and their items from that XML. Toolbar buttons switch which panel
' or tree is visible. OK validates the input, copies every control back into the same Preferences
' object and XML, saves them, and refreshes the ribbon.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml

Public Class DialogPreferences
    Private ReadOnly NormalColor As Color = SystemColors.Control
    Private ReadOnly HighlightColor As Color = Color.LightGray
    ''' <summary>
    ''' Shared by makeTreeView1 and btnOK_Click, so the ribbon visibility edits reach the XML that
    ''' prefs.Save writes.
    ''' </summary>
    Private xmlDoc As XmlDocument
    Private prefs As Preferences
    Private lastTSB As ToolStripButton = Nothing

    ''' <summary>
    ''' Must run before makeTreeView1, because it assigns xmlDoc, which the tree builder reads.
    ''' </summary>
    Private Sub LoadOptions()

        prefs = New Preferences
        xmlDoc = prefs.XmlDoc

        'Get settings from the Settings store
        If Not String.IsNullOrEmpty(prefs.Suffix) AndAlso prefs.Suffix.Contains("#") Then
            txtSuffix.Text = prefs.Suffix
        Else
            txtSuffix.Text = " (#)"
        End If

        txtDefaultTemplateFolder.Text = prefs.TemplateFolder
        txtDefaultDocumentFolder.Text = prefs.DocumentFolder

        chkSaveDocuments.Checked = prefs.SaveDocuments
        chkOverwrite.Checked = prefs.Overwrite

        ChkRecordDocument.Checked = prefs.RecordDocument
        ChkCreateMacro.Checked = prefs.CreateMacro

        txtDateFormatInFilePath.Text = prefs.DateFormatInFilePath
        txtDateFormatInText.Text = prefs.DateFormatInText

        txtProcedurenameAll.Text = prefs.ProcedurenameAll
        txtProcedurenameSelected.Text = prefs.ProcedurenameSelected
        txtProcedurenameSingle.Text = prefs.ProcedurenameSingle
        txtFriendlynameAll.Text = prefs.FriendlynameAll
        txtFriendlynameSelected.Text = prefs.FriendlynameSelected
        txtFriendlynameSingle.Text = prefs.FriendlynameSingle

    End Sub

    ''' <summary>
    ''' The template panel is shown first, so the form opens with it highlighted and visible.
    ''' </summary>
    Private Sub DialogPreferences_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'get defined set
        LoadOptions()
        makeTreeView1()
        ToolStripTemplate_Click()

    End Sub
    ''' <summary>
    ''' Each group element becomes a root node and each child of the group's first child element
    ''' becomes a sub-node, labelled by its first attribute. The tree is expected to start empty, so
    ''' that root index i lines up with XML group i. A node is checked only when its visible
    ''' attribute is exactly "True"; any other text leaves it unchecked.
    ''' </summary>
    Public Sub makeTreeView1()
        TreeView1.CheckBoxes = True

        Dim xmlNodeList As XmlNodeList = xmlDoc.SelectNodes("/preferences/ribbon/groups/group")

        For i As Integer = 0 To xmlNodeList.Count - 1
            TreeView1.Nodes.Add(xmlNodeList(i).Attributes("name").InnerText)

            If xmlNodeList(i).Attributes("visible").Value = "True" Then
                TreeView1.Nodes(i).Checked = True
            Else
                TreeView1.Nodes(i).Checked = False
            End If

            For j As Integer = 0 To xmlNodeList(i).ChildNodes(0).ChildNodes.Count - 1
                TreeView1.Nodes(i).Nodes.Add(xmlNodeList(i).ChildNodes(0).ChildNodes(j).Attributes(0).Value)

                If xmlNodeList(i).ChildNodes(0).ChildNodes(j).Attributes("visible").Value = "True" Then
                    TreeView1.Nodes(i).Nodes(j).Checked = True
                Else
                    TreeView1.Nodes(i).Nodes(j).Checked = False
                End If
            Next
            TreeView1.ExpandAll()
        Next
    End Sub
    ''' <summary>
    ''' Keeps parent and child check marks consistent. Clicking a root copies its state to all its
    ''' children. Clicking a child counts the unchecked siblings. If all are unchecked, the parent
    ''' takes the first child's state, which is then False. If any sibling is checked, the parent is
    ''' checked. Example: three children with one checked gives mbEdit 2, which is below 3, so the
    ''' parent is checked.
    ''' </summary>
    Public Sub UpdateScreen(e As TreeNodeMouseClickEventArgs)
        Dim mbEdit As Integer = 0
        Dim tvparent As Integer = 0

        If IsNothing(e.Node.Parent) Then
            For tvChild As Integer = 0 To e.Node.Nodes.Count - 1
                e.Node.Nodes(tvChild).Checked = e.Node.Checked
                TreeView1.Update()
            Next
        Else
            tvparent = e.Node.Parent.Nodes.Count

            For tvChild As Integer = 0 To e.Node.Parent.Nodes.Count - 1
                If e.Node.Parent.Nodes(tvChild).Checked = False Then
                    mbEdit += 1
                End If
            Next

            If mbEdit = tvparent Then
                e.Node.Parent.Checked = e.Node.Parent.Nodes(0).Checked
            End If

            If mbEdit < tvparent Then
                e.Node.Parent.Checked = True
            End If

            TreeView1.Update()
        End If
    End Sub

    Private Sub TreeView1_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        UpdateScreen(e)

        TreeView1.Update()
    End Sub

    ''' <summary>
    ''' Only Panel controls sitting directly in the form's Controls collection are toggled. Passing
    ''' "TreeView1" matches no panel, so every panel is hidden while the tree is shown.
    ''' </summary>
    Private Sub ShowHidePanels(PanelName As String)
        For Each c As Panel In Controls.OfType(Of Panel)()
            If c.Name = PanelName Then
                c.Visible = True
            Else
                c.Visible = False
            End If
        Next
        ' Cannot iterate a treeview in this way so visibility treated differently
        If PanelName = "TreeView1" Then
            TreeView1.Visible = True
        Else
            TreeView1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The chosen button gets ControlLight and every other item is reset to Control, so exactly one
    ''' button looks selected.
    ''' </summary>
    Private Sub HighLightTsButton(ControlName As String)
        For Each item As ToolStripItem In ToolStrip1.Items
            If item.Name = ControlName Then
                ' Highlight the toolstrip control just clicked (lighter background)
                item.BackColor = SystemColors.ControlLight
            Else
                ' Set all other toolstrip controls to the default (darker background)
                item.BackColor = SystemColors.Control
            End If
        Next item
    End Sub

    Private Sub ToolStripRibbon_Click(sender As Object, e As EventArgs) Handles ToolStripRibbon.Click
        HighLightTsButton("ToolStripRibbon")
        ShowHidePanels("TreeView1")
    End Sub


    Private Sub ToolStripTemplate_Click(sender As Object, e As EventArgs) Handles ToolStripTemplate.Click
        ToolStripTemplate_Click()
    End Sub
    ''' <summary>
    ''' Kept without parameters so the Load handler can select this page directly.
    ''' </summary>
    Private Sub ToolStripTemplate_Click()
        HighLightTsButton("ToolStripTemplate")
        ShowHidePanels("PanelTemplate")
    End Sub
    Private Sub ToolStripSave_Click(sender As Object, e As EventArgs) Handles ToolStripSave.Click
        HighLightTsButton("ToolStripSave")
        ShowHidePanels("PanelSave")
    End Sub

    Private Sub ToolStripExtras_Click(sender As Object, e As EventArgs) Handles ToolStripExtras.Click
        HighLightTsButton("ToolStripExtras")
        ShowHidePanels("PanelExtras")
    End Sub

    Private Sub ToolStripNaming_Click(sender As Object, e As EventArgs) Handles ToolStripNaming.Click
        HighLightTsButton("ToolStripNaming")
        ShowHidePanels("PanelNaming")
    End Sub

    Private Sub ToolStripFormatting_Click(sender As Object, e As EventArgs) Handles ToolStripFormatting.Click
        HighLightTsButton("ToolStripFormatting")
        ShowHidePanels("PanelFormatting")
    End Sub

    Private Sub ToolStripTranslations_Click(sender As Object, e As EventArgs)
        HighLightTsButton("ToolStripTranslations")
        ShowHidePanels("PanelTranslations")
    End Sub
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        ' Validation happens before any preference is assigned, so leaving early keeps prefs
        ' unchanged.
        If String.IsNullOrEmpty(txtSuffix.Text) OrElse Not txtSuffix.Text.Contains("#") Then
            MessageBox.Show(Connect.Handle, "Having a # for the number is required.", "CALVETRO Document Creation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtSuffix.Focus()
            Exit Sub
        End If

        Dim selectSingleNode As XmlNode
        Dim folder As String = txtDefaultTemplateFolder.Text.Trim
        ' Only the template folder must exist. The document folder is stored as typed, without a
        ' check.
        If Not Directory.Exists(folder) Then
            MessageBox.Show(Connect.Handle, "Select an existing directory!", "CALVETRO Document Creation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtDefaultTemplateFolder.Focus()
            Exit Sub
        Else
            prefs.TemplateFolder = folder
        End If
        prefs.SaveDocuments = chkSaveDocuments.Checked
        prefs.Suffix = txtSuffix.Text
        prefs.Overwrite = chkOverwrite.Checked
        prefs.DocumentFolder = txtDefaultDocumentFolder.Text
        prefs.RecordDocument = ChkRecordDocument.Checked
        prefs.CreateMacro = ChkCreateMacro.Checked

        prefs.DateFormatInFilePath = txtDateFormatInFilePath.Text
        prefs.DateFormatInText = txtDateFormatInText.Text
        prefs.ProcedurenameAll = txtProcedurenameAll.Text
        prefs.ProcedurenameSelected = txtProcedurenameSelected.Text
        prefs.ProcedurenameSingle = txtProcedurenameSingle.Text
        prefs.FriendlynameAll = txtFriendlynameAll.Text
        prefs.FriendlynameSelected = txtFriendlynameSelected.Text
        prefs.FriendlynameSingle = txtFriendlynameSingle.Text

        'Get the nodes in the treeview
        For i As Integer = 0 To TreeView1.Nodes.Count - 1
            Dim group = TreeView1.Nodes(i).Text
            selectSingleNode = xmlDoc.SelectSingleNode("/preferences/ribbon/groups/group[@name='" & group & "']")
            ' CStr on a Boolean yields "True" or "False", which matches the exact "True"
            ' comparison used when the tree is loaded.
            selectSingleNode.Attributes("visible").InnerText = CStr(TreeView1.Nodes(i).Checked)
            For j As Integer = 0 To TreeView1.Nodes(i).Nodes.Count - 1
                selectSingleNode.ChildNodes(0).ChildNodes(j).Attributes("visible").Value = CStr(TreeView1.Nodes(i).Nodes(j).Checked)
            Next
        Next

        ' Saving comes before the ribbon refresh, so the refresh sees the new visibility settings.
        prefs.Save()

        Connect.RibbonManager.Refresh()
        Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Close()
    End Sub

    Private Sub btnSelectDefaultTemplateFolder_Click(sender As Object, e As EventArgs) Handles btnSelectDefaultTemplateFolder.Click
        Dim folder As String = txtDefaultTemplateFolder.Text
        ' With no folder entered, browsing starts in the current Access project's folder.
        If String.IsNullOrEmpty(folder) Then
            folder = AccessHelper.Application.CurrentProject.Path
        End If
        folder = Helper.SelectFolder(Handle, folder)
        ' An empty result from the picker keeps the existing text, so cancelling the dialog
        ' changes nothing.
        If Not String.IsNullOrEmpty(folder) Then
            txtDefaultTemplateFolder.Text = folder
        End If
    End Sub

    Private Sub btnSelectDefaultDocumentsFolder_Click(sender As Object, e As EventArgs) Handles btnSelectDefaultDocumentsFolder.Click
        Dim folder = txtDefaultDocumentFolder.Text
        If String.IsNullOrEmpty(folder) Then
            ' With no folder entered, browsing starts in the user's Personal (Documents) folder.
            folder = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        End If
        folder = Helper.SelectFolder(Handle, folder)
        If Not String.IsNullOrEmpty(folder) Then
            txtDefaultDocumentFolder.Text = folder
        End If
    End Sub

    Private Sub DialogPreferences_HelpButtonClicked(sender As Object, e As CancelEventArgs) Handles Me.HelpButtonClicked
        Process.Start(Helper.UrlCombine(New String() {"https://docs.example/document-creation-using-microsoft-access/", "preferences.htm"}))
        ' Setting Cancel stops the form's built-in help handling after the help page has been
        ' opened.
        e.Cancel = True
    End Sub

End Class
