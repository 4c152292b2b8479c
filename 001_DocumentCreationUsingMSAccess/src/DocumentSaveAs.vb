' Generates the VBA lines that save the document a generated macro has filled. It works from the
' settings on DocumentCreationWizard and from the destination application held by the creator
' passed to CreateCode. CreateCode first works out the extension, folder and file name. It then
' emits one of two things: a short block that leaves naming to the application's own Save, or
' declarations that build strFullFileName followed by optional Save As dialogs from
' OpenFileDialog, an existing-file check and the save or export call. DocumentCreationWizard must
' be set before CreateCode runs, and the emitted lines rely on HandleError and HandleExit labels
' and helper routines such as FileExists and CreateFolder in the surrounding macro.
Imports System.IO
Friend Class DocumentSaveAs
    Friend Property DocumentCreationWizard As DocumentCreationWizard
    ''' <summary>
    ''' Number of tabs placed before each emitted line; nested lines add one to three more tabs to
    ''' it.
    ''' </summary>
    Friend Property CurrentIndent As Integer = 1
    ''' <summary>
    ''' Extension with its leading dot, such as ".docx"; when empty, CreateCode fills it from the
    ''' wizard's save type and keeps it for later calls.
    ''' </summary>
    Friend Property Extension As String = Nothing
    Private _creator As DocumentProcessCreatorCore = Nothing
    ''' <summary>
    ''' Set by the first OpenFileDialog call so that Dim fileSaveAsDialog is emitted once per
    ''' instance, although one CreateCode run can emit up to two dialogs.
    ''' </summary>
    Private _fileSaveAsDialogDeclared As Boolean

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Returns the save block as VBA lines. The creator supplies the destination application's
    ''' variable names and code lines. Its error coder and its UseBuiltInSaveAsDialog flag are set
    ''' as side effects. Some lines keep a literal {0} that this method does not fill.
    ''' </summary>
    Friend Function CreateCode(ByRef creator As DocumentProcessCreatorCore) As List(Of String)
        Dim lstCode As New List(Of String)
        Dim App As String = creator.DestApp.AppVarName
        If String.IsNullOrEmpty(Extension) Then
            ' Takes the first pattern of the comma list and drops its asterisk, so "*.docx,*.doc"
            ' gives ".docx".
            Extension = DocumentCreationWizard.SaveAsType.Extensions.Split(","c)(0).TrimStart("*"c)
        End If
        Dim CreatingFolder As Boolean
        Dim Folder As String = Nothing
        _creator = creator
        If Not String.IsNullOrEmpty(DocumentCreationWizard.Folder) Then
            Folder = DocumentCreationWizard.Folder
            ' A folder text containing "!", as a field reference like ![City] does, makes the
            ' macro create the folder first, and the error coder is told that folder creation is
            ' in play.
            CreatingFolder = Not String.IsNullOrEmpty(Folder) AndAlso Folder.Contains("!")
            creator.ErrorHandlingCoder.HandleErrorCreateFolder = CreatingFolder
        End If
        Dim FileName As String
        Dim OverwriteExistingFile As Boolean

        If Not String.IsNullOrEmpty(DocumentCreationWizard.FileName) Then
            ' A file name given in the wizard is emitted verbatim as a VBA expression and is not
            ' probed on disk.
            FileName = DocumentCreationWizard.FileName
        Else
            ' Without a name, the template's base name is used and made unique against files
            ' already on disk.
            FileName = Path.GetFileNameWithoutExtension(DocumentCreationWizard.TemplateFile)
            Dim strFullFile As String = FileName & Extension
            ' Only a folder written as one string literal is a path here; an expression such as
            ' "D:\Letters" & "\" & ![City] is known only when the macro runs, and is not probed.
            Dim probeFolder As Boolean = String.IsNullOrEmpty(Folder) OrElse (Folder Like """*""" AndAlso Not Folder.Trim(""""c).Contains(""""))
            If Not String.IsNullOrEmpty(Folder) AndAlso probeFolder Then
                ' The folder is a VBA string literal, so its outer quotes are stripped to get a
                ' path for the existence check.
                strFullFile = Path.Combine(Folder.TrimStart(""""c).TrimEnd(""""c), strFullFile)
            End If
            Dim inc As Integer = 0
            ' Adds a counter until no file matches. With C:\Out\Letter.docx and
            ' C:\Out\Letter1.docx present, the loop stops at Letter2.docx. With no folder, the
            ' name is probed relative to the current directory.
            Do While probeFolder AndAlso File.Exists(strFullFile)
                inc += 1
                strFullFile = Path.Combine(Path.GetDirectoryName(strFullFile), FileName & inc.ToString & Extension)
            Loop
            ' The result is wrapped in quotes so it becomes a VBA string literal in the
            ' strFileName assignment.
            FileName = """" & Path.GetFileNameWithoutExtension(strFullFile) & """"
        End If
        ' Declared before either branch because the built-in Save path and the full-path path both
        ' use strFullFileName.
        lstCode.Add(New String(ControlChars.Tab, CurrentIndent) & "Dim strFullFileName As String")
        ' The application's own Save prompt chooses the file only when there is no folder, no file
        ' name and no filter index, and overwriting is allowed; the flag on the creator records
        ' that choice.
        If DocumentCreationWizard.UseSaveAsDialog AndAlso
                        Not String.IsNullOrEmpty(creator.DestApp.AppVarName) AndAlso
                        String.IsNullOrEmpty(DocumentCreationWizard.Folder) AndAlso
                        String.IsNullOrEmpty(DocumentCreationWizard.FileName) AndAlso
                        DocumentCreationWizard.FilterIndex = 0 AndAlso DocumentCreationWizard.OverwriteExistingFile Then
            creator.UseBuiltInSaveAsDialog = True
            ' Errors from the Save call are ignored. The Saved test below decides whether anything
            ' was written; the procedure's error handler is on again after it.
            lstCode.Add(New String(ControlChars.Tab, CurrentIndent) & "On Error Resume Next")
            lstCode.Add(New String(ControlChars.Tab, CurrentIndent) & creator.DestApp.AppVarName & ".Visible = True")
            lstCode.Add(New String(ControlChars.Tab, CurrentIndent) & creator.DestApp.DocumentVarName & ".Save")
            ' Testing Saved means a cancelled prompt records nothing and leaves the document open.
            lstCode.Add(New String(ControlChars.Tab, CurrentIndent) & "If " & creator.DestApp.DocumentVarName & ".Saved Then")
            lstCode.Add(New String(ControlChars.Tab, CurrentIndent + 1) & "strFullFileName = " & creator.DestApp.DocumentVarName & ".FullName")
            If creator.Records = DocumentProcessCreatorCore.ProcessRecord.Current Then
                ' Only the current-record mode writes the path back, into the {0} target left as a
                ' placeholder in the line.
                lstCode.Add(New String(ControlChars.Tab, CurrentIndent + 1) & "{0} = strFullFileName")
            End If
            If DocumentCreationWizard.RecordDocuments Then
                lstCode.Add(New String(ControlChars.Tab, CurrentIndent + 1) & "RecordDocument strFullFileName, strTemplateFile, ""{0}""")
            End If
            If DocumentCreationWizard.CloseDocumentAfterSaving Then
                lstCode.Add(New String(ControlChars.Tab, CurrentIndent + 1) & creator.DestApp.DocumentVarName & ".Close")
            End If
            lstCode.Add(New String(ControlChars.Tab, CurrentIndent) & "End If")
            lstCode.Add(New String(ControlChars.Tab, CurrentIndent) & "On Error GoTo HandleError")
            ' Returns early, so none of the constant, folder, dialog or existing-file lines below
            ' are emitted for this path.
            Return lstCode
        End If
        ' The generated constant holds the extension so that dialog results can be compared
        ' against it.
        lstCode.Add(New String(ControlChars.Tab, CurrentIndent) & "Const cstrExtension As String = """ & Extension & """")
        If Not String.IsNullOrEmpty(Folder) Then
            lstCode.Add(New String(ControlChars.Tab, CurrentIndent) & "Dim strFolder As String")
        End If
        lstCode.Add(New String(ControlChars.Tab, CurrentIndent) & "Dim strFileName As String")
        If Not String.IsNullOrEmpty(FileName) Then lstCode.Add(New String(ControlChars.Tab, CurrentIndent) & "strFileName = " & FileName)
        If Not String.IsNullOrEmpty(Folder) Then
            lstCode.Add(New String(ControlChars.Tab, CurrentIndent) & "strFolder = " & Folder)
            If CreatingFolder Then
                lstCode.Add(New String(ControlChars.Tab, CurrentIndent) & "CreateFolder strFolder")
            End If
            ' The parts are joined with a backslash at run time: strFolder "C:\Out" and
            ' strFileName "Letter" give C:\Out\Letter.docx for the extension .docx.
            lstCode.Add(New String(ControlChars.Tab, CurrentIndent) & "strFullFileName = strFolder & ""\"" & strFileName & cstrExtension")
        Else
            lstCode.Add(New String(ControlChars.Tab, CurrentIndent) & "strFullFileName = strFileName & cstrExtension")
        End If
        If DocumentCreationWizard.UseSaveAsDialog Then
            If Not String.IsNullOrEmpty(App) Then
                lstCode.Add(New String(ControlChars.Tab, CurrentIndent) & creator.DestApp.AppVarName & ".Visible = True")
            End If
            lstCode.AddRange(OpenFileDialog(App, CurrentIndent))
            ' An empty name after the dialog means it was cancelled, and the macro leaves through
            ' HandleExit without saving.
            lstCode.Add(New String(ControlChars.Tab, CurrentIndent) & "If Len(strFullFileName) = 0 Then")
            lstCode.Add(New String(ControlChars.Tab, CurrentIndent + 1) & "GoTo HandleExit")
            lstCode.Add(New String(ControlChars.Tab, CurrentIndent) & "End If")
        End If
        If Not DocumentCreationWizard.OverwriteExistingFile Then
            ' When the target exists, one remedy is emitted in this order of precedence: suffix,
            ' then asking to replace, then the dialog. With none of them set, the If block is
            ' empty.
            lstCode.Add(New String(ControlChars.Tab, CurrentIndent) & "If FileExists(strFullFileName) Then")
            If DocumentCreationWizard.AddSuffix Then
                lstCode.Add(New String(ControlChars.Tab, CurrentIndent + 1) & "strFullFileName = MakeFileNameWithSuffix(strFullFileName)")
            ElseIf DocumentCreationWizard.AllowReplacingExistingFile Then
                ' Yes leaves the name unchanged, No reopens the Save As dialog, and Cancel empties
                ' the name so the guard below skips saving.
                lstCode.Add(New String(ControlChars.Tab, CurrentIndent + 1) & "Select Case MsgBox(FileAlreadyExistsDoYouWantToReplace(strFullFileName), vbYesNoCancel)")
                lstCode.Add(New String(ControlChars.Tab, CurrentIndent + 1) & "Case vbNo")
                lstCode.AddRange(OpenFileDialog(App, CurrentIndent + 2))
                lstCode.Add(New String(ControlChars.Tab, CurrentIndent + 1) & "Case vbCancel")
                lstCode.Add(New String(ControlChars.Tab, CurrentIndent + 2) & "strFullFileName = """"")
                lstCode.Add(New String(ControlChars.Tab, CurrentIndent + 1) & "End Select")
            ElseIf DocumentCreationWizard.UseSaveAsDialogIfFileAlreadyExists Then
                lstCode.AddRange(OpenFileDialog(App, CurrentIndent + 1))
            End If
            lstCode.Add(New String(ControlChars.Tab, CurrentIndent) & "End If")
            ' The guard opened here is closed at the end. In this method, OverwriteExistingFile
            ' records that the guard is open, not whether overwriting is allowed.
            lstCode.Add(New String(ControlChars.Tab, CurrentIndent) & "If Len(strFullFileName) > 0 Then")
            OverwriteExistingFile = True
        End If
        Dim indent As Integer = 0
        ' Lines inside the guard get one extra tab.
        If OverwriteExistingFile Then
            indent = 1
        End If
        ' Non-native types are exported rather than saved, using an export line supplied by the
        ' destination application.
        If Not (DocumentCreationWizard.SaveAsType Is Nothing) AndAlso DocumentCreationWizard.SaveAsType.NonNativeType Then
            Dim s As String = creator.DestApp.ExportCodeLine(DocumentCreationWizard.SaveAsType.ExportType)
            If TypeOf DocumentCreationWizard.DestinationApplication Is DestAppPowerPoint Then
                ' The PowerPoint export line is used as it is, and the exported file is opened
                ' afterwards through the shell when requested.
                lstCode.Add(New String(ControlChars.Tab, CurrentIndent + indent) & s)
                If DocumentCreationWizard.OpenExportedDocument Then
                    lstCode.Add(New String(ControlChars.Tab, CurrentIndent + indent) & "Dim myShell As Object: Set myShell = CreateObject(""WScript.Shell"")")
                    ' Emits myShell.Run """" & strFullFileName & """", so the path reaches the
                    ' shell wrapped in double quotes and may contain spaces.
                    lstCode.Add(New String(ControlChars.Tab, CurrentIndent + indent) & "myShell.Run """""""" & strFullFileName & """"""""")
                    lstCode.Add(New String(ControlChars.Tab, CurrentIndent + indent) & "Set myShell = Nothing")
                End If
            Else
                If DocumentCreationWizard.OpenExportedDocument Then
                    ' For other applications the export line has a {0} slot that receives whether
                    ' to open the exported file.
                    s = String.Format(s, "True")
                Else
                    s = String.Format(s, "False")
                End If
                lstCode.Add(New String(ControlChars.Tab, CurrentIndent + indent) & s)
            End If
            If DocumentCreationWizard.CloseIntermediate Then
                ' Closes the intermediate document, passing the negation of DeleteIntermediate to
                ' the destination's close lines.
                lstCode.AddRange(creator.DestApp.CloseDocumentLines(CurrentIndent + indent, Not DocumentCreationWizard.DeleteIntermediate))
            End If
        Else
            ' Added HTML saving
            If TypeOf (DocumentCreationWizard.DestinationApplication) Is DestAppHTML Then
                ' HTML output is saved through the filler variable rather than through a document
                ' variable.
                lstCode.Add(New String(ControlChars.Tab, CurrentIndent + indent) & DocumentCreationWizard.DestinationApplication.FillerVarName & ".SaveAs strFullFileName")
                ' When the document is not closed after saving, the saved file is launched: a
                ' preview goes to the shell's default handler, otherwise the file opens in the
                ' configured HTML editor.
                If Not DocumentCreationWizard.CloseDocumentAfterSaving Then
                    lstCode.Add(New String(ControlChars.Tab, CurrentIndent + indent) & "Dim myShell As Object: Set myShell = CreateObject(""WScript.Shell"")")
                    If DocumentCreationWizard.IsPreview Then
                        lstCode.Add(New String(ControlChars.Tab, CurrentIndent + indent) & "myShell.Run """""""" & strFullFileName & """"""""")
                    Else
                        lstCode.Add(New String(ControlChars.Tab, CurrentIndent + indent) & "Const HtmlEditor As String =""" & CType(creator.DocumentCreationWizard.DestinationApplication, DestAppHTML).HTMLEditor & """")
                        ' Emits a command of the form "editor" "file", with both paths in quotes
                        ' and the editor path held as a constant in the macro.
                        lstCode.Add(New String(ControlChars.Tab, CurrentIndent + indent) & "myShell.Run """""""" & HtmlEditor & """""" """""" & strFullFileName & """"""""")
                    End If
                    lstCode.Add(New String(ControlChars.Tab, CurrentIndent + indent) & "Set myShell = Nothing")
                End If
            Else
                Dim blnAddRecordDocuments As Boolean = (creator.Records = DocumentProcessCreatorCore.ProcessRecord.Current)
                ' SaveAsCodeLine returns a whole line including its own indentation; the flag
                ' tells it whether the current record is being processed.
                lstCode.Add(creator.DestApp.SaveAsCodeLine(CurrentIndent + indent, DocumentCreationWizard.SaveAsType.Type, blnAddRecordDocuments))
                ' Marking the document as saved keeps a later Close from prompting about unsaved
                ' changes.
                lstCode.Add(New String(ControlChars.Tab, CurrentIndent + indent) & creator.DestApp.DocumentVarName & ".Saved = True")
                If DocumentCreationWizard.CloseDocumentAfterSaving Then
                    lstCode.Add(New String(ControlChars.Tab, CurrentIndent + indent) & creator.DestApp.DocumentVarName & ".Close")
                End If
            End If
        End If
        ' Emitted after any of the three kinds of save, still inside the guard when it is open.
        If creator.Records = DocumentProcessCreatorCore.ProcessRecord.Current Then
            lstCode.Add(New String(ControlChars.Tab, CurrentIndent + indent) & "{0} = strFullFileName")
        End If
        If DocumentCreationWizard.RecordDocuments Then
            lstCode.Add(New String(ControlChars.Tab, CurrentIndent + indent) & "RecordDocument strFullFileName, strTemplateFile, ""{0}""")
        End If

        ' Closes the guard opened for the existing-file check.
        If OverwriteExistingFile Then
            lstCode.Add(New String(ControlChars.Tab, CurrentIndent) & "End If")
        End If
        Return lstCode

    End Function

    ''' <summary>
    ''' Emits a Save As FileDialog (type 2, msoFileDialogSaveAs) that starts at strFullFileName.
    ''' With an application variable the call is qualified by it; without one it is unqualified.
    ''' The dialog variable is declared by the first dialog of the procedure only.
    ''' </summary>
    Private Function OpenFileDialog(app As String, currentIndent As Integer) As List(Of String)

        Dim lstCode As New List(Of String)
        If Not String.IsNullOrEmpty(app) Then
            app &= "."
        End If
        With lstCode
            If Not _fileSaveAsDialogDeclared Then .Add(New String(ControlChars.Tab, currentIndent) & "Dim fileSaveAsDialog As Object")
            _fileSaveAsDialogDeclared = True
            .Add(New String(ControlChars.Tab, currentIndent) & String.Format("Set fileSaveAsDialog = {0}FileDialog(2)", app))
            .Add(New String(ControlChars.Tab, currentIndent) & "With fileSaveAsDialog")
            .Add(New String(ControlChars.Tab, currentIndent + 1) & ".InitialFileName = strFullFileName")
            ' FilterIndex is set only when it is positive; otherwise the dialog keeps its default
            ' filter.
            If DocumentCreationWizard.FilterIndex > 0 Then
                .Add(New String(ControlChars.Tab, currentIndent + 1) & ".FilterIndex = " & DocumentCreationWizard.FilterIndex.ToString)
            End If
            .Add(New String(ControlChars.Tab, currentIndent + 1) & "If .Show Then")
            .Add(New String(ControlChars.Tab, currentIndent + 2) & "strFullFileName = .SelectedItems(1)")
            ' Appends cstrExtension unless a dot followed by the chosen name's extension equals
            ' it, so the saved name ends with the expected extension.
            .Add(New String(ControlChars.Tab, currentIndent + 2) & "If (""."" & GetExtensionName(strFullFileName)) <> cstrExtension Then")
            .Add(New String(ControlChars.Tab, currentIndent + 3) & "strFullFileName = strFullFileName & cstrExtension")
            .Add(New String(ControlChars.Tab, currentIndent + 2) & "End If")
            .Add(New String(ControlChars.Tab, currentIndent + 1) & "Else")
            ' Cancelling empties the name, and the callers test Len(strFullFileName) for this.
            .Add(New String(ControlChars.Tab, currentIndent + 2) & "strFullFileName = """"")
            .Add(New String(ControlChars.Tab, currentIndent + 1) & "End If")
            .Add(New String(ControlChars.Tab, currentIndent) & "End With")
        End With
        Return lstCode
    End Function
End Class
