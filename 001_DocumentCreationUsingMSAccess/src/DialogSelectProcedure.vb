' A modal dialog that lists the procedures offered for one Access object and returns the one the
' user picks. The constructor asks the Access macro "DocumentCreationMacros" for the procedure
' names, and Load shows them as friendly names. Selecting an item decides whether it is an Outlook
' procedure; if so, the Send and Draft buttons appear and OK is relabelled Display. Each
' confirming path sets Action where needed and goes through Execute, which maps the friendly name
' back to a procedure name and closes the dialog. The caller then reads ProcedureName and Action.
Imports Microsoft.Office.Interop.Access

Friend Class DialogSelectProcedure

    Private _isOutlookProcedure As Boolean

    Friend ProcedureName As String = Nothing
    Friend ObjectName As String = Nothing
    Friend ObjectType As AcObjectType = AcObjectType.acDefault
    Friend Procedures As String() = New String() {}
    ''' <summary>
    ''' Stays -1 (enAction.OK) for non-Outlook procedures; an Outlook choice sets it to Display 0,
    ''' Send 1 or Draft 2.
    ''' </summary>
    Friend Action As Integer = -1
    Private Enum enAction
        OK = -1
        Display = 0
        [Send] = 1
        Draft = 2
    End Enum

    Friend Sub New(ByVal objName As String, ByVal objType As AcObjectType)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.ObjectName = objName
        Me.ObjectType = objType
        ' If the macro call fails, Procedures keeps its empty array, so Load shows an empty list.
        Try
            Me.Procedures = CType(AccessHelper.Application.Run("DocumentCreationMacros", objName, objType), String())
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
        End Try

    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' A plain OK on an Outlook procedure means Display, so Action becomes 0 instead of staying
        ' -1.
        If Me._isOutlookProcedure Then
            Me.Action = enAction.Display
        End If
        Me.Execute()
    End Sub
    Private Sub Execute()
        ' When the Outlook support check fails, nothing is set and the dialog stays open.
        If Not Me._isOutlookProcedure OrElse DestAppOutlook.IsOutlookSupported() Then
            Me.ProcedureName = CStr(AccessHelper.Run("FriendlyNameToProcedureName", New Object() {Me.ListBoxProcedures.SelectedItem, Me.ObjectName, Me.ObjectType}))
            ' The existence check is skipped for MDE projects. The dialog still closes with OK
            ' after ProcedureName is cleared, so callers must test it for Nothing.
            If Not Connect.RibbonManager.ProjectIsMDE AndAlso Not AccessHelper.ProcedureExists(Me.ProcedureName) Then
                MessageBox.Show(Connect.Handle, "Procedure '" & Me.ProcedureName & "' is not available", AppSettings.AppProduct(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.ProcedureName = Nothing
            End If
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ListBoxProcedures_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBoxProcedures.SelectedIndexChanged
        Me.cmdOK.Enabled = Me.ListBoxProcedures.SelectedItem IsNot Nothing
        Dim pa As New ProcedureAttributes(CStr(Me.ListBoxProcedures.SelectedItem), True)
        ' This flag drives both the button layout below and the Action chosen when OK is clicked.
        Me._isOutlookProcedure = pa.Application() = "Outlook"
        Me.cmdDraft.Visible = Me._isOutlookProcedure
        Me.cmdSend.Visible = Me._isOutlookProcedure
        Me.cmdOK.Text = If(Me._isOutlookProcedure, "Display", "OK")
        If Me._isOutlookProcedure Then
            ' Moves Display to column 0 and Send to column 2; the Else branch puts OK back in
            ' column 2.
            Me.TableLayoutPanel1.SetColumn(Me.cmdOK, 0)
            Me.TableLayoutPanel1.SetColumn(Me.cmdSend, 2)
        Else
            Me.TableLayoutPanel1.SetColumn(Me.cmdOK, 2)
            Me.TableLayoutPanel1.SetColumn(Me.cmdSend, 0)
        End If
    End Sub

    Private Sub DialogSelectProcedure_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AddFriendlyNames(Me.Procedures, Me.ListBoxProcedures)
    End Sub

    ''' <summary>
    ''' Lists the friendly names of the procedures; DialogManageProcedures fills its list the same way.
    ''' </summary>
    Friend Shared Sub AddFriendlyNames(procedures As String(), listBoxProcedures As System.Windows.Forms.ListBox)
        Try
            For Each procedureName As String In procedures
                If Not String.IsNullOrEmpty(procedureName) Then
                    Dim friendlyName As String = AccessHelper.Application.Run("ProcedureNameToFriendlyName", procedureName)
                    ' Names that map to the same friendly name appear only once, and Execute
                    ' resolves the shown name back through FriendlyNameToProcedureName.
                    If Not listBoxProcedures.Items.Contains(friendlyName) Then
                        listBoxProcedures.Items.Add(friendlyName)
                    End If
                End If
            Next
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
        End Try
    End Sub

    Private Sub ListBoxProcedures_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles ListBoxProcedures.MouseDoubleClick
        If Me.ListBoxProcedures.SelectedItem IsNot Nothing Then
            ' A double-click with nothing selected is ignored; otherwise it behaves exactly like
            ' OK.
            Me.OK_Button_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub DialogSelectProcedure_HelpButtonClicked(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.HelpButtonClicked
        Process.Start(Helper.UrlCombine(New String() {"https://docs.example/document-creation-using-microsoft-access/", "create-documents.htm"}))
        ' Cancelling the event stops the form's default help handling after the help page is
        ' opened.
        e.Cancel = True
    End Sub

    Private Sub cmdDraft_Click(sender As Object, e As EventArgs) Handles cmdDraft.Click
        Me.Action = enAction.Draft
        Me.Execute()
    End Sub

    Private Sub cmdSend_Click(sender As Object, e As EventArgs) Handles cmdSend.Click
        Me.Action = enAction.Send
        Me.Execute()
    End Sub
End Class
