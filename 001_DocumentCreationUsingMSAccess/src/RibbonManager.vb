' Handles the ribbon callbacks of a Microsoft Access add-in. It decides which ribbon groups are
' shown, supplies button images from embedded resources, and turns button clicks into wizards,
' dialogs, calls to procedures in the open database, or browser pages. Project state is cached in
' properties: ProjectAdded reads the trust and MDE flags, and ProjectLoaded calls it lazily
' whenever the current project's name differs from the last one seen, so the visibility callbacks
' keep those flags current. Ribbon must be assigned before Refresh, ProjectRemoved or
' ProjectAdded(True) run, because they invalidate it directly.
Imports System.Reflection
Imports System.Runtime.InteropServices

Imports Microsoft.Office.Core
Imports Microsoft.Vbe.Interop
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Access

Friend Class RibbonManager

    ''' <summary>
    ''' Filled by ProjectAdded. OnActionButton uses it to refuse actions in a full, non-MDE project
    ''' that is not trusted.
    ''' </summary>
    Friend Property ProjectIsTrusted As Boolean
    ''' <summary>
    ''' Filled by ProjectAdded from AccessHelper.IsMDE. When True, the define, manage and help
    ''' groups are hidden, and the procedure-existence checks in OnActionButton are skipped.
    ''' </summary>
    Friend Property ProjectIsMDE As Boolean
    ''' <summary>
    ''' Never assigned in this class, so it stays False unless set from outside. When True it hides
    ''' the define, manage and help groups and bypasses the trust gate.
    ''' </summary>
    Friend Property IsRunTimeAccess As Boolean
    ''' <summary>
    ''' Nothing until assigned, so Refresh, ProjectRemoved and ProjectAdded(True) would raise a
    ''' NullReferenceException before then.
    ''' </summary>
    Friend Property Ribbon As IRibbonUI = Nothing
    ''' <summary>
    ''' Last project name seen by ProjectLoaded. Starting as Nothing makes the first non-empty name
    ''' differ, which triggers ProjectAdded.
    ''' </summary>
    Private _savedFileName As String = Nothing

    ''' <summary>
    ''' Button ids whose wizards need ModuleInsertionManager to run before they open. HTMLWizard is
    ''' not in this list.
    ''' </summary>
    Private ReadOnly _requiresInsertionManager As List(Of String)

    Friend Sub New()
        _requiresInsertionManager = New List(Of String) From
            {"WordWizard",
             "ExcelWizard",
             "OutlookWizard",
             "PowerPointWizard"
             }
    End Sub

    ''' <summary>
    ''' Invalidate makes Office query every callback again, so GetVisible, GetEnabled and GetImage
    ''' are re-evaluated.
    ''' </summary>
    Friend Sub Refresh()
        Ribbon.Invalidate()
    End Sub

    ''' <summary>
    ''' Errors are reported to the user and not rethrown. When the read fails, both flags keep their
    ''' previous values.
    ''' </summary>
    Friend Sub ProjectAdded(Optional refresh As Boolean = False)
        Try
            ProjectIsTrusted = AccessHelper.Application.CurrentProject.IsTrusted
            ProjectIsMDE = AccessHelper.IsMDE()
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
        End Try
        ' ProjectLoaded calls this without refresh, so no invalidation is started from inside a
        ' visibility callback.
        If (refresh) Then
            Ribbon.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Switches to the built-in Create tab and then invalidates. GetVisible is asked again, and
    ''' ProjectLoaded hides the project-dependent groups while no project name can be read.
    ''' </summary>
    Friend Sub ProjectRemoved()
        Ribbon.ActivateTabMso("TabCreate")
        Ribbon.Invalidate()
    End Sub

    ''' <summary>
    ''' The user preference is checked first, so a control hidden there stays hidden whatever the
    ''' project state. For example, grpDefine is hidden under the runtime, with no project or in an
    ''' MDE, while grpUse only needs a loaded project. Ids not listed are visible whenever
    ''' preferences allow.
    ''' </summary>
    Friend Function GetVisible(ByVal control As IRibbonControl) As Boolean
        Dim prefs As Preferences = New Preferences()

        If Not prefs.ControlVisible(control.Id) Then Return False

        Select Case control.Id
            Case "grpDefine", "grpManage", "grpHelp"
                If IsRunTimeAccess Then
                    Return False
                ElseIf Not ProjectLoaded() Then
                    Return False
                ElseIf ProjectIsMDE Then
                    Return False
                End If
            Case "grpUse"
                If Not ProjectLoaded() Then
                    Return False
                End If
        End Select

        Return True
    End Function

    ''' <summary>
    ''' Reading CurrentProject.Name fails or comes back empty when no database is open. The
    ''' exception is swallowed, so currentFileName stays Nothing and the result is False.
    ''' </summary>
    Private Function ProjectLoaded() As Boolean
        Dim currentFileName As String = Nothing
        Try
            currentFileName = AccessHelper.Application.CurrentProject.Name
            ' A changed name means a different project is open, so the trust and MDE flags are
            ' read again before the name is stored.
            If Not _savedFileName = currentFileName Then
                ProjectAdded()
                _savedFileName = currentFileName
            End If
        Catch
            ' Do nothing
        End Try
        Return Not (String.IsNullOrEmpty(currentFileName))
    End Function

    ''' <summary>
    ''' Every control is always enabled. Availability is controlled only through visibility and the
    ''' checks in OnActionButton.
    ''' </summary>
    Friend Function GetEnabled(ByVal control As IRibbonControl) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Maps a control id to an embedded image resource. Ids not listed, such as Help or
    ''' VisualBasic, get Nothing.
    ''' </summary>
    Friend Function GetImage(ByVal control As IRibbonControl) As System.Drawing.Image
        Select Case control.Id
            Case "WordDocumentCreation"
                Return CType(My.Resources.ResourceManager.GetObject("DocumentWizard"), System.Drawing.Image)
            Case "CreateDocuments"
                Return CType(My.Resources.ResourceManager.GetObject("create_documents"), System.Drawing.Image)
            Case "OpenDocuments"
                Return CType(My.Resources.ResourceManager.GetObject("open_documents"), System.Drawing.Image)
            Case "WordWizard"
                Return CType(My.Resources.ResourceManager.GetObject("document_wizard"), System.Drawing.Image)
            Case "ExcelWizard"
                Return CType(My.Resources.ResourceManager.GetObject("spreadsheet_wizard"), System.Drawing.Image)
            Case "OutlookWizard"
                Return CType(My.Resources.ResourceManager.GetObject("email_wizard"), System.Drawing.Image)
            Case "PowerPointWizard"
                Return CType(My.Resources.ResourceManager.GetObject("presentation_wizard"), System.Drawing.Image)
            Case "HTMLWizard"
                Return CType(My.Resources.ResourceManager.GetObject("html_wizard"), System.Drawing.Image)
            Case "Manage"
                Return CType(My.Resources.ResourceManager.GetObject("manage_processes"), System.Drawing.Image)
            Case "Preferences"
                Return CType(My.Resources.ResourceManager.GetObject("settings_options"), System.Drawing.Image)
            Case "Licenses"
                Return CType(My.Resources.ResourceManager.GetObject("certificate_license"), System.Drawing.Image)
            Case "Support"
                Return CType(My.Resources.ResourceManager.GetObject("support"), System.Drawing.Image)
        End Select

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns True at once when licensed. Otherwise it shows the license status, opens the order
    ''' page in the default browser if the user answers Yes, and returns False either way.
    ''' </summary>
    Private Function CheckLicense() As Boolean
        If LicenseManager.IsLicensed Then
            Return True
        End If

        Dim prompt = LicenseManager.License.StatusText + vbCrLf + "Do you want to buy a new license?"
        If DialogResult.Yes = MessageBox.Show(prompt, "CALVETRO Document Creation", MessageBoxButtons.YesNo, MessageBoxIcon.Question) Then
            Process.Start(Helper.UrlCombine("https://www.vendor.example/document-creation-using-microsoft-access/", "order.htm"))
        End If

        Return False
    End Function

    ''' <summary>
    ''' The wizard form is modal and owned by Connect.Handle. ShowVBE is copied out before the Using
    ''' block disposes the form, and the editor window is then opened after the dialog has closed.
    ''' </summary>
    Private Sub DocumentCreationProcessWizard(targetApp As DestApp)
        If CheckLicense() Then
            Dim ShowVBE As Boolean
            Using processDefinitionForm As DocumentCreationProcessWizard = New DocumentCreationProcessWizard(targetApp)
                processDefinitionForm.ShowDialog(Connect.Handle)
                ShowVBE = processDefinitionForm.ShowVBE
            End Using

            If ShowVBE Then
                AccessHelper.Application.VBE.MainWindow.Visible = True
            End If
        End If
    End Sub

    Friend Async Sub OnActionButton(ByVal button As IRibbonControl)
        ' Trust is enforced only for a full Access installation running a non-MDE project. Under
        ' the runtime or in an MDE this gate is skipped.
        If Not IsRunTimeAccess AndAlso Not ProjectIsMDE AndAlso ProjectIsTrusted = False Then
            MessageBox.Show(Connect.Handle,
                            "To use Document Creation you need to set in Options > Trust Center > Trust Center Settings… >  Macro settings > Enable all macros",
                            "CALVETRO Document Creation",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)
            Return
        End If

        Try
            ' Module insertion runs before the Select Case, so it also happens ahead of the
            ' license check inside DocumentCreationProcessWizard and ahead of the Outlook support
            ' check.
            If _requiresInsertionManager.Contains(button.Id) Then
                Dim moduleInsertion As ModuleInsertionManager = New ModuleInsertionManager()
                moduleInsertion.Execute()
            End If

            Select Case button.Id
                Case "WordWizard"
                    DocumentCreationProcessWizard(New DestAppWord())
                Case "ExcelWizard"
                    DocumentCreationProcessWizard(New DestAppExcel())
                Case "OutlookWizard"
                    If DestAppOutlook.IsOutlookSupported() Then
                        DocumentCreationProcessWizard(New DestAppOutlook())
                    End If
                Case "PowerPointWizard"
                    DocumentCreationProcessWizard(New DestAppPowerPoint())
                Case "HTMLWizard"
                    DocumentCreationProcessWizard(New DestAppHTML())
                ' Both buttons need a license, a defined process table and a valid selected
                ' object. They differ only at the end: Manage opens the management dialog, while
                ' CreateDocuments selects a procedure and runs it.
                Case "CreateDocuments", "Manage"

                    If Not CheckLicense() Then Return
                    Dim formMsg As String = "Procedures can only be run if the selected {0} is open"
                    Dim designModeMsg As String = "Procedures can only be run if the selected {0} is open and not in design mode"
                    Dim noProcessMsg As String = "No Document Creation processes have been defined for {0} {1}"
                    Dim DestinationApplicationTable As Object = Nothing
                    ' In an MDE the existence check is skipped and the procedure is run directly.
                    ' Any failure from Run is swallowed, leaving the table as Nothing.
                    If ProjectIsMDE OrElse AccessHelper.ProcedureExists("ProcedureAttributes") Then
                        Try
                            DestinationApplicationTable = AccessHelper.Run("ProcedureAttributes")
                        Catch
                        End Try
                    End If

                    ' Count is late-bound on the returned object. With no table, the message is
                    ' cut before " for" and reads "No Document Creation processes have been
                    ' defined".
                    If DestinationApplicationTable Is Nothing OrElse DestinationApplicationTable.Count = 0 Then
                        MessageBox.Show(Connect.Handle, noProcessMsg.Substring(0, noProcessMsg.IndexOf(" for")),
                                        "CALVETRO Document Creation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If
                    Dim name As String = Nothing
                    Dim objectType As AcObjectType = AcObjectType.acDefault

                    ' name and objectType are only read after this call, so the helper is expected
                    ' to fill them for the current selection.
                    Dim selectedObject As AccessObject = AccessHelper.SelectedObject(name, objectType, False)
                    If selectedObject IsNot Nothing Then
                        If button.Id = "Manage" Then
                            Using manageProcessDialog As DialogManageProcedures = New DialogManageProcedures(name, objectType)
                                If manageProcessDialog.Procedures Is Nothing OrElse manageProcessDialog.Procedures.Count() = 0 Then
                                    ' Substring(2) drops the two-character enum prefix, so acForm
                                    ' becomes "Form" and the message reads "...defined for Form
                                    ' Orders" for a form named Orders.
                                    MessageBox.Show(Connect.Handle, String.Format(noProcessMsg, objectType.ToString().Substring(2), name),
                                                    "CALVETRO Document Creation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    Return
                                End If
                                manageProcessDialog.ShowDialog(Connect.Handle)
                            End Using
                        ElseIf objectType = AcObjectType.acForm AndAlso Not selectedObject.IsLoaded Then
                            MessageBox.Show(Connect.Handle, String.Format(formMsg, name),
                                            "CALVETRO Document Creation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        ElseIf selectedObject.IsLoaded AndAlso selectedObject.CurrentView = AcCurrentView.acCurViewDesign Then
                            MessageBox.Show(Connect.Handle, String.Format(designModeMsg, name),
                                            "CALVETRO Document Creation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            Using selectProcess As DialogSelectProcedure = New DialogSelectProcedure(name, objectType)
                                If selectProcess.Procedures Is Nothing OrElse selectProcess.Procedures.Count() = 0 Then
                                    MessageBox.Show(Connect.Handle, String.Format(noProcessMsg, objectType.ToString().Substring(2), name),
                                                    "CALVETRO Document Creation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    Return
                                End If
                                If selectProcess.ShowDialog(Connect.Handle) = DialogResult.OK AndAlso
                                    Not String.IsNullOrEmpty(selectProcess.ProcedureName) Then
                                    ' A positive Action is passed to the procedure as its single
                                    ' argument. Otherwise the procedure is called with no
                                    ' arguments.
                                    If selectProcess.Action > 0 Then
                                        AccessHelper.Application.Run(selectProcess.ProcedureName, selectProcess.Action)
                                    Else
                                        AccessHelper.Application.Run(selectProcess.ProcedureName)
                                    End If
                                    ' After the run, if the documents table is already open in
                                    ' datasheet view, OpenTable brings it forward and Requery
                                    ' shows the new records. A table name that does not exist
                                    ' makes AllTables throw, which lands in the general handler
                                    ' below.
                                    Dim viewDocumentsTableName As String = AccessHelper.Application.Run("GetDocumentsTableName")
                                    If Not String.IsNullOrEmpty(viewDocumentsTableName) Then
                                        Dim accessObj As AccessObject = Nothing
                                        accessObj = AccessHelper.Application.CurrentData.AllTables(viewDocumentsTableName)
                                        If accessObj.IsLoaded AndAlso accessObj.CurrentView = AcCurrentView.acCurViewDatasheet Then
                                            AccessHelper.Application.DoCmd.OpenTable(viewDocumentsTableName, AcView.acViewNormal, AcOpenDataMode.acEdit)
                                            AccessHelper.Application.Screen.ActiveDatasheet.Requery()
                                        End If
                                    End If
                                End If

                            End Using
                        End If

                    Else
                        MessageBox.Show(Connect.Handle, "There is no valid selected object.", "CALVETRO Document Creation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                Case "OpenDocuments"
                    Dim documentsTableName As String = Nothing
                    ' Same pattern as above: an MDE skips the existence check, and a failing call
                    ' leaves the name empty.
                    If ProjectIsMDE OrElse AccessHelper.ProcedureExists("GetDocumentsTableName") Then
                        Try
                            documentsTableName = AccessHelper.Application.Run("GetDocumentsTableName")
                        Catch
                            ' do nothing
                        End Try
                        If Not String.IsNullOrEmpty(documentsTableName) Then
                            Try
                                ' The AllTables lookup throws for a missing table. That failure,
                                ' like a zero DCount, clears the name so the user sees the
                                ' no-records message.
                                Dim accessObj As AccessObject = AccessHelper.Application.CurrentData.AllTables(documentsTableName)
                                If AccessHelper.Application.DCount("*", documentsTableName) = 0 Then
                                    documentsTableName = Nothing
                                End If
                            Catch
                                documentsTableName = Nothing
                            End Try
                        End If
                    End If
                    If String.IsNullOrEmpty(documentsTableName) Then
                        MessageBox.Show("So far, no document records have been added.", "CALVETRO Document Creation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If
                    AccessHelper.Application.DoCmd.OpenTable(documentsTableName, AcView.acViewNormal, AcOpenDataMode.acEdit)
                Case "Help"
                    Process.Start(Helper.UrlCombine("https://www.vendor.example/document-creation-using-microsoft-access/", "getting-started.htm"))
                Case "Preferences"
                    Using dialog As DialogPreferences = New DialogPreferences()
                        dialog.ShowDialog(Connect.Handle)
                    End Using
                Case "Licenses"
                    Using dialog As DialogLicense = New DialogLicense()
                        dialog.ShowDialog(Connect.Handle)
                    End Using
                Case "Support", "Feedback"
                    Process.Start(Helper.UrlCombine("https://www.vendor.example/", "contact/support.aspx"))
                Case "VisualBasic"
                    ' The loop stops at the first component whose name starts with
                    ' "DocumentCreation", ignoring case. [module] then keeps whatever component
                    ' the loop last assigned, and errors while enumerating are ignored.
                    Dim [module] As VBComponent = Nothing
                    Try
                        For Each [module] In AccessHelper.Application.VBE.ActiveVBProject.VBComponents
                            If [module].Name.StartsWith("DocumentCreation", StringComparison.InvariantCultureIgnoreCase) Then
                                Exit For
                            End If
                        Next
                    Catch
                    End Try
                    ' The editor window is made visible even when the component search failed.
                    AccessHelper.Application.VBE.MainWindow.Visible = True
                    If [module] IsNot Nothing Then
                        [module].CodeModule.CodePane.Show()
                    End If
            End Select
        Catch processException As DocumentCreationException
            MessageBox.Show(Connect.Handle, processException.Message, AppSettings.AppProduct(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
        End Try

    End Sub

End Class
