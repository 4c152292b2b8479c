''' <summary>
''' Creates the code for creating and filling a document
''' for each selected record.
''' </summary>
Friend Class SelectedDocumentsProcessCreator
    Inherits DocumentProcessCreatorCore

    Friend Overrides Function CreateCode() As Boolean
        Me.DestApp = Me.DocumentCreationWizard.DestinationApplication
        ' The Selected mode is set before any lines are generated, and nothing in this method
        ' changes it afterwards.
        Records = ProcessRecord.Selected
        If UseProgress Then
            Me.ProgressCoder = New ProgressCoder() With {
                .SaveCreatedDocument = Me.DocumentCreationWizard.SaveCreatedDocument}
        End If
        ' ProgressCoder exists only if progress was requested. Its UseProgressAllowed value can
        ' then switch progress off, so every later UseProgress check also means ProgressCoder is
        ' not Nothing.
        If Me.ProgressCoder IsNot Nothing Then
            UseProgress = Me.ProgressCoder.UseProgressAllowed
        End If
        Try
            If Me.DocumentCreationWizard.Elements.Any(Function(c) c.ControlType = 112) Then
            End If
            ' CommonCode supplies the opening lines of the generated procedure. Everything after
            ' this point is appended in the order it should appear in the VBA text.
            Dim rows As List(Of String) = CommonCode()
            rows.AddRange(Me.DestApp.CreateAppCodeLines(ProcedureName))
            ' With a Save As dialog, the generated code first makes the application visible. This
            ' is skipped for destinations with an empty AppVarName, since there is no variable to
            ' reference.
            If Me.DocumentCreationWizard.UseSaveAsDialog AndAlso Not String.IsNullOrEmpty(Me.DestApp.AppVarName) Then
                rows.Add(vbTab & Me.DestApp.AppVarName & ".Visible = True")
            End If
            ' The rs and intRow declarations are emitted only when some element has columns. This
            ' matches the "rs" name that every ControlCodeLines call below receives.
            If Me.DocumentCreationWizard.Elements.Any(Function(c) c.Columns.Count > 0) Then
                rows.Add(New String(vbTab, 1) & "Dim rs As Recordset")
                rows.Add(New String(vbTab, 1) & "Dim intRow As Integer")
            End If
            rows.Add(New String(vbTab, 1) & "With frm")
            ' The generated VBA reads the form's SelHeight, the number of selected rows. Zero is
            ' treated as a single record, so iRecords is never 0. For example, three selected rows
            ' give iRecords = 3 and three loop passes. Setting SelHeight to 1 then shrinks the
            ' selection to one row before the loop starts.
            rows.Add(New String(vbTab, 2) & "Dim iSelHeight As Integer: iSelHeight = .SelHeight")
            rows.Add(New String(vbTab, 2) & "Dim iRecords  As Integer: iRecords = iSelHeight")
            rows.Add(New String(vbTab, 2) & "If iRecords = 0 Then iRecords = 1")
            rows.Add(New String(vbTab, 2) & ".SelHeight = 1")
            rows.Add(New String(vbTab, 2) & "Dim i As Integer")
            If UseProgress Then
                rows.AddRange(Me.ProgressCoder.InitLines(2))
            End If
            ' Everything emitted from here until "Next i" runs once per record, so it uses an
            ' indent of 3 (inside both With and For).
            rows.Add(New String(vbTab, 2) & "For i = 1 To iRecords")
            If UseProgress Then
                rows.Add(Me.ProgressCoder.CancelLine(3))
            End If
            ' A new document is set up on every pass, so each record gets its own document.
            rows.Add(Me.DestApp.SetDocCodeLine(3))
            ' The first pass uses the form's current record. Each later pass copies the form
            ' bookmark into RecordsetClone, moves the clone one row on, and copies the bookmark
            ' back, which advances the form itself. For example, with iRecords = 3 the form moves
            ' twice.
            rows.Add(New String(vbTab, 3) & "If i > 1 Then")
            rows.Add(New String(vbTab, 4) & ".RecordsetClone.Bookmark = .Bookmark")
            rows.Add(New String(vbTab, 4) & ".RecordsetClone.MoveNext")
            rows.Add(New String(vbTab, 4) & ".Bookmark = .RecordsetClone.Bookmark")
            rows.Add(New String(vbTab, 3) & "End If")
            ' The filler text depends on whether the datasheet is used. The same value is passed
            ' to the code lines of every element.
            Dim filler As String = Me.DestApp.FillElementLine(Me.DocumentCreationWizard.UseDatasheet)
            rows.Add(Me.DestApp.SetFillerCodeLine(3))
            For Each element In Me.DocumentCreationWizard.Elements
                rows.AddRange(ControlCodeLines(element, 3, filler, Me.DestApp, "rs"))
            Next
            rows.AddRange(Me.DestApp.UpdateFieldsCodeLine(3))
            ' An HTML page that is not meant to be kept is still saved. This overwrites the
            ' wizard's own settings: a quoted temp folder with its trailing backslash removed, the
            ' name "Page", and the suffix "#". Any later reader of the wizard sees these values,
            ' not the user's.
            If TypeOf Me.DocumentCreationWizard.DestinationApplication Is DestAppHTML Then
                If Not Me.DocumentCreationWizard.SaveCreatedDocument Then
                    Me.DocumentCreationWizard.Folder = """" & System.IO.Path.GetTempPath.TrimEnd("\"c) & """"
                    Me.DocumentCreationWizard.FileName = """Page"""
                    Me.DocumentCreationWizard.AddSuffix = True
                    Me.DocumentCreationWizard.Suffix = "#"
                    Me.DocumentCreationWizard.UseSaveAsDialog = False
                    Me.DocumentCreationWizard.SaveCreatedDocument = True
                End If
            End If
            ' Save code is placed inside the loop at indent 3, so every record's document is
            ' saved. For HTML, the extension comes from the template file; for example, a template
            ' ending in ".htm" yields ".htm".
            If Me.DocumentCreationWizard.SaveCreatedDocument Then
                Dim saveCodeCreator As New DocumentSaveAs() With {
                    .DocumentCreationWizard = Me.DocumentCreationWizard,
                    .CurrentIndent = 3}
                If TypeOf Me.DocumentCreationWizard.DestinationApplication Is DestAppHTML Then
                    saveCodeCreator.Extension = IO.Path.GetExtension(Me.DocumentCreationWizard.TemplateFile)
                End If
                rows.AddRange(saveCodeCreator.CreateCode(Me))
            End If
            ' For Outlook, the mail code is emitted per record, after saving.
            If TypeOf Me.DocumentCreationWizard.DestinationApplication Is DestAppOutlook Then
                rows.AddRange(CType(
                             Me.DocumentCreationWizard.DestinationApplication,
                                  DestAppOutlook).CreateMailCodeLines(3, Me))
            End If
            ' Progress update lines come last in the loop body, after save and mail, so they run
            ' once per finished record.
            If UseProgress Then
                rows.AddRange(Me.ProgressCoder.UpdateLines(3))
            End If
            rows.Add(New String(vbTab, 2) & "Next i")
            rows.Add(New String(vbTab, 1) & "End With")
            rows.AddRange(EndPartOfCode())
            PostCreateCode(rows)
        Catch ex As Exception
            ' Any failure while building the lines is reported, and False is returned.
            ' PostCreateCode is never reached, so no partial code is passed on.
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
            Return False
        End Try
        Return True
    End Function

