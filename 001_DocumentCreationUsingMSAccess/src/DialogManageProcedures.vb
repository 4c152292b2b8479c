Imports Microsoft.Office.Interop.Access
Imports vbe = Microsoft.Vbe.Interop

''' <summary>
''' Lists the Document Creation processes of the selected object, filled as DialogSelectProcedure
''' fills its list. Open shows the chosen process's code in the VBA editor.
''' </summary>
Friend Class DialogManageProcedures
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Passed with the selected friendly name to FriendlyNameToProcedureName in OpenCode, together
    ''' with ObjectType, to get back the real procedure name.
    ''' </summary>
    Friend ObjectName As String = Nothing
    Friend ObjectType As AcObjectType = AcObjectType.acDefault
    ''' <summary>
    ''' Starts as an empty array and is replaced only if the Run call in the constructor succeeds,
    ''' so after a failure the Load handler still gets a non-null array.
    ''' </summary>
    Friend Procedures As String() = New String() {}

    Friend WithEvents ListBoxProcedures As New System.Windows.Forms.ListBox() With {.Dock = DockStyle.Fill}
    Friend WithEvents ButtonOpen As New Button() With {.Text = "Open code", .Enabled = False, .Dock = DockStyle.Right}
    Friend WithEvents ButtonClose As New Button() With {.Text = "Close", .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Right}

    Friend Sub New(ByVal objName As String, ByVal objType As AcObjectType)
        Me.Text = "Manage Processes"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ClientSize = New Size(360, 240)
        Dim buttons As New Panel() With {.Dock = DockStyle.Bottom, .Height = 30}
        ' The panel is added after the list box, so it is docked at the bottom first and the list
        ' box fills only the space above it.
        buttons.Controls.AddRange(New System.Windows.Forms.Control() {ButtonOpen, ButtonClose})
        Me.Controls.Add(ListBoxProcedures)
        Me.Controls.Add(buttons)
        Me.AcceptButton = ButtonOpen
        Me.CancelButton = ButtonClose

        Me.ObjectName = objName
        Me.ObjectType = objType
        Try
            ' Runs the Access VBA procedure DocumentCreationMacros for this object. If that call
            ' fails, or its result cannot be cast to String(), the error is reported and
            ' Procedures stays empty.
            Me.Procedures = CType(AccessHelper.Application.Run("DocumentCreationMacros", objName, objType), String())
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
        End Try
    End Sub

    Private Sub DialogManageProcedures_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DialogSelectProcedure.AddFriendlyNames(Me.Procedures, Me.ListBoxProcedures)
    End Sub

    Private Sub ListBoxProcedures_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBoxProcedures.SelectedIndexChanged
        ' Open is enabled only while an item is selected, because OpenCode reads SelectedItem.
        Me.ButtonOpen.Enabled = Me.ListBoxProcedures.SelectedItem IsNot Nothing
    End Sub

    Private Sub ListBoxProcedures_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles ListBoxProcedures.MouseDoubleClick
        If Me.ListBoxProcedures.SelectedItem IsNot Nothing Then OpenCode()
    End Sub

    Private Sub ButtonOpen_Click(sender As Object, e As EventArgs) Handles ButtonOpen.Click
        OpenCode()
    End Sub

    ''' <summary>
    ''' Shows the VBA editor at the declaration of the chosen process.
    ''' </summary>
    Friend Sub OpenCode()
        Try
            ' The list shows friendly names, so the VBA function maps the selected one back to a
            ' procedure name for this object.
            Dim procedureName As String = CStr(AccessHelper.Run("FriendlyNameToProcedureName", New Object() {Me.ListBoxProcedures.SelectedItem, Me.ObjectName, Me.ObjectType}))
            For Each component As vbe.VBComponent In AccessHelper.Application.VBE.ActiveVBProject.VBComponents
                ' Only standard modules are searched, and the first one whose procedure list
                ' contains the name is used.
                If component.Type = vbe.vbext_ComponentType.vbext_ct_StdModule AndAlso AccessHelper.ModuleProcedures(component.Name).Contains(procedureName) Then
                    ' ProcBodyLine returns the line of the Sub or Function declaration, which
                    ' becomes a zero-width selection at column 1.
                    Dim line As Integer = component.CodeModule.ProcBodyLine(procedureName, vbe.vbext_ProcKind.vbext_pk_Proc)
                    AccessHelper.Application.VBE.MainWindow.Visible = True
                    component.CodeModule.CodePane.Show()
                    component.CodeModule.CodePane.SetSelection(line, 1, line, 1)
                    ' OK tells the caller that the code was shown, and Return skips the not-found
                    ' message below.
                    Me.DialogResult = DialogResult.OK
                    Me.Close()
                    Return
                End If
            Next
            MessageBox.Show(Me, "Procedure '" & procedureName & "' is not available", AppSettings.AppProduct(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Catch ex As Exception
            ' A failure in Run or in any editor call is reported, and the dialog stays open.
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
        End Try
    End Sub
End Class
