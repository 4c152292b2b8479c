' Builds, as a list of text lines, a VBA procedure that loops over a recordset and makes one
' document per record in the chosen destination application. The wizard settings decide where the
' records come from: a table or query opened on CurrentDb, or a datasheet form's RecordsetClone.
' They also decide whether progress lines are added and whether each document is saved or mailed.
' Lines come from CommonCode, the destination application object, ControlCodeLines for each
' element, DocumentSaveAs and the progress coder, and EndPartOfCode closes the procedure before
' PostCreateCode gets the full list. The tab depth of each line follows the VBA nesting:
' procedure, With rs, the Do loop, and With frm for datasheets.
Imports System.IO

Class AllDocumentsProcessCreator
    Inherits DocumentProcessCreatorCore

    ''' <summary>
    ''' Returns True once the list has been passed to PostCreateCode; any exception while building
    ''' it is reported and gives False.
    ''' </summary>
    Friend Overrides Function CreateCode() As Boolean
        DestApp = Me.DocumentCreationWizard.DestinationApplication
        'some initialization
        Records = ProcessRecord.All
        ' Progress lines are only planned when no Save As dialog is used.
        UseProgress = Not Me.DocumentCreationWizard.UseSaveAsDialog
        If UseProgress Then
            ProgressCoder = New ProgressCoder With {.SaveCreatedDocument = Me.DocumentCreationWizard.SaveCreatedDocument, .SetCounter = True}
        End If
        ' When a progress coder exists, its UseProgressAllowed has the final say, so UseProgress
        ' can turn False here.
        If ProgressCoder IsNot Nothing Then
            UseProgress = ProgressCoder.UseProgressAllowed
        End If
        Try
            Dim UsesHyperLink As Boolean = Me.DocumentCreationWizard.Elements.Where(Function(c) c.IsHyperLink()).Any()
            Dim code As List(Of String) = CommonCode()

            code.AddRange(Me.DestApp.CreateAppCodeLines(ProcedureName))
            ' The visibility line is added only when a Save As dialog is used and the destination
            ' has an application variable name.
            If Me.DocumentCreationWizard.UseSaveAsDialog AndAlso Not String.IsNullOrEmpty(Me.DestApp.AppVarName) Then
                code.Add(vbTab & Me.DestApp.AppVarName & ".Visible = True")
            End If

            Dim indent As Integer = 1
            ' Without a datasheet the records come from opening cstrObjectName on CurrentDb. With
            ' one, rs2 and intRow are declared only when some element has columns, and "rs2" is
            ' the name passed to ControlCodeLines below.
            If Not Me.DocumentCreationWizard.UseDatasheet Then
                code.Add(vbTab & "Dim rs As DAO.Recordset")
                code.Add(vbTab & "Dim db As DataBase: Set db = CurrentDb")
                code.Add(vbTab & "Set rs = db.OpenRecordset(cstrObjectName)")
            Else
                code.Add(vbTab & "Dim rs As Recordset")
                code.Add(StrDup(indent, vbTab) & "Set rs = frm.RecordsetClone")
                If Me.DocumentCreationWizard.Elements.Where(Function(c) (c.Columns.Count > 0)).Any() Then
                    code.Add(StrDup(indent, vbTab) & "Dim rs2 As Recordset")
                    code.Add(StrDup(indent, vbTab) & "Dim intRow As Integer")
                End If
            End If
            code.Add(StrDup(indent, vbTab) & "With rs")
            indent += 1
            ' MoveLast forces DAO to load every record, so RecordCount is complete before the
            ' progress lines use it. MoveFirst then returns to the start of the loop. An empty
            ' recordset has no record to move to, and the loop then makes no document.
            code.Add(StrDup(indent, vbTab) & "If .RecordCount <> 0 Then")
            code.Add(StrDup(indent + 1, vbTab) & ".MoveLast")
            code.Add(StrDup(indent + 1, vbTab) & ".MoveFirst")
            code.Add(StrDup(indent, vbTab) & "End If")
            If UseProgress Then
                code.AddRange(ProgressCoder.InitLines(indent))
            End If
            code.Add(StrDup(indent, vbTab) & "Do Until .EOF")
            indent += 1
            If UseProgress Then
                code.Add(ProgressCoder.CancelLine(indent))
            End If
            code.Add(Me.DestApp.SetDocCodeLine(indent))
            If Me.DocumentCreationWizard.UseDatasheet Then
                ' Moving the form's bookmark to the loop record makes the With frm block read that
                ' same row.
                code.Add(StrDup(indent, vbTab) & "frm.Bookmark = .Bookmark")
                code.Add(StrDup(indent, vbTab) & "With frm")
                indent += 1
            End If
            ' The fill template is built once and reused for every element.
            Dim line As String = DestApp.FillElementLine(Me.DocumentCreationWizard.UseDatasheet)
            code.Add(DestApp.SetFillerCodeLine(indent))
            For Each el As AccessControl In Me.DocumentCreationWizard.Elements
                code.AddRange(ControlCodeLines(el, indent, line, DestApp, "rs2"))
            Next
            code.AddRange(DestApp.UpdateFieldsCodeLine(indent))
            ' For a datasheet, AtMostOnce stays True when saving is off, or when saving uses the
            ' dialog with no folder, no file name, a save type at index 0 and overwrite on. Then
            ' With frm and any Outlook mail lines close before the save code; otherwise they close
            ' after it at fixed depths 4 and 3.
            Dim AtMostOnce As Boolean = True
            If Me.DocumentCreationWizard.UseDatasheet Then
                If Me.DocumentCreationWizard.SaveCreatedDocument Then
                    If Not Me.DocumentCreationWizard.UseSaveAsDialog OrElse
                      Not String.IsNullOrEmpty(Me.DocumentCreationWizard.Folder) OrElse
                      Not String.IsNullOrEmpty(Me.DocumentCreationWizard.FileName) OrElse
                      Me.DocumentCreationWizard.SaveAsType Is Nothing OrElse Me.DocumentCreationWizard.SaveAsType.Index <> 0 OrElse
                      Not Me.DocumentCreationWizard.OverwriteExistingFile Then
                        AtMostOnce = False
                    End If
                End If
                If AtMostOnce Then
                    If TypeOf Me.DocumentCreationWizard.DestinationApplication Is DestAppOutlook Then
                        code.AddRange(CType(Me.DocumentCreationWizard.DestinationApplication, DestAppOutlook).CreateMailCodeLines(indent, Me))
                    End If
                    indent -= 1
                    code.Add(StrDup(indent, vbTab) & "End With")
                End If
            End If

            ' Unsaved HTML output is redirected to the temp folder as "Page" with suffix "#" and
            ' no dialog, so the save code below still writes a file. The values are wrapped in
            ' quotes because they go into VBA as string literals, and these changes stay on the
            ' wizard object.
            If TypeOf Me.DocumentCreationWizard.DestinationApplication Is DestAppHTML AndAlso Not Me.DocumentCreationWizard.SaveCreatedDocument Then
                Me.DocumentCreationWizard.Folder = """" & Path.GetTempPath.TrimEnd(New Char() {"\"c}) & """"
                Me.DocumentCreationWizard.FileName = """Page"""
                Me.DocumentCreationWizard.AddSuffix = True
                Me.DocumentCreationWizard.Suffix = "#"
                Me.DocumentCreationWizard.UseSaveAsDialog = False
                Me.DocumentCreationWizard.SaveCreatedDocument = True
            End If

            If Me.DocumentCreationWizard.SaveCreatedDocument Then
                Dim saveCodeCreator As DocumentSaveAs = New DocumentSaveAs With {
                    .DocumentCreationWizard = Me.DocumentCreationWizard,
                    .CurrentIndent = indent
                }
                If TypeOf Me.DocumentCreationWizard.DestinationApplication Is DestAppHTML Then
                    ' HTML pages keep the extension of their template file.
                    saveCodeCreator.Extension = Path.GetExtension(DocumentCreationWizard.TemplateFile)
                End If
                code.AddRange(saveCodeCreator.CreateCode(Me))
                If Me.DocumentCreationWizard.UseDatasheet AndAlso Not AtMostOnce Then
                    If TypeOf Me.DocumentCreationWizard.DestinationApplication Is DestAppOutlook Then
                        code.AddRange(CType(Me.DocumentCreationWizard.DestinationApplication, DestAppOutlook).CreateMailCodeLines(4, Me))
                    End If
                    code.Add(StrDup(3, vbTab) & "End With")
                End If
            End If
            If Not Me.DocumentCreationWizard.UseDatasheet Then
                If TypeOf Me.DocumentCreationWizard.DestinationApplication Is DestAppOutlook Then
                    code.AddRange(CType(Me.DocumentCreationWizard.DestinationApplication, DestAppOutlook).CreateMailCodeLines(3, Me))
                End If
            End If
            ' The loop body is always at depth 3 here (procedure 1, With rs 2, Do 3), and a
            ' datasheet's With frm is closed by this point, so literal depths are used instead of
            ' indent.
            If UseProgress Then
                code.AddRange(ProgressCoder.UpdateLines(3))
            End If
            code.Add(StrDup(3, vbTab) & ".MoveNext")
            code.Add(StrDup(2, vbTab) & "Loop")
            code.Add(StrDup(2, vbTab) & ".Close")
            code.Add(StrDup(1, vbTab) & "End With")
            code.Add(StrDup(1, vbTab) & "Set rs = Nothing")
            code.AddRange(EndPartOfCode())
            PostCreateCode(code)
        Catch ex As Exception
            Call Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
            Return False
        End Try
        Return True
    End Function

End Class