End Class

''' <summary>
''' Creates the code for creating and filling a Word, Excel or PowerPoint
''' document with a single record.
''' </summary>
Friend Class SingleDocumentProcessCreator
    Inherits DocumentProcessCreatorCore

    ''' <summary>
    ''' Builds a procedure for one record without progress. With the datasheet, fields are read
    ''' inside "With frm". Without it, a DAO recordset is opened on cstrObjectName and its first
    ''' record is used.
    ''' </summary>
    Friend Overrides Function CreateCode() As Boolean
        Me.DestApp = Me.DocumentCreationWizard.DestinationApplication
        Records = ProcessRecord.Current
        UseProgress = False
        Try
            If Me.DocumentCreationWizard.Elements.Any(Function(c) c.ControlType = 112) Then
            End If
            Dim rows As List(Of String) = CommonCode()
            ' Unlike the per-record variant, the document is created once here at indent 1, before
            ' any With block.
            rows.AddRange(Me.DestApp.CreateAppCodeLines(Me.ProcedureName))
            If Me.DocumentCreationWizard.UseSaveAsDialog AndAlso Not String.IsNullOrEmpty(Me.DestApp.AppVarName) Then
                rows.Add(vbTab & Me.DestApp.AppVarName & ".Visible = True")
            End If
            rows.Add(Me.DestApp.SetDocCodeLine(1))
            If Me.DocumentCreationWizard.Elements.Any(Function(c) c.Columns.Count > 0) Then
                ' Without the datasheet rs is declared below, as the source's recordset.
                If DocumentCreationWizard.UseDatasheet Then rows.Add(vbTab & "Dim rs As Recordset")
                ' intRow is declared whenever an element has columns, in both the datasheet and
                ' non-datasheet cases.
                rows.Add(New String(vbTab, 1) & "Dim intRow As Integer")
            End If
            Dim filler As String = Me.DestApp.FillElementLine(Me.DocumentCreationWizard.UseDatasheet)
            Dim Indent As Integer
            If Not DocumentCreationWizard.UseDatasheet Then
                ' MoveLast followed by MoveFirst is the usual DAO way to fully populate the
                ' recordset and leave it on the first record. Fields are filled from that first
                ' record.
                rows.Add(vbTab & "Dim db As DataBase: Set db = CurrentDb")
                rows.Add(vbTab & "Dim rs As DAO.Recordset: Set rs = db.OpenRecordset(cstrObjectName)")
                rows.Add(vbTab & "With rs")
                rows.Add(New String(vbTab, 2) & ".MoveLast")
                rows.Add(New String(vbTab, 2) & ".MoveFirst")
            Else
                rows.Add(vbTab & "With frm")
            End If
            ' Field filling always happens inside a With block, so it always uses indent 2.
            Indent = 2
            rows.Add(Me.DestApp.SetFillerCodeLine(Indent))
            For Each element In Me.DocumentCreationWizard.Elements
                rows.AddRange(ControlCodeLines(element, Indent, filler, Me.DestApp, "rs"))
            Next
            rows.AddRange(Me.DestApp.UpdateFieldsCodeLine(Indent))

            ' The recordset is closed as soon as fields are filled. The matching "End With" for
            ' "With rs" is added further down, after the save and mail code.
            If Not Me.DocumentCreationWizard.UseDatasheet Then
                rows.Add(New String(vbTab, 1) & "rs.Close")
                rows.Add(New String(vbTab, 1) & "Set rs = Nothing")
            End If
            Indent = 1
            ' This flag only matters with the datasheet. When True, "With frm" is closed right
            ' here at indent 1, and any save code follows outside the block. It stays True if no
            ' save is requested, or for the exact case of a dialog with empty folder and name,
            ' SaveAsType index 0 and overwrite. Any other save setup sets it False, moves the
            ' indent to 2, and leaves the block open for the save code.
            Dim useAdditionalWithStatement As Boolean = True
            If Me.DocumentCreationWizard.UseDatasheet Then
                If Me.DocumentCreationWizard.SaveCreatedDocument Then
                    ' The empty Then branch marks the one save setup that keeps the early closing;
                    ' the Else handles all the others.
                    If Me.DocumentCreationWizard.UseSaveAsDialog _
                            AndAlso String.IsNullOrEmpty(Me.DocumentCreationWizard.Folder) _
                            AndAlso String.IsNullOrEmpty(Me.DocumentCreationWizard.FileName) _
                        AndAlso (Me.DocumentCreationWizard.SaveAsType IsNot Nothing) _
                            AndAlso (Me.DocumentCreationWizard.SaveAsType.Index = 0) _
                            AndAlso (Me.DocumentCreationWizard.OverwriteExistingFile) Then
                    Else
                        useAdditionalWithStatement = False
                        Indent = 2
                    End If
                End If
                ' When the block is closed early, Outlook mail lines go inside it at Indent + 1,
                ' which is 2, before the "End With".
                If useAdditionalWithStatement Then
                    If TypeOf (Me.DocumentCreationWizard.DestinationApplication) Is DestAppOutlook Then
                        rows.AddRange(CType(
                                 Me.DocumentCreationWizard.DestinationApplication,
                                      DestAppOutlook).CreateMailCodeLines(Indent + 1, Me))
                    End If
                    rows.Add(New String(vbTab, Indent) & "End With")
                End If
            End If
            ' This HTML adjustment runs after the datasheet decision above. Take an HTML datasheet
            ' case with no save requested: "With frm" has already been closed, and now
            ' SaveCreatedDocument becomes True. The save code below is therefore emitted at indent
            ' 1, outside the block.
            If TypeOf Me.DocumentCreationWizard.DestinationApplication Is DestAppHTML Then
                If Not Me.DocumentCreationWizard.SaveCreatedDocument Then
                    Me.DocumentCreationWizard.Folder = """" & System.IO.Path.GetTempPath.TrimEnd("\"c) & """"
                    Me.DocumentCreationWizard.FileName = """Page"""
                    Me.DocumentCreationWizard.UseSaveAsDialog = False
                    Me.DocumentCreationWizard.SaveCreatedDocument = True
                    Me.DocumentCreationWizard.AddSuffix = True
                    Me.DocumentCreationWizard.Suffix = "#"
                End If
            End If
            If Me.DocumentCreationWizard.SaveCreatedDocument Then
                ' The save code takes its indent from the branch above. That is 1 after an early
                ' close, and 2 when the With block is still open.
                Dim saveCodeCreator As New DocumentSaveAs() With {
                    .DocumentCreationWizard = Me.DocumentCreationWizard,
                    .CurrentIndent = Indent}
                If TypeOf Me.DocumentCreationWizard.DestinationApplication Is DestAppHTML Then
                    saveCodeCreator.Extension = IO.Path.GetExtension(Me.DocumentCreationWizard.TemplateFile)
                End If
                rows.AddRange(saveCodeCreator.CreateCode(Me))
            End If
            ' This closes the block in two cases: the "With rs" path, and a datasheet whose "With
            ' frm" was kept open for saving. Outlook mail lines go in first at indent 2. For
            ' example, a datasheet with a save but no dialog gives the save code at indent 2, then
            ' the mail lines, then "End With".
            If Not Me.DocumentCreationWizard.UseDatasheet OrElse (Me.DocumentCreationWizard.UseDatasheet AndAlso Not useAdditionalWithStatement) Then
                If TypeOf Me.DocumentCreationWizard.DestinationApplication Is DestAppOutlook Then
                    rows.AddRange(CType(
                                 Me.DocumentCreationWizard.DestinationApplication,
                                      DestAppOutlook).CreateMailCodeLines(2, Me))
                End If
                rows.Add(New String(vbTab, 1) & "End With")
            End If
            rows.AddRange(EndPartOfCode())
            PostCreateCode(rows)
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
            Return False
        End Try
        Return True
    End Function

End Class

''' <summary>
''' Writes a text file holding a test method. The test rebuilds a DocumentCreationWizard with the
''' current wizard's settings, runs it, and compares its generated lines with the given procedure
''' code.
''' </summary>
Public Class TestGenerator

    ''' <summary>
    ''' This wizard is the source of every setting and element written into the test. CreateUnitTest
    ''' reads it without a null check.
    ''' </summary>
    Friend Wizard As DocumentCreationWizard = Nothing

    ''' <summary>
    ''' This field is only set by the list-based constructor; CreateUnitTest itself uses
    ''' ProcedureCode.
    ''' </summary>
    Friend ProcedureCodeLines As List(Of String) = Nothing

    Friend ProcedureName As String = Nothing

    Friend ProcedureCode As String = Nothing

    Friend Sub New()
    End Sub

    ''' <summary>
    ''' The lines are joined with Environment.NewLine so the same text path serves both
    ''' constructors. The test file is written immediately, during construction.
    ''' </summary>
    Friend Sub New(wizard As DocumentCreationWizard, proclines As List(Of String), procedureName As String)
        Me.Wizard = wizard
        Me.ProcedureCodeLines = proclines
        Me.ProcedureCode = String.Join(Environment.NewLine, proclines)
        Me.ProcedureName = procedureName
        CreateUnitTest()
    End Sub

    ''' <summary>
    ''' ProcedureCodeLines stays Nothing here; the code is taken as one string.
    ''' </summary>
    Friend Sub New(wizard As DocumentCreationWizard, procCode As String, procedureName As String)
        Me.Wizard = wizard
        Me.ProcedureCode = procCode
        Me.ProcedureName = procedureName
        CreateUnitTest()
    End Sub

    Friend Sub CreateUnitTest()
        Dim lines As New List(Of String)
        lines.Add(New String(vbTab, 1) & "<TestMethod()>")
        ' The test name is the procedure name plus "_test". The same stem is used for the output
        ' file name below.
        lines.Add(New String(vbTab, 1) & "Public Sub " & Me.ProcedureName & "_test()")
        lines.Add(New String(vbTab, 2) & "Dim expectedCode As String =")

        ' The expected code is embedded as a VB XML literal whose .Value is the text. The
        ' characters &, < and > are escaped so the literal parses. The result is split at line
        ' breaks and written unindented, because indentation inside the literal would become part
        ' of the value.
        Dim encCodeArray() As String = ("<s>" & EncodeToXml(ProcedureCode) & "</s>.Value").Split(New String() _
        {vbLf, vbCrLf}, StringSplitOptions.None)

        For Each liner As String In encCodeArray
            lines.Add(liner)
        Next

        ' The generated test splits on the same separators as here, so its expected line list
        ' matches the one built from ProcedureCode.
        lines.Add(New String(vbTab, 2) & "Dim expectedCodeLines As List(Of String) = expectedCode.Split(New String() {vbLf, vbCrLf}, StringSplitOptions.None).ToList")
        With Me.Wizard
            Dim DestinationApplication As String = "New {0}"
            If TypeOf (.DestinationApplication) Is DestAppWord Then
                DestinationApplication = String.Format(DestinationApplication, "DestAppWord")
            ElseIf TypeOf (.DestinationApplication) Is DestAppExcel Then
                DestinationApplication = String.Format(DestinationApplication, "DestAppExcel")
            ElseIf TypeOf (.DestinationApplication) Is DestAppPowerPoint Then
                DestinationApplication = String.Format(DestinationApplication, "DestAppPowerPoint")
            ElseIf TypeOf (.DestinationApplication) Is DestAppHTML Then
                DestinationApplication = String.Format(DestinationApplication, "DestAppHTML")
            ElseIf TypeOf (.DestinationApplication) Is DestAppOutlook Then
                DestinationApplication = String.Format(DestinationApplication, "DestAppOutlook")
            End If
            lines.Add(New String(vbTab, 2) & "Dim documentCreation As New DocumentCreationWizard With {")
            lines.Add(New String(vbTab, 3) & ".CurrentProjectPath = """ & .CurrentProjectPath & """,")
            lines.Add(New String(vbTab, 3) & ".DestinationApplication = " & DestinationApplication & ",")
            lines.Add(New String(vbTab, 3) & ".ObjectName = """ & .ObjectName & """,")
            lines.Add(New String(vbTab, 3) & ".ObjectType = DocumentProcessCreatorCore.AccessObjectType." & .ObjectType.ToString & ",")
            lines.Add(New String(vbTab, 3) & ".TemplateFile = """ & .TemplateFile & """,")
            ' Only the name and friendly-name pair that matches ProcedureName is written. This
            ' tells the test which of the three procedures it covers.
            If ProcedureName = Wizard.ProcedureNameSingleRecord Then
                lines.Add(New String(vbTab, 3) & ".ProcedureNameSingleRecord = """ & .ProcedureNameSingleRecord & """,")
                lines.Add(New String(vbTab, 3) & ".FriendlyNameSingleRecord = """ & .FriendlyNameSingleRecord & """,")
            ElseIf ProcedureName = Wizard.ProcedureNameAllRecords Then
                lines.Add(New String(vbTab, 3) & ".ProcedureNameAllRecords = """ & .ProcedureNameAllRecords & """,")
                lines.Add(New String(vbTab, 3) & ".FriendlyNameAllRecords = """ & .FriendlyNameAllRecords & """,")
            ElseIf ProcedureName = Wizard.ProcedureNameSelectedRecords Then
                lines.Add(New String(vbTab, 3) & ".ProcedureNameSelectedRecords = """ & .ProcedureNameSelectedRecords & """,")
                lines.Add(New String(vbTab, 3) & ".FriendlyNameSelectedRecords = """ & .FriendlyNameSelectedRecords & """,")
            End If
            lines.Add(New String(vbTab, 3) & ".ModuleName = """ & .ModuleName & """,")
            lines.Add(New String(vbTab, 3) & ".UseDatasheet = " & .UseDatasheet.ToString() & ",")
            lines.Add(New String(vbTab, 3) & ".SaveCreatedDocument = " & .SaveCreatedDocument.ToString() & ",")
            lines.Add(New String(vbTab, 3) & ".StartFromButton = " & .StartFromButton.ToString() & ",")
            lines.Add(New String(vbTab, 3) & ".UseSaveAsDialog = " & .UseSaveAsDialog.ToString() & ",")
            lines.Add(New String(vbTab, 3) & ".OverwriteExistingFile = " & .OverwriteExistingFile.ToString() & ",")
            lines.Add(New String(vbTab, 3) & ".AllowReplacingExistingFile = " & .AllowReplacingExistingFile.ToString() & ",")
            ' Embedded double quotes are doubled so the value stays a valid VB string literal. For
            ' example, the quoted HTML file name "Page" is written as """Page""".
            lines.Add(New String(vbTab, 3) & ".Folder = """ & Replace(.Folder, """", """""") & """,")
            lines.Add(New String(vbTab, 3) & ".FileName = """ & Replace(.FileName, """", """""") & """,")
            lines.Add(New String(vbTab, 3) & ".CloseDocumentAfterSaving = " & .CloseDocumentAfterSaving.ToString() & ",")
            lines.Add(New String(vbTab, 3) & ".AddSuffix = " & .AddSuffix.ToString() & ",")
            lines.Add(New String(vbTab, 3) & ".FilterIndex = " & .FilterIndex.ToString() & "}")
            lines.Add(New String(vbTab, 2) & "With documentCreation")
            lines.Add(New String(vbTab, 3) & "Dim element As AccessControl")
            ' Every element goes into AllElements. An element is also added to Elements when a
            ' selected element has the same name, since the match is by name, not by reference.
            For Each element In .AllElements
                lines.Add(New String(vbTab, 3) & "element = New AccessControl With {.Name = """ & element.Name _
                          & """, .IsDatasheet = " & element.IsDatasheet.ToString() _
                          & ", .ControlType =" & element.ControlType.ToString _
                          & ", .TabIndex =" & element.TabIndex.ToString _
                          & ", .Caption = """ & element.Caption & """, .Bookmark = """ & element.Bookmark _
                          & """, .SubFormId = """ & element.SubFormId & """" _
                          & "}")
                If element.SubFormNames IsNot Nothing Then
                    For Each subFormName As String In element.SubFormNames
                        lines.Add(New String(vbTab, 3) & "element.SubFormNames.Add(""" & subFormName & """)")
                    Next
                End If
                If element.Columns IsNot Nothing Then
                    For Each column In element.Columns
                        lines.Add(New String(vbTab, 3) & "element.Columns.Add(New AccessControl With {.Name = """ & column.Name _
                                  & """, .Caption = """ & column.Caption _
                                  & """, .Bookmark =""" & column.Bookmark & """})")
                    Next
                End If
                lines.Add(New String(vbTab, 3) & ".AllElements.Add(element)")
                If .Elements.Any(Function(e) e.Name = element.Name) Then
                    lines.Add(New String(vbTab, 3) & ".Elements.Add(element)")
                End If
            Next
            If .SaveAsType IsNot Nothing Then
                lines.Add(New String(vbTab, 3) & "Dim saveAsType As New SaveAsType")
                lines.Add(New String(vbTab, 3) & "saveAsType.Description = """ & .SaveAsType.Description & """")
                lines.Add(New String(vbTab, 3) & "saveAsType.Extensions = """ & .SaveAsType.Extensions & """")
                ' The save type is written as the numeric value that the destination application
                ' maps from the stored type name.
                lines.Add(New String(vbTab, 3) & "saveAsType.Type = " & .DestinationApplication.GetValueOfEnumMemberByName(.SaveAsType.Type).ToString())
                lines.Add(New String(vbTab, 3) & "saveAsType.Index = " & .SaveAsType.Index.ToString())
                lines.Add(New String(vbTab, 3) & ".SaveAsType = saveAsType")
            End If
        End With
        ' These lines belong inside the generated "With documentCreation". IsUnitTest is set
        ' before Execute so the run exposes GeneratedCodeLines.
        lines.Add(New String(vbTab, 3) & ".IsUnitTest = True")
        lines.Add(New String(vbTab, 3) & ".Execute")
        ' The generated test checks the counts first, then checks that each expected line appears
        ' anywhere in the output. Line order is not compared.
        lines.Add(New String(vbTab, 3) & "Assert.AreEqual(expectedCodeLines.Count, .GeneratedCodeLines.Count)")
        lines.Add(New String(vbTab, 3) & "For i = 0 To expectedCodeLines.Count - 1")
        lines.Add(New String(vbTab, 4) & "Assert.IsTrue(.GeneratedCodeLines.Contains(expectedCodeLines(i)))")
        lines.Add(New String(vbTab, 3) & "Next")
        lines.Add(New String(vbTab, 2) & "End With")
        lines.Add(New String(vbTab, 1) & "End Sub")
        Dim fname As String
        Dim filename As String = String.Empty
        Dim fnameAddition As Integer = 0
        Dim fnameAppendixWithoutAddition = Me.ProcedureName & "_test"
        fname = fnameAppendixWithoutAddition
        ' The first candidate is "<name>_test.txt". Each pass prepares the next numbered name
        ' before the check, so if that file exists the loop tries "<name>_test1.txt", then
        ' "<name>_test2.txt", and so on. It stops at the first free path.
        Do
            filename = IO.Path.Combine(AppSettings.UnitTestFolder, fname & ".txt")
            fnameAddition += 1
            fname = fnameAppendixWithoutAddition & fnameAddition.ToString
        Loop While IO.File.Exists(filename)
        Try
            IO.File.WriteAllLines(filename, lines)
        Catch ex As Exception
            ' A write failure is only shown to the user with the exception text; nothing is
            ' rethrown.
            MessageBox.Show(Connect.Handle, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' "&amp;" is replaced first so that the entities added for "&gt;" and "&lt;" are not escaped a
    ''' second time. For example, "a&lt;b&amp;c" becomes "a&amp;lt;b&amp;amp;c". An empty string or
    ''' Nothing is returned unchanged.
    ''' </summary>
    Private Function EncodeToXml(s As String) As String
        Dim x As String = s
        If Not String.IsNullOrEmpty(x) Then
            x = x.Replace("&", "&amp;")
            x = x.Replace(">", "&gt;")
            x = x.Replace("<", "&lt;")
        End If
        Return x
    End Function

End Class
