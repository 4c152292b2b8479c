' Sets up Excel as a target for document generation. It holds fixed names and file-dialog filters.
' It returns VBA code snippets that are joined into generated procedures. It lists the formats a
' document can be saved as. It also drives Excel through late-bound COM calls to open or create a
' template workbook and hand it to the designer add-in. Every code-line method builds its text
' from the variable names set in the constructor (appExcel, wb, efr), so the generated statements
' only fit together while those names agree. OpenTemplate and CreateTemplate share the inherited
' Application, Documents and Document fields: each checks for the add-in with GetCOMAddIn, passes
' data with SetAddinData, and ends with ReleaseAppObjects in its Finally block.
Imports System.Xml.Linq
Imports System.Windows.Forms
Imports System.Reflection

''' <summary>
''' Most code-line methods return strings with {n} placeholders still in them, and the caller fills
''' these in.
''' </summary>
Class DestAppExcel
    Inherits DestApp

    Friend Const AppName As String = "Excel"
    ''' <summary>
    ''' These patterns are used both by the open-dialog filters below and by the SaveAsType entries.
    ''' </summary>
    Friend Const ExtXlsx = "*.xlsx"
    Friend Const ExtXls = "*.xls"
    Friend Const ExtXltx = "*.xltx"
    Friend Const ExtXlt = "*.xlt"

    ''' <summary>
    ''' Joins the patterns as "*.xlsx;*.xltx;*.xls;*.xlt", so one filter entry matches every
    ''' accepted workbook and template. Instance field initializers run in declaration order, so
    ''' this field must stay above _allAcceptableExcelFiles, which reads it.
    ''' </summary>
    Private ReadOnly _allAcceptableExcelFilesExt As String = String.Join(";",
                                                                         New List(Of String) From {ExtXlsx,
                                                                                                   ExtXltx,
                                                                                                   ExtXls,
                                                                                                   ExtXlt})

    Private ReadOnly _allAcceptableExcelFiles As String = CreateFilter(description:="All acceptable Excel Documents",
                                                                       extensions:=_allAcceptableExcelFilesExt)
    Private ReadOnly _excelWorkbooks As String = CreateFilter(description:="Excel Workbooks",
                                                              extensions:=ExtXlsx)

    Private ReadOnly _excelTemplates As String = CreateFilter(description:="Excel Templates",
                                                              extensions:=ExtXltx)
    Private ReadOnly _excel97workbooks As String = CreateFilter(description:="Excel 97-2003 Workbooks",
                                                               extensions:=ExtXls)
    Private ReadOnly _excel97Templates As String = CreateFilter(description:="Excel 97-2003 Templates",
                                                                extensions:=ExtXlt)

    ''' <summary>
    ''' This order sets the order of entries in the based-on dialog. The combined filter comes
    ''' first, so it is the one a file dialog selects by default.
    ''' </summary>
    Private ReadOnly _basedOnFilters As New List(Of String) From {_allAcceptableExcelFiles,
                                                                  _excelWorkbooks,
                                                                  _excelTemplates,
                                                                  _excel97workbooks,
                                                                  _excel97Templates}

    ''' <summary>
    ''' Runs after the field initializers, so _basedOnFilters is already filled when it is joined
    ''' here.
    ''' </summary>
    Friend Sub New()
        Name = AppName
        ProcessName = AppName.ToUpper
        GUID = "{00020813-0000-0000-C000-000000000046}"
        DefaultTemplateExtension = "xltx"
        ' File dialog filters separate their description and pattern parts with "|", so the
        ' ready-made filter strings are joined with it.
        TemplateBasedOnFilter = String.Join("|", _basedOnFilters)
        MaxBookmarkNameLength = 255
        FillerVarName = "efr"
        DocumentVarName = "wb"
        AppVarName = "appExcel"
        DocumentsCollectionName = "Workbooks"
        AddinTypeId = "ExcelTemplateDesigner.Connect"
    End Sub

    ''' <summary>
    ''' Returns two VBA declarations, each indented by one tab. The first creates a new
    ''' Excel.Application in appExcel. The second declares an unset Excel.Workbook that
    ''' SetDocCodeLine assigns later. procedureName is not used here.
    ''' </summary>
    Friend Overrides Function CreateAppCodeLines(procedureName As String) As List(Of String)
        Dim lines As New List(Of String)
        lines.Add(New String(vbTab, 1) & "Dim " & AppVarName & " As Excel.Application: Set " & AppVarName & " = New Excel.Application")
        lines.Add(New String(vbTab, 1) & "Dim " & DocumentVarName & " As Excel.Workbook")
        Return lines
    End Function

    ''' <summary>
    ''' The {0} range and the {1} control name are left for the caller to fill in.
    ''' </summary>
    Friend Overrides Function AddHyperlinkLine() As String
        Return FillerVarName & ".AddHyperlink Range:=""{0}"", Value:=ControlValue(Control:=!{1}, UseDisplayValue:=False)"
    End Function

    ''' <summary>
    ''' indent is a count of tab characters, so indent 2 gives two tabs followed by "wb.Activate".
    ''' </summary>
    Friend Overrides Function ActivateCodeLine(indent As Integer) As String
        Return New String(vbTab, indent) & DocumentVarName & ".Activate"
    End Function

    ''' <summary>
    ''' Relies on the generated procedure having declared and set strTemplateFile before this line
    ''' runs.
    ''' </summary>
    Friend Overrides Function SetDocCodeLine(indent As Integer) As String
        Return New String(vbTab, indent) & "Set " & DocumentVarName & " = " & AppVarName & ".Workbooks.Add(Template:=strTemplateFile)"
    End Function

    ''' <summary>
    ''' Binds the filler to wb, so this line must come after the SetDocCodeLine assignment in the
    ''' generated code.
    ''' </summary>
    Friend Overrides Function SetFillerCodeLine(indent As Integer) As String
        Return New String(vbTab, indent) & "Dim " & FillerVarName & " As New ExcelFiller: Set " & FillerVarName & ".Workbook = " & DocumentVarName
    End Function

    ''' <summary>
    ''' The statement keeps {0} for an optional AddToMru argument. For example, indent 1, fileFormat
    ''' "xlCSV" and addToRecentFiles False give a tab followed by "wb.SaveAs
    ''' FileName:=strFullFileName, FileFormat:=xlCSV, AddToMru:=False". With the default True, {0}
    ''' becomes an empty string.
    ''' </summary>
    Friend Overrides Function SaveAsCodeLine(indent As Integer, fileFormat As String, Optional addToRecentFiles As Boolean = True) As String
        Dim statement As String = New String(vbTab, indent) & DocumentVarName & ".SaveAs FileName:=strFullFileName, FileFormat:=" & fileFormat & "{0}"
        Dim recent As String = String.Empty
        If Not addToRecentFiles Then
            recent = ", AddToMru:=False"
        End If
        Return String.Format(statement, recent)
    End Function

    ''' <summary>
    ''' Has no indent of its own. The OpenAfterPublish value stays as {0} for the caller. exportType
    ''' is meant for the ExportType strings of the PDF and XPS entries.
    ''' </summary>
    Friend Overrides Function ExportCodeLine(exportType As String) As String
        Return DocumentVarName & ".ExportAsFixedFormat Type:=" & exportType & ", FileName:=strFullFileName,  OpenAfterPublish:={0}"
    End Function

    ''' <summary>
    ''' Both branches leave {1} for the range and {2} for the control. Only the datasheet branch
    ''' uses {3}, which is appended inside the ControlValue call. The other branch reads the field
    ''' through Nz. {0} is unused, because Excel always fills through FillCellWithValue, whereas the
    ''' HTML filler takes its method name in {0}.
    ''' </summary>
    Friend Overrides Function FillElementLine(useDatasheet As Boolean) As String
        Dim line As String
        If useDatasheet Then
            line = FillerVarName & ".FillCellWithValue Range:=""{1}"", Item:=ControlValue(Control:=!{2}{3})"
        Else
            line = FillerVarName & ".FillCellWithValue Range:=""{1}"", Item:=Nz(!{2}.Value)"
        End If
        Return line
    End Function

    ''' <summary>
    ''' {1} is the name of the function that yields the one-dimensional array, so this single
    ''' pattern works with any such helper.
    ''' </summary>
    Friend Overrides Function FillListCodeLine() As String
        Return FillerVarName & ".FillColumnFromArray Range:=""{0}"", Array1D:={1}(Control:=!{2}{3})"
    End Function

    ''' <summary>
    ''' The bookmark is inserted directly, not as a placeholder. arr2D must already be filled by
    ''' earlier generated lines.
    ''' </summary>
    Friend Overrides Function FillTableCodeLine(indent As Integer, bookmark As String) As String
        Return New String(vbTab, indent) & FillerVarName & ".FillRangeFromArray Range:=""" & bookmark & """, Array2D:=arr2D"
    End Function

    ''' <summary>
    ''' Entries are added in display order. Several share an extension (*.txt, *.csv, *.xls,
    ''' *.xlsx), so a format has to be told apart by Type or Description, not by extension. A Type
    ''' string only resolves to its own number if GetValueOfEnumMemberByName lists it.
    ''' </summary>
    Friend Overrides Sub CreateSaveAsTypeList()
        SaveAsDocumentTypes.Add(New SaveAsType With {.Description = "Excel Workbook",
                                                     .Extensions = ExtXlsx,
                                                     .Type = "xlOpenXMLWorkbook"})
        SaveAsDocumentTypes.Add(New SaveAsType With {.Description = "Excel Macro-Enabled Workbook",
                                                     .Extensions = "*.xlsm",
                                                     .Type = "xlOpenXMLWorkbookMacroEnabled"})
        SaveAsDocumentTypes.Add(New SaveAsType With {.Description = "Excel Binary Workbook",
                                                     .Extensions = "*.xlsb",
                                                     .Type = "xlExcel12"})
        SaveAsDocumentTypes.Add(New SaveAsType With {.Description = "Excel 97-2003 Workbook",
                                                     .Extensions = ExtXls,
                                                     .Type = "xlExcel8"})
        SaveAsDocumentTypes.Add(New SaveAsType With {.Description = "CSV UTF-8 (Comma delimited)",
                                                     .Extensions = "*.csv",
                                                     .Type = "xlCSVUTF8"})
        SaveAsDocumentTypes.Add(New SaveAsType With {.Description = "Single File Web Page",
                                                     .Extensions = "*.mht, *.mhtml",
                                                     .Type = "xlWebArchive"})
        SaveAsDocumentTypes.Add(New SaveAsType With {.Description = "Web Page",
                                                     .Extensions = "*.htm, *.html",
                                                     .Type = "xlHtml"})
        SaveAsDocumentTypes.Add(New SaveAsType With {.Description = "Text (Tab delimited)",
                                                     .Extensions = "*.txt",
                                                     .Type = "xlTextWindows"})
        SaveAsDocumentTypes.Add(New SaveAsType With {.Description = "Unicode Text",
                                                     .Extensions = "*.txt",
                                                     .Type = "xlUnicodeText"})
        SaveAsDocumentTypes.Add(New SaveAsType With {.Description = "XML Spreadsheet 2003",
                                                     .Extensions = "*.xml",
                                                     .Type = "xlXMLSpreadsheet"})
        SaveAsDocumentTypes.Add(New SaveAsType With {.Description = "Microsoft Excel 5.0/95 Workbook",
                                                     .Extensions = ExtXls,
                                                     .Type = "xlExcel7"})
        SaveAsDocumentTypes.Add(New SaveAsType With {.Description = "CSV (Comma delimited)",
                                                     .Extensions = "*.csv",
                                                     .Type = "xlCSV"})
        SaveAsDocumentTypes.Add(New SaveAsType With {.Description = "Formatted Text (Space delimited)",
                                                     .Extensions = "*.prn",
                                                     .Type = "xlTextPrinter"})
        SaveAsDocumentTypes.Add(New SaveAsType With {.Description = "Text Macintosh",
                                                     .Extensions = "*.txt",
                                                     .Type = "xlTextMac"})
        SaveAsDocumentTypes.Add(New SaveAsType With {.Description = "Text MS-DOS",
                                                     .Extensions = "*.txt",
                                                     .Type = "xlTextMSDOS"})
        SaveAsDocumentTypes.Add(New SaveAsType With {.Description = "CSV Macintosh",
                                                     .Extensions = "*.csv",
                                                     .Type = "xlCSVMac"})
        SaveAsDocumentTypes.Add(New SaveAsType With {.Description = "CSV MS-DOS",
                                                     .Extensions = "*.csv",
                                                     .Type = "xlCSVMSDOS"})
        SaveAsDocumentTypes.Add(New SaveAsType With {.Description = "DIF (Data Interchange format)",
                                                     .Extensions = "*.dif",
                                                     .Type = "xlDIF"})
        SaveAsDocumentTypes.Add(New SaveAsType With {.Description = "SYLK (Symbolic Link format)",
                                                     .Extensions = "*.slk",
                                                     .Type = "xlSYLK"})
        ' PDF and XPS leave Type empty and set NonNativeType. They carry ExportType instead, which
        ' is the kind of value ExportCodeLine takes.
        SaveAsDocumentTypes.Add(New SaveAsType With {.Description = "PDF",
                                                     .Extensions = "*.pdf",
                                                     .Type = "",
                                                     .NonNativeType = True,
                                                     .ExportType = "xlTypePDF"})
        SaveAsDocumentTypes.Add(New SaveAsType With {.Description = "XPS Document",
                                                     .Extensions = "*.xps",
                                                     .Type = "",
                                                     .NonNativeType = True,
                                                     .ExportType = "xlTypeXPS"})
        SaveAsDocumentTypes.Add(New SaveAsType With {.Description = "Strict Open XML file",
                                                     .Extensions = ExtXlsx,
                                                     .Type = "xlOpenXMLStrictWorkbook"})
        SaveAsDocumentTypes.Add(New SaveAsType With {.Description = "OpenDocument Spreadsheet",
                                                     .Extensions = "*.ods",
                                                     .Type = "xlOpenDocumentSpreadsheet"})
    End Sub

    ''' <summary>
    ''' Starts a new Excel instance, checks that the designer add-in is present, opens templateFile
    ''' for editing and passes temporaryFile and xml to the add-in. It returns False in these cases:
    ''' Excel cannot be created, the add-in is missing, no workbook comes back, SetAddinData fails,
    ''' or an exception is reported. When visible is False, the workbook is marked as saved and
    ''' Excel is quit straight after the hand-off. caller is not used.
    ''' </summary>
    Friend Overrides Function OpenTemplate(templateFile As String,
                                           temporaryFile As String,
                                           xml As XDocument,
                                           Optional visible As Boolean = True,
                                           Optional caller As Integer = 0) As Boolean
        Dim progId As String = "Excel.Application"
        Try
            ' When the ProgID is not registered, CreateObject throws, which lands in the Catch
            ' below.
            Application = CreateObject(progId)
            If Application IsNot Nothing Then
                GetCOMAddIn(Application)
                If Addin IsNot Nothing Then
                    ' The window is brought forward before the workbook is opened, with Nothing as
                    ' the file argument.
                    If visible Then
                        BringToFront(Nothing)
                    End If
                    'Get Documents
                    Documents = Application.GetType.InvokeMember(Name:="Workbooks",
                                                                invokeAttr:=BindingFlags.GetProperty,
                                                                Binder:=Nothing,
                                                                Target:=Application,
                                                                args:=Nothing)
                    'Get Document
                    Dim argsGet(14) As Object
                    ' Workbooks.Open receives 15 positional arguments. Only Filename, ReadOnly
                    ' False, Editable True and slot 12 are given; every other slot holds
                    ' AccessHelper.MissingValue.
                    argsGet(0) = templateFile 'Filename
                    argsGet(1) = AccessHelper.MissingValue
                    argsGet(2) = False 'ReadOnly
                    argsGet(3) = AccessHelper.MissingValue
                    argsGet(4) = AccessHelper.MissingValue
                    argsGet(5) = AccessHelper.MissingValue
                    argsGet(6) = AccessHelper.MissingValue
                    argsGet(7) = AccessHelper.MissingValue
                    argsGet(8) = AccessHelper.MissingValue
                    argsGet(9) = True 'Editable
                    argsGet(10) = AccessHelper.MissingValue
                    argsGet(11) = AccessHelper.MissingValue
                    argsGet(12) = False
                    argsGet(13) = AccessHelper.MissingValue
                    argsGet(14) = AccessHelper.MissingValue

                    Document = Documents.GetType.InvokeMember(Name:="Open",
                                                              invokeAttr:=BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.InvokeMethod,
                                                              Binder:=Nothing,
                                                              Target:=Documents,
                                                              args:=argsGet)
                Else
                    ' Without the add-in there is nothing to pass the XML to, so Excel is shut
                    ' down and the user is told. Document is still Nothing here, so the check
                    ' below returns False.
                    Quit()
                    MessageBox.Show(owner:=Connect.Handle, text:=String.Format(TemplateDesignerIsNotInstalled, Name), caption:=AppSettings.AppProduct(), buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Error)
                End If
                If Document IsNot Nothing Then
                    ' If the add-in rejects the data, Excel is quit so that no instance is left
                    ' running without it.
                    If Not SetAddinData(temporaryFile:=temporaryFile, xml:=xml, createTemplate:=False) Then
                        Quit()
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
            ' The filter list is read from the running Excel only once, then kept in the inherited
            ' field for later calls.
            If FileDialogFilters Is Nothing Then
                FileDialogFilters = GetFilters(Application)
            End If
            If Not visible Then
                ' Setting Saved to True before Quit stops Excel from asking about unsaved changes
                ' in a session nobody sees.
                Dim argsSet(0) As Object
                argsSet(0) = True
                Document.GetType.InvokeMember(
                    Name:="Saved",
                    invokeAttr:=BindingFlags.SetProperty,
                    Binder:=Nothing,
                    Target:=Document,
                    args:=argsSet)
                Quit()
            End If
            Return True
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
            Return False
        Finally
            ' Runs on every exit, including the early Return False branches and the Catch, so the
            ' COM references are always released.
            ReleaseAppObjects()
        End Try
    End Function

    ''' <summary>
    ''' If templateFile names an existing file, it is opened. Otherwise a new workbook is built from
    ''' basedOnFile, or a blank one if there is none; it is saved at once as defaultTemplateFileName
    ''' in template format and then marked as unsaved. After a successful SetAddinData the window is
    ''' shown. On failure the workbook is closed and Excel is quit. visible and caller are not used
    ''' here.
    ''' </summary>
    Friend Overrides Function CreateTemplate(templateFile As String,
                                             defaultTemplateFileName As String,
                                             temporaryFile As String,
                                             basedOnFile As String,
                                             xml As XDocument,
                                             Optional visible As Boolean = True,
                                             Optional caller As Integer = 0) As Boolean
        ' Stays False when an existing file is opened and becomes True on the new-workbook path.
        ' SetAddinData receives this value.
        Dim createFromTemplate As Boolean
        Dim progId As String = "Excel.Application"
        Try
            Application = CreateObject(progId)
            If Application IsNot Nothing Then
                GetCOMAddIn(Application)
                If Addin IsNot Nothing Then
                    'Get Documents
                    Documents = Application.GetType.InvokeMember(Name:="Workbooks",
                                                                invokeAttr:=BindingFlags.GetProperty,
                                                                Binder:=Nothing,
                                                                Target:=Application,
                                                                args:=Nothing)
                    ' An empty name, or a path that does not exist, falls through to the
                    ' new-workbook branch. A missing template is therefore created anew rather
                    ' than reported.
                    If Not String.IsNullOrEmpty(templateFile) AndAlso IO.File.Exists(templateFile) Then
                        'Get Document
                        Dim argsGet(14) As Object
                        argsGet(0) = templateFile 'Filename
                        argsGet(1) = AccessHelper.MissingValue
                        argsGet(2) = False 'ReadOnly
                        argsGet(3) = AccessHelper.MissingValue
                        argsGet(4) = AccessHelper.MissingValue
                        argsGet(5) = AccessHelper.MissingValue
                        argsGet(6) = AccessHelper.MissingValue
                        argsGet(7) = AccessHelper.MissingValue
                        argsGet(8) = AccessHelper.MissingValue
                        argsGet(9) = True 'Editable
                        argsGet(10) = AccessHelper.MissingValue
                        argsGet(11) = AccessHelper.MissingValue
                        argsGet(12) = False
                        argsGet(13) = AccessHelper.MissingValue
                        argsGet(14) = AccessHelper.MissingValue

                        Document = Documents.GetType.InvokeMember(Name:="Open",
                                                                  invokeAttr:=BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.InvokeMethod,
                                                                  Binder:=Nothing,
                                                                  Target:=Documents,
                                                                  args:=argsGet)
                    Else
                        'Create new Document
                        createFromTemplate = True
                        ' An empty or nonexistent basedOnFile leaves MissingValue as the Template
                        ' argument, so Workbooks.Add creates Excel's default blank workbook.
                        Dim basedOn As Object = AccessHelper.MissingValue
                        If Not String.IsNullOrEmpty(basedOnFile) AndAlso IO.File.Exists(basedOnFile) Then
                            basedOn = basedOnFile
                        End If
                        Dim argsGet(0) As Object
                        argsGet(0) = basedOn
                        Document = Documents.GetType.InvokeMember(Name:="Add",
                                                                  invokeAttr:=BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.InvokeMethod,
                                                                  Binder:=Nothing,
                                                                  Target:=Documents,
                                                                  args:=argsGet)
                        ' The new workbook is saved under the default name straight away. From
                        ' here on, templateFile refers to that file, and BringToFront later
                        ' receives it.
                        templateFile = defaultTemplateFileName
                        ' SaveAs receives 12 positional arguments. FileFormat 54 writes a
                        ' template, ReadOnlyRecommended is False, and AddToMRU False keeps the new
                        ' template off the recent-files list.
                        Dim args(11) As Object
                        args(0) = templateFile
                        args(1) = 54 ' Template
                        args(2) = AccessHelper.MissingValue
                        args(3) = AccessHelper.MissingValue
                        args(4) = False  ' ReadOnlyRecommended
                        args(5) = AccessHelper.MissingValue
                        args(6) = AccessHelper.MissingValue
                        args(7) = AccessHelper.MissingValue
                        args(8) = False 'AddToMRU
                        args(9) = AccessHelper.MissingValue
                        args(10) = AccessHelper.MissingValue
                        args(11) = AccessHelper.MissingValue

                        Document.GetType.InvokeMember(Name:="SaveAs",
                                                      invokeAttr:=BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.InvokeMethod,
                                                      Binder:=Nothing,
                                                      Target:=Document,
                                                      args:=args)
                        ' Saved is set back to False after SaveAs, so Excel treats the workbook as
                        ' changed and asks to save it when the user closes it.
                        Dim argsSet(0) As Object
                        argsSet(0) = False
                        Document.GetType.InvokeMember(
                                            Name:="Saved",
                                            invokeAttr:=BindingFlags.SetProperty,
                                            Binder:=Nothing,
                                            Target:=Document,
                                            args:=argsSet)
                        ' In this method the filters are cached only on the new-workbook path.
                        If FileDialogFilters Is Nothing Then
                            FileDialogFilters = GetFilters(Application)
                        End If
                    End If
                Else
                    ' Unlike OpenTemplate, this branch returns straight away.
                    Quit()
                    MessageBox.Show(owner:=Connect.Handle, text:=String.Format(TemplateDesignerIsNotInstalled, Name), caption:=AppSettings.AppProduct(), buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Error)
                    Return False
                End If
                If Document IsNot Nothing Then
                    ' If the add-in rejects the data, the workbook is marked as saved and closed
                    ' with SaveChanges False before Excel quits, so the close brings up no save
                    ' prompt.
                    If Not SetAddinData(temporaryFile, xml, createFromTemplate) Then
                        Dim args1(0) As Object
                        args1(0) = True
                        Document.GetType.InvokeMember(
                                            Name:="Saved",
                                            invokeAttr:=BindingFlags.SetProperty,
                                            Binder:=Nothing,
                                            Target:=Document,
                                            args:=args1)
                        Dim args2(2) As Object
                        args2(0) = False
                        args2(1) = AccessHelper.MissingValue
                        args2(2) = AccessHelper.MissingValue
                        Document.GetType.InvokeMember(
                                            Name:="Close",
                                            invokeAttr:=BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.InvokeMethod,
                                            Binder:=Nothing,
                                            Target:=Document,
                                            args:=args2)
                        Quit()
                        Return False
                    Else
                        ' templateFile is either the file that was opened or, after the
                        ' new-workbook branch, defaultTemplateFileName.
                        BringToFront(templateFile)
                    End If
                End If
            End If
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
            Return False
        Finally
            ReleaseAppObjects()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' appIsHidden is not used. The call goes to the inherited Application, which must be set
    ''' beforehand.
    ''' </summary>
    Friend Overrides Sub Quit(Optional appIsHidden As Boolean = False)
        Application.GetType.InvokeMember(Name:="Quit",
                                         invokeAttr:=BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.InvokeMethod,
                                         Binder:=Nothing,
                                         Target:=Application,
                                         args:=Nothing)
    End Sub

    ''' <summary>
    ''' Turns a Type or ExportType string from CreateSaveAsTypeList into the number Excel expects.
    ''' For example, "xlCSV" gives 6 and "xlTypeXPS" gives 1. Matching uses the dictionary's default
    ''' case-sensitive comparer, so "xlcsv", an empty name or any unlisted name returns 0. The table
    ''' is rebuilt on every call.
    ''' </summary>
    Friend Overrides Function GetValueOfEnumMemberByName(enumMemberName As String) As Integer
        Dim valueList As New Dictionary(Of String, Integer) From {
            {"xlOpenXMLWorkbook", 51},
            {"xlOpenXMLWorkbookMacroEnabled", 52},
            {"xlExcel12", 50},
            {"xlExcel8", 56},
            {"xlCSVUTF8", 62},
            {"xlWebArchive", 45},
            {"xlHtml", 44},
            {"xlTextWindows", 20},
            {"xlUnicodeText", 42},
            {"xlXMLSpreadsheet", 46},
            {"xlExcel7", 39},
            {"xlCSV", 6},
            {"xlTextPrinter", 36},
            {"xlTextMac", 19},
            {"xlTextMSDOS", 21},
            {"xlCSVMac", 22},
            {"xlCSVMSDOS", 24},
            {"xlDIF", 9},
            {"xlSYLK", 2},
            {"xlTypePDF", 0},
            {"xlTypeXPS", 1},
            {"xlOpenXMLStrictWorkbook", 61},
            {"xlOpenDocumentSpreadsheet", 60}
            }
        If valueList.Keys.Contains(enumMemberName) Then
            Return valueList.Item(enumMemberName)
        Else
            Return 0
        End If
    End Function


    ''' <summary>
    ''' Sets the WindowState property on Application, then hands templateFile unchanged to the base
    ''' class. OpenTemplate calls this with Nothing.
    ''' </summary>
    Friend Overrides Sub BringToFront(templateFile As String)
        Dim argsSet(0) As Object
        argsSet(0) = -4137
        Application.GetType.InvokeMember(
            Name:="WindowState",
            invokeAttr:=BindingFlags.SetProperty,
            Binder:=Nothing,
            Target:=Application,
            args:=argsSet)
        MyBase.BringToFront(templateFile)
    End Sub
End Class
