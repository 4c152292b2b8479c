' Generates a VBA function that fills a Word, Excel or Outlook document from an Access form, table
' or query, and installs it in the open database through the VBE object model. The header, the
' template and object checks (CommonCode), one fill block per control (ControlCodeLines) and the
' cleanup and error handler (EndPartOfCode) are built as separate line lists. PostCreateCode joins
' the lists, puts the procedure name into its "{0}" placeholder, and inserts the result into a
' standard module. Outside preview it also registers the procedure in the attributes module, and
' it can patch the source form's module or add a RunCode macro.
Imports System.Globalization
Imports Microsoft.Vbe.Interop

''' <summary>
''' Holds the wizard's settings for one generated procedure; subclasses override CreateCode and
''' reuse the shared builders below.
''' </summary>
Friend Class DocumentProcessCreatorCore
    ''' <summary>
    ''' Names the procedure in the DocumentCreationAttributes module. UpdateProcedureAttributes
    ''' searches for it by this name, and PostCreateCode runs it by the same name.
    ''' </summary>
    Friend Const ProcedureAttributes = "ProcedureAttributes"
    Friend Property DocumentCreationWizard As DocumentCreationWizard
    Friend Property ProcedureName As String
    Friend Property FriendlyName As String
    Friend Property CreateMacro As Boolean
    Friend Property UseBuiltInSaveAsDialog As Boolean
    ''' <summary>
    ''' EndPartOfCode sets this coder's flags just before asking it for the error-handling block.
    ''' </summary>
    Friend Property ErrorHandlingCoder As New ErrorHandlingCoder
    Friend Property DestApp As DestApp
    Friend Property Records As ProcessRecord
    Friend Property UseProgress As Boolean
    Friend Property ProgressCoder As ProgressCoder = Nothing
    ''' <summary>
    ''' Shared by all instances and read only for DateFormatInText, which decides whether date
    ''' controls get a Format argument.
    ''' </summary>
    Private Shared ReadOnly _prefs As New Preferences

    Friend Enum ProcessRecord
        Current
        All
        Selected
    End Enum

    Friend Enum AccessObjectType
        Form
        Table
        Query
    End Enum

    ''' <summary>
    ''' The base version generates nothing and reports success.
    ''' </summary>
    Friend Overridable Function CreateCode() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returns the enum member name, for example "Form", which UpdateProcedureAttributes prefixes
    ''' with "ac" to form a VBA constant such as acForm.
    ''' </summary>
    Friend Function ObjectTypeName() As String
        Return Me.DocumentCreationWizard.ObjectType.ToString
    End Function

    ''' <summary>
    ''' Builds the function header and the guard blocks shared by every generated procedure; on an
    ''' exception it reports it and returns the lines built so far.
    ''' </summary>
    Friend Function CommonCode() As List(Of String)
        Dim Code As New List(Of String)
        Try
            ' "{0}" is deliberately left in place for PostCreateCode's String.Format, while {1}
            ' and {2} are filled here with Replace. Outlook gives "Public Function {0}(Optional
            ' MailAction As dcMailAction = dcMailAction.Display) As Variant", and a single current
            ' record gives "Public Function {0}() As String".
            Dim line = "Public Function {0}({1}) As {2}"
            If TypeOf (DestApp) Is DestAppOutlook Then
                line = line.Replace("{1}", "Optional MailAction As dcMailAction = dcMailAction.Display").
                    Replace("{2}", "Variant")
            ElseIf Records = ProcessRecord.Current Then
                line = line.Replace("{1}", "").Replace("{2}", "String")
            Else
                line = line.Replace("{1}", "").Replace("{2}", "Variant")
            End If
            Code.Add(line)
            Code.Add(vbTab & "On Error GoTo HandleError")
            Code.Add(vbTab & "Dim strTemplateFile as String")
            Dim prefix = Me.DocumentCreationWizard.CurrentProjectPath
            ' A template inside the project folder is written relative to CodeProject.Path so the
            ' database can be moved. For a project path of C:\Db and a template of C:\Db\T\a.docx,
            ' this emits strTemplateFile = CodeProject.Path & "\T\a.docx". The prefix test ignores
            ' case.
            If Me.DocumentCreationWizard.TemplateFile.ToLower.StartsWith(prefix.ToLower) Then
                Code.Add(vbTab & "strTemplateFile = CodeProject.Path & """ & Me.DocumentCreationWizard.TemplateFile.Substring(prefix.Length) & """")
            Else
                Code.Add(vbTab & String.Format("strTemplateFile = ""{0}""", Me.DocumentCreationWizard.TemplateFile))
            End If
            Code.Add(New String(vbTab, 1) & "If Not FileExists(strTemplateFile) Then")
            ' In preview the message boxes are left out, so the generated code only jumps to
            ' HandleExit; the same pattern repeats for each guard below.
            If Not Me.DocumentCreationWizard.IsPreview Then
                Code.Add(New String(vbTab, 2) & "MsgBox TemplateDoesntExist(strTemplateFile)")
            End If

            Code.Add(New String(vbTab, 2) & "GoTo HandleExit")
            Code.Add(New String(vbTab, 1) & "End If")
            ' cstrObjectName is used by every later guard, so it is emitted before the form or
            ' datasheet checks.
            Code.Add(New String(vbTab, 1) & String.Format("Const cstrObjectName As String = ""{0}""", Me.DocumentCreationWizard.ObjectName))
            If Me.DocumentCreationWizard.ObjectType = DocumentProcessCreatorCore.AccessObjectType.Form Then
                Code.Add(New String(vbTab, 1) & "If CurrentProject.AllForms(cstrObjectName).IsLoaded = False Then")
                If Not Me.DocumentCreationWizard.IsPreview Then
                    Code.Add(New String(vbTab, 2) & "MsgBox FormMustBeOpen, vbCritical")
                End If

                Code.Add(New String(vbTab, 2) & "GoTo HandleExit")
                Code.Add(New String(vbTab, 1) & "ElseIf CurrentProject.AllForms(cstrObjectName).CurrentView = acCurViewDesign Then")
                If Not Me.DocumentCreationWizard.IsPreview Then
                    Code.Add(New String(vbTab, 2) & "MsgBox FormMayNotBeInDesignMode, vbCritical")
                End If
                Code.Add(New String(vbTab, 2) & "GoTo HandleExit")
                Code.Add(New String(vbTab, 1) & "End If")

                ' Failure to find an active form is swallowed and treated like a normal form,
                ' which selects the Forms(cstrObjectName) line.
                Dim frm As Microsoft.Office.Interop.Access.Form = Nothing
                Try
                    frm = AccessHelper.GetActiveForm(False)
                Catch
                End Try
                ' A split form is read through Screen.ActiveDatasheet instead of the Forms
                ' collection.
                If frm IsNot Nothing AndAlso frm.DefaultView = Microsoft.Office.Interop.Access.AcDefView.acDefViewSplitForm Then
                    Code.Add(vbTab & "Dim frm As Form: Set frm = Screen.ActiveDatasheet")
                Else
                    Code.Add(vbTab & "Dim frm As Form: Set frm = Forms(cstrObjectName)")
                End If
            ElseIf Me.DocumentCreationWizard.UseDatasheet Then
                Code.Add(New String(vbTab, 1) & "Dim frm As Form")
                Code.Add(New String(vbTab, 1) & "On Error Resume Next")
                Code.Add(New String(vbTab, 1) & "Set frm = Screen.ActiveDatasheet")
                Code.Add(New String(vbTab, 1) & "On Error GoTo HandleError")
                Code.Add(New String(vbTab, 1) & "If frm Is Nothing Then")

                If Not Me.DocumentCreationWizard.IsPreview Then
                    Code.Add(New String(vbTab, 2) & "MsgBox PleaseOpen(cstrObjectName), vbCritical")
                End If
                Code.Add(New String(vbTab, 2) & "GoTo HandleExit")
                Code.Add(New String(vbTab, 1) & "End If")

                ' Rejects an active datasheet that belongs to a different table or query than the
                ' one the procedure was built for.
                Code.Add(New String(vbTab, 1) & "If frm.Name <> cstrObjectName Then")

                If Not Me.DocumentCreationWizard.IsPreview Then
                    Code.Add(New String(vbTab, 2) & "MsgBox ActiveDatasheetIsNot(cstrObjectName), vbCritical")
                End If

                Code.Add(New String(vbTab, 2) & "GoTo HandleExit")
                Code.Add(New String(vbTab, 1) & "End If")
            End If

        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
        End Try
        Return Code
    End Function

    ''' <summary>
    ''' Emits the fill lines for one control. With no Columns it fills a single value, with one
    ''' column it fills a list from a subform column, and with more columns it copies a subform into
    ''' a 2D array and writes a table. The "!" references need an enclosing VBA With block on the
    ''' form.
    ''' </summary>
    Friend Shared Function ControlCodeLines(ctl As AccessControl,
                                            indent As Integer,
                                            fillElementLine As String,
                                            destApp As DestApp,
                                            rsVariable As String) As List(Of String)
        Dim Code As New List(Of String)
        Dim field = ctl.FullName

        Dim formatPart As String = String.Empty
        ' In fillElementLine, {0} takes the fill method name, {1} the bookmark, {2} the field and
        ' {3} extra named arguments (formatPart).
        If ctl.Columns.Count = 0 Then
            If ctl.IsHyperLink() Then
                Code.Add(New String(vbTab, indent) & String.Format(destApp.AddHyperlinkLine(), ctl.Bookmark, field))
            ElseIf ctl.ControlType = Microsoft.Office.Interop.Access.AcControlType.acAttachment AndAlso
                    Not String.IsNullOrEmpty(ctl.Tag) AndAlso ctl.Tag = "Picture" Then
                Code.Add(New String(vbTab, indent) & String.Format(destApp.FillAttachmentLine, ctl.Bookmark, field))
            Else
                If Not String.IsNullOrEmpty(ctl.Tag) Then
                    ' Tags are matched as case-insensitive substrings, so a tag such as
                    ' "MyPictureUrl" also counts.
                    Dim lst As New List(Of String) From {"PictureUrl", "PictureLocal", "Picture", "HTMLFile", "File", "OleObject"}
                    ' Longer names are tested first because "PictureLocal" and "PictureUrl"
                    ' contain "Picture", and "HTMLFile" contains "File". The early Return skips
                    ' the plain value fill for these controls.
                    If lst.Where(Function(s As String) ctl.Tag.IndexOf(s, StringComparison.InvariantCultureIgnoreCase) <> -1).Any() Then
                        If ctl.Tag.IndexOf("PictureLocal", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                            Code.Add(New String(vbTab, indent) & String.Format(destApp.FillPictureLine, ctl.Bookmark, field))
                        ElseIf ctl.Tag.IndexOf("PictureUrl", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                            Code.Add(New String(vbTab, indent) & String.Format(destApp.FillPictureLine, ctl.Bookmark, field))
                        ElseIf ctl.Tag.IndexOf("Picture", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                            Code.Add(New String(vbTab, indent) & String.Format(destApp.FillPictureLine, ctl.Bookmark, field))
                        ElseIf ctl.Tag.IndexOf("HTMLFile", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                            Code.Add(New String(vbTab, indent) & String.Format(destApp.FillInsertFileLine, ctl.Bookmark, field))
                        ElseIf ctl.Tag.IndexOf("File", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                            Code.Add(New String(vbTab, indent) & String.Format(destApp.FillInsertFileLine, ctl.Bookmark, field))
                        ElseIf ctl.Tag.IndexOf("OleObject", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                            Code.Add(New String(vbTab, indent) & String.Format(destApp.FillInsertOleObjectLine, ctl.Bookmark, field))
                        End If
                        Return Code
                    End If
                End If

                ' Check boxes go through ApplyBoolean, and multi-select list boxes write all their
                ' selected items through the list line.
                If ctl.ControlType = Microsoft.Office.Interop.Access.AcControlType.acCheckBox Then
                    Code.Add(New String(vbTab, indent) & String.Format(fillElementLine, "ApplyBoolean",
                                                                            ctl.Bookmark, field, formatPart))
                ElseIf ctl.ControlType = Microsoft.Office.Interop.Access.AcControlType.acListBox AndAlso ctl.IsMultiSelect Then
                    Code.Add(New String(vbTab, indent) & String.Format(destApp.FillListCodeLine,
                                                                           New Object() {ctl.Bookmark, "ListBoxItems", field, ""}))
                Else
                    ' For Excel, Double, Single and Currency values are passed raw with
                    ' UseDisplayValue:=False and an empty method name, then return at once, so the
                    ' date format below is never combined with them.
                    If TypeOf (destApp) Is DestAppExcel Then
                        If ctl.DataType = Microsoft.Office.Interop.Access.Dao.DataTypeEnum.dbDouble OrElse
                            ctl.DataType = Microsoft.Office.Interop.Access.Dao.DataTypeEnum.dbSingle OrElse
                            ctl.DataType = Microsoft.Office.Interop.Access.Dao.DataTypeEnum.dbCurrency Then
                            Code.Add(New String(vbTab, indent) & String.Format(fillElementLine, "",
                                                                        ctl.Bookmark, field, ", UseDisplayValue:=False"))
                            Return Code
                        End If
                    End If
                    ' A date preference of dd.mm.yyyy turns formatPart into ',
                    ' Format:="dd.mm.yyyy"', which is appended inside the FillElement call.
                    If ctl.DataType = Microsoft.Office.Interop.Access.Dao.DataTypeEnum.dbDate AndAlso
                        Not String.IsNullOrEmpty(_prefs.DateFormatInText) Then
                        formatPart = ", Format:=""" & _prefs.DateFormatInText & """"
                    End If
                    Code.Add(New String(vbTab, indent) & String.Format(fillElementLine, "FillElement",
                                                                            ctl.Bookmark, field, formatPart))
                End If
            End If
        ElseIf ctl.Columns.Count = 1 Then
            ' A one-column subform is filled from the named column control as a list of values.
            Code.Add(New String(vbTab, indent) & String.Format(destApp.FillListCodeLine, New Object() {
                        ctl.Bookmark, "ValuesInSubFormColumn", field, ", ColumnControlName:=""" & ctl.Columns(0).Name & """"}))
        Else
            ' The field is concatenated into the format string, and only rsVariable goes through
            ' the {0} slot.
            Code.Add(New String(vbTab, indent) & String.Format("Set {0} = !" & field & ".Form.RecordsetClone",
                rsVariable))
            ' The table block, including FillTableCodeLine, is emitted only inside this test, so
            ' an empty subform writes no table, but the recordset is still closed and cleared
            ' after End If.
            Code.Add(New String(vbTab, indent) & String.Format("If " & rsVariable & ".RecordCount <> 0 Then"))
            ' MoveLast before MoveFirst makes RecordCount report every row before the array is
            ' sized.
            Code.Add(New String(vbTab, indent + 1) & String.Format("{0}.MoveLast", rsVariable))
            Code.Add(New String(vbTab, indent + 1) & String.Format("{0}.MoveFirst", rsVariable))
            ' For a three-column subform this emits ReDim arr2D(0 To rs.RecordCount - 1, 0 To 2),
            ' which gives one array column per subform column. arr2D and intRow must be in scope
            ' in the generated procedure.
            Code.Add(New String(vbTab, indent + 1) &
                     String.Format("ReDim arr2D(0 To {0}.RecordCount - 1, 0 To " & (ctl.Columns.Count - 1).ToString & ")",
                                   rsVariable))
            Code.Add(New String(vbTab, indent + 1) & "intRow = 0")
            Code.Add(New String(vbTab, indent + 1) & String.Format("Do Until {0}.EOF", rsVariable))
            ' Moving the subform's bookmark to the clone's row makes the subform's controls show
            ' that row, so ControlValue reads the current record.
            Code.Add(New String(vbTab, indent + 2) & "!" & field & String.Format(".Form.Bookmark = {0}.Bookmark", rsVariable))
            Dim intCol As Integer = 0
            For Each ctlColumn In ctl.Columns
                ' formatPart is reset for each column. Here a date format takes precedence, and
                ' the Excel raw-number option applies only to non-date columns.
                formatPart = String.Empty
                If ctlColumn.DataType = Microsoft.Office.Interop.Access.Dao.DataTypeEnum.dbDate AndAlso
                        Not String.IsNullOrEmpty(_prefs.DateFormatInText) Then
                    formatPart = ", Format:=""" & _prefs.DateFormatInText & """"
                Else
                    If TypeOf (destApp) Is DestAppExcel Then
                        If ctlColumn.DataType = Microsoft.Office.Interop.Access.Dao.DataTypeEnum.dbDouble OrElse
                            ctlColumn.DataType = Microsoft.Office.Interop.Access.Dao.DataTypeEnum.dbSingle OrElse
                            ctlColumn.DataType = Microsoft.Office.Interop.Access.Dao.DataTypeEnum.dbCurrency Then
                            formatPart = ", UseDisplayValue:=False"
                        End If
                    End If
                End If
                Code.Add(String.Format(New String(vbTab, indent + 2) & "arr2D(intRow, " & intCol.ToString & ") = ControlValue(Control:=!" &
                        field & ".Form![" & ctlColumn.Name & "]{0})", formatPart))
                intCol += 1
            Next
            Code.Add(New String(vbTab, indent + 2) & "intRow = intRow + 1")
            Code.Add(New String(vbTab, indent + 2) & String.Format("{0}.MoveNext", rsVariable))
            Code.Add(New String(vbTab, indent + 1) & "Loop")

            ' The finished array is written into the destination at the control's bookmark.
            Code.Add(destApp.FillTableCodeLine(indent + 1, ctl.Bookmark))
            Code.Add(New String(vbTab, indent) & String.Format("End If"))
            Code.Add(New String(vbTab, indent) & String.Format("{0}.Close", rsVariable))
            Code.Add(New String(vbTab, indent) & String.Format("Set {0} = Nothing", rsVariable))
        End If
        Return Code
    End Function

    ''' <summary>
    ''' Joins the generated lines and installs them as a procedure in the target standard module,
    ''' and may also patch the source form and create a macro. Errors are reported, not thrown.
    ''' </summary>
    Friend Sub PostCreateCode(procLines As List(Of String))
        ' Unit tests only capture the lines and never touch the VBE or the database.
        If Me.DocumentCreationWizard.IsUnitTest Then
            Me.DocumentCreationWizard.GeneratedCodeLines = procLines
            Return
        End If
        ' This helper text is appended to the procedure only in preview.
        Dim FileExistsFunction = <s>Private Function FileExists(ByVal FileSpec As String) As Boolean
    Dim Attr As Long
    On Error Resume Next
    Attr = GetAttr(FileSpec)
    If Err.Number = 0 Then
        FileExists = Not ((Attr And vbDirectory) = vbDirectory)
    End If
End Function
</s>.Value
        ' Only when the procedure runs from a button on a form does the form's module get a
        ' selRecords object and a commented-out click handler stub.
        If TypeOf Me Is SelectedDocumentsProcessCreator AndAlso Me.DocumentCreationWizard.StartFromButton AndAlso
            Me.DocumentCreationWizard.ObjectType = DocumentProcessCreatorCore.AccessObjectType.Form Then
            Try
                Dim formLoadCode = <s>    'selRecords restores selected records if a (non-toolbar) control is clicked
    'Normally the record selection would get lost if the focus moves to
    'another control. Using selrecs.Init fixes this.
        
    Set selRecords = New SelectedRecords
    'selRecords.Init Me, [ButtonName]    
</s>.Value
                Dim buttonClickCode = <s>    
'Private Sub [ButtonName]_Click()
'    {0}
'End Sub
</s>.Value
                Dim wasOpened As Boolean
                Dim reopenForm As Boolean
                Dim frm = CType(AccessHelper.GetAccessForm(Me.DocumentCreationWizard.ObjectName, wasOpened), Microsoft.Office.Interop.Access.Form)
                ' A form in Form view is closed and fetched again, and reopenForm makes it open
                ' again in normal view at the end.
                If frm.CurrentView = Microsoft.Office.Interop.Access.AcCurrentView.acCurViewFormBrowse Then
                    reopenForm = True
                    AccessHelper.CloseForm(Me.DocumentCreationWizard.ObjectName)
                    frm = CType(AccessHelper.GetAccessForm(Me.DocumentCreationWizard.ObjectName, wasOpened), Microsoft.Office.Interop.Access.Form)
                End If
                Threading.Thread.Sleep(100)
                ' Setting HasModule creates the form's class module when it has none, so
                ' frm.Module can be read.
                If Not frm.HasModule Then
                    frm.HasModule = True
                End If
                Dim mdl As Microsoft.Office.Interop.Access.Module = frm.Module
                ' Only the declaration section is searched, and nothing is inserted when the
                ' declaration already exists, so repeated runs do not duplicate the load, close
                ' and click code.
                If Not mdl.Lines(1, mdl.CountOfDeclarationLines).Contains("Private selRecords As SelectedRecords") Then
                    Dim lineNumber = mdl.CountOfDeclarationLines + 1
                    mdl.InsertLines(lineNumber, "Private selRecords As SelectedRecords")
                    Try
                        ' ProcBodyLine throws when the procedure does not exist. The catch then
                        ' creates the Form_Load event procedure and reads its line again.
                        lineNumber = mdl.ProcBodyLine("Form_Load", vbext_ProcKind.vbext_pk_Proc)
                    Catch
                        mdl.CreateEventProc("Load", "Form")
                        lineNumber = mdl.ProcBodyLine("Form_Load", vbext_ProcKind.vbext_pk_Proc)
                    End Try
                    ' Inserting at the body line plus one places the code right after the Sub
                    ' header, so the setup runs first in Form_Load.
                    mdl.InsertLines(lineNumber + 1, formLoadCode)
                    Try
                        lineNumber = mdl.ProcBodyLine("Form_Close", vbext_ProcKind.vbext_pk_Proc)
                    Catch
                        mdl.CreateEventProc("Close", "Form")
                        lineNumber = mdl.ProcBodyLine("Form_Close", vbext_ProcKind.vbext_pk_Proc)
                    End Try
                    mdl.InsertLines(lineNumber + 1, vbTab & "Set selRecords = Nothing")
                    lineNumber = mdl.CountOfLines
                    ' The click handler goes after the module's last line, with the generated
                    ' procedure's name placed into its commented-out call.
                    mdl.InsertLines(lineNumber + 1, String.Format(buttonClickCode, ProcedureName))
                    AccessHelper.Application.DoCmd.Save(Microsoft.Office.Interop.Access.AcObjectType.acForm, Me.DocumentCreationWizard.ObjectName)
                End If
                ' A form that GetAccessForm had to open is closed again so the database is left as
                ' it was found.
                If wasOpened Then
                    AccessHelper.CloseForm(Me.DocumentCreationWizard.ObjectName)
                End If
                If reopenForm Then
                    AccessHelper.Application.DoCmd.OpenForm(Me.DocumentCreationWizard.ObjectName, Microsoft.Office.Interop.Access.AcFormView.acNormal)
                End If
            Catch ex As Exception
                Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
            End Try
        End If
        ' The lines still hold the "{0}" from CommonCode, so the test generator receives the code
        ' before the procedure name is filled in.
        Dim code = String.Join(Environment.NewLine, procLines)
        If Not Me.DocumentCreationWizard.IsPreview AndAlso AppSettings.GenerateUnitTests Then
            Dim t = New TestGenerator(Me.DocumentCreationWizard, code, ProcedureName)
        End If
        ' Fills in the procedure name. Any other literal brace in the generated lines must already
        ' be doubled, or String.Format throws.
        code = String.Format(code, ProcedureName)
        Dim cpnt As Microsoft.Vbe.Interop.VBComponent = Nothing
        Dim cmod As Microsoft.Vbe.Interop.CodeModule = Nothing
        Try
            ' Reuses the target module when it exists and otherwise adds a new standard module
            ' with that name.
            If Not AccessHelper.StandardModules.Contains(Me.DocumentCreationWizard.ModuleName) Then
                cpnt = AccessHelper.Application.VBE.ActiveVBProject.VBComponents.Add(Microsoft.Vbe.Interop.vbext_ComponentType.vbext_ct_StdModule)
                cpnt.Name = Me.DocumentCreationWizard.ModuleName
            Else
                cpnt = AccessHelper.Application.VBE.ActiveVBProject.VBComponents.Item(Me.DocumentCreationWizard.ModuleName)
            End If
            cmod = cpnt.CodeModule
            If Not Me.DocumentCreationWizard.IsPreview Then
                UpdateProcedureAttributes()
            Else
                ' Appending it gives the previewed procedure its own FileExists to call.
                code = code & Environment.NewLine & FileExistsFunction
            End If

            Dim line = 1
            ' Rewrites the signature line of MakeFileNameWithSuffix so that its default Format
            ' argument is the wizard's Suffix. For a suffix of _v2 the line becomes ... Optional
            ' Format As String = "_v2") As String. The existing line is trimmed before comparing,
            ' so indentation alone does not cause a rewrite.
            If Not Me.DocumentCreationWizard.OverwriteExistingFile AndAlso Me.DocumentCreationWizard.AddSuffix Then
                Dim helpersComponent = AccessHelper.Application.VBE.ActiveVBProject.VBComponents.Item("DocumentCreationHelpers")
                Dim newFormat = String.Format("Public Function MakeFileNameWithSuffix(FullFileName As String, Optional Format As String = ""{0}"") As String", Me.DocumentCreationWizard.Suffix)
                line = helpersComponent.CodeModule.ProcBodyLine("MakeFileNameWithSuffix", vbext_ProcKind.vbext_pk_Proc)
                Dim curr = helpersComponent.CodeModule.Lines(line, 1).Trim
                If Not newFormat.Equals(curr) Then
                    helpersComponent.CodeModule.ReplaceLine(line, newFormat)
                End If
            End If
            ' Inserting after the declarations puts the new procedure ahead of any existing
            ' procedures in the module.
            line = cmod.CountOfDeclarationLines + 1
            cmod.InsertLines(line, code)
            ' This line is used only to place the cursor when the VBE is opened.
            line = cmod.ProcBodyLine(ProcedureName, vbext_ProcKind.vbext_pk_Proc)
            If Not Me.DocumentCreationWizard.IsPreview Then
                AccessHelper.Application.DoCmd.Save(Microsoft.Office.Interop.Access.AcObjectType.acModule, cpnt.Name)
                AccessHelper.Application.Run(ProcedureAttributes, True) 'checks the attributes
            End If
            If CreateMacro Then
                AccessHelper.CreateRunCodeMacro(FriendlyName, ProcedureName)
            End If
            If Me.DocumentCreationWizard.OpenVBE Then
                cmod.CodePane.SetSelection(line, 1, line, 1)
                cmod.CodePane.Show()
            End If
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
        Finally
            ' The VBComponent and CodeModule COM references are released whether or not insertion
            ' succeeded.
            If cmod IsNot Nothing Then Helper.MarshalReleaseComObject(cmod)
            If cpnt IsNot Nothing Then Helper.MarshalReleaseComObject(cpnt)
        End Try
    End Sub

    ''' <summary>
    ''' Emits the HandleExit cleanup, the error-handling block and End Function. CommonCode's GoTo
    ''' HandleExit jumps depend on the label emitted here.
    ''' </summary>
    Friend Function EndPartOfCode() As List(Of String)
        Dim Code As New List(Of String)

        Code.Add("HandleExit:")
        ' Errors are ignored during cleanup so that a failed release cannot re-enter the handler.
        Code.Add(vbTab & "On Error Resume Next")
        ' If the application holds any documents it is shown and activated; if it holds none it is
        ' quit so no empty instance remains. Outlook is only released.
        If Not String.IsNullOrEmpty(Me.DestApp.AppVarName) Then
            If Not TypeOf (Me.DestApp) Is DestAppOutlook Then
                Code.Add(vbTab & "If Not " & DestApp.AppVarName & " Is Nothing Then")
                Code.Add(New String(vbTab, 2) & "If " & DestApp.AppVarName & "." & DestApp.DocumentsCollectionName & ".Count > 0 Then")
                Code.Add(New String(vbTab, 3) & DestApp.AppVarName & ".Visible = True")
                Code.Add(DestApp.ActivateCodeLine(3))
                Code.Add(New String(vbTab, 2) & "Else")
                Code.Add(New String(vbTab, 3) & DestApp.AppVarName & ".Quit")
                Code.Add(New String(vbTab, 2) & "End If")
                Code.Add(vbTab & "End If")
            End If

            Code.Add(vbTab & "Set " & DestApp.AppVarName & " = Nothing")
        End If
        If Not String.IsNullOrEmpty(Me.DestApp.DocumentVarName) AndAlso Not TypeOf (Me.DestApp) Is DestAppOutlook Then
            Code.Add(vbTab & "Set " & DestApp.DocumentVarName & " = Nothing")
        End If
        If Not String.IsNullOrEmpty(Me.DestApp.FillerVarName) Then
            Code.Add(vbTab & "Set " & DestApp.FillerVarName & " = Nothing")
        End If
        If Me.DocumentCreationWizard.UseDatasheet Then
            Code.Add(vbTab & "Set frm = Nothing")
        End If

        Code.Add(vbTab & "Exit Function")
        ' These flags must be set before CreateCode, which builds the handler from them. Each flag
        ' is derived from the saving, datasheet, Word and Outlook options.
        Me.ErrorHandlingCoder.HandleError5152 = (Me.DocumentCreationWizard.SaveCreatedDocument AndAlso
            Not UseBuiltInSaveAsDialog)
        Me.ErrorHandlingCoder.HandleError3021 = Me.DocumentCreationWizard.UseDatasheet
        Me.ErrorHandlingCoder.HandleError5356 = (Me.DocumentCreationWizard.SaveCreatedDocument AndAlso
            TypeOf (Me.DocumentCreationWizard.DestinationApplication) Is DestAppWord)
        Me.ErrorHandlingCoder.HandleErrorOutlookNotRecognizeNames = TypeOf (Me.DocumentCreationWizard.DestinationApplication) Is DestAppOutlook
        Me.ErrorHandlingCoder.SingleRecord = (Me.Records = ProcessRecord.Current)
        Me.ErrorHandlingCoder.IsPreview = Me.DocumentCreationWizard.IsPreview
        Code.AddRange(Me.ErrorHandlingCoder.CreateCode)

        Code.Add("End Function")

        Return Code
    End Function

    ''' <summary>
    ''' Records the procedure in DocumentCreationAttributes as one VBA line that fills ite(1) to
    ''' ite(12) and adds it to col. The new line goes right after the "Dim ite(1 To" declaration, so
    ''' the newest entry comes first.
    ''' </summary>
    Private Sub UpdateProcedureAttributes()
        Try
            Dim codeMod = AccessHelper.Application.VBE.ActiveVBProject.
                 VBComponents.Item("DocumentCreationAttributes").CodeModule
            If codeMod IsNot Nothing Then
                ' Quoted slots hold strings. ite(3) is a bare Access constant such as acForm, and
                ' ite(5) and ite(11) are bare True or False. ite(7) receives the ProcessRecord
                ' member name, for example "Selected".
                Dim strLine = "ite(1) = ""{0}"": ite(2) = ""{1}"": ite(3) = {2}: ite(4) = ""{3}"": ite(5) = {4}: " &
                    "ite(6) = ""{5}"": ite(7) = ""{6}"": ite(8) = ""{7}"": ite(9) = ""{8}"": ite(10) = ""{9}"": " &
                    "ite(11) = {10}: ite(12) = ""{11}"": col.Add ite"
                Dim versionRestriction = String.Empty
                Dim manySuffixes = "All"
                ' The user name comes from the environment, and the date uses the invariant
                ' culture so its slashes do not change with locale.
                Dim attributesCodeLine = String.Format(strLine, ProcedureName, FriendlyName,
                    "ac" & ObjectTypeName, Me.DocumentCreationWizard.ObjectName,
                    If(Me.DocumentCreationWizard.UseDatasheet, "True", "False"),
                    Me.DocumentCreationWizard.DestinationApplication.Name,
                    Records, Environ("UserName"),
                    Date.Now.ToString("MM/dd/yy", CultureInfo.InvariantCulture), manySuffixes,
                    (If(Me.DocumentCreationWizard.SaveCreatedDocument, "True", "False")), versionRestriction)

                Dim line As Integer
                ' The search runs from the procedure's body line to that line plus its line count.
                ' If no "Dim ite(1 To" line is found, nothing is inserted and no error is raised.
                Dim maxLine = (codeMod.ProcBodyLine(ProcedureAttributes, vbext_ProcKind.vbext_pk_Proc) +
                                codeMod.ProcCountLines(ProcedureAttributes, vbext_ProcKind.vbext_pk_Proc))
                For line = (codeMod.ProcBodyLine(ProcedureAttributes, vbext_ProcKind.vbext_pk_Proc)) To maxLine
                    If codeMod.Lines(line, 1).Trim.StartsWith("Dim ite(1 To ") Then
                        codeMod.InsertLines(line + 1, New String(vbTab, 2) & attributesCodeLine)
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
        End Try
    End Sub

End Class
