' Supplies the PowerPoint-specific settings and VBA text that the shared DestApp base works with.
' The constructor sets names, file-dialog filters and VBA variable names, and each code-line
' function builds VBA statements from those names. OpenTemplate and CreateTemplate drive
' PowerPoint itself through late-bound COM calls: they open or create a presentation, pass data to
' the add-in through SetAddinData, and release the COM objects in Finally. Each Type listed by
' CreateSaveAsTypeList is a key of the table in GetValueOfEnumMemberByName, which maps it to its
' numeric file format. The generated VBA expects the variables strTemplateFile and
' strFullFileName, and arr2D for tables, to exist in the surrounding procedure.
Imports System.IO
Imports System.Xml.Linq

Friend Class DestAppPowerPoint
    Inherits DestApp

    ' What name does the application have in the PowerPlant user interface?
    Friend Const AppName As String = "PowerPoint"
    ''' <summary>
    ''' Extension patterns in file-dialog form; the constructor joins them with ";" into one
    ''' combined pattern, and CreateSaveAsTypeList reuses them as SaveAsType extensions.
    ''' </summary>
    Friend Const ExtPptx As String = "*.pptx"
    Friend Const ExtPpt As String = "*.ppt"
    Friend Const ExtPotx As String = "*.potx"
    Friend Const ExtPot As String = "*.pot"
    Friend Const ExtOdp As String = "*.odp"

    Private ReadOnly _allAcceptablePowerPointFilesExt As String
    Private ReadOnly _allAcceptablePowerPointFiles As String
    Private ReadOnly _pptPresentations As String
    Private ReadOnly _pptTemplates As String
    Private ReadOnly _pptOpenDocumentPresentations As String

    Private ReadOnly _basedOnFilters As List(Of String)

    Friend Sub New()
        ' Produces "*.pptx;*.potx;*.ppt;*.pot"; *.odp is not part of this combined pattern and
        ' only appears in its own OpenDocument filter.
        _allAcceptablePowerPointFilesExt =
            String.Join(";", New List(Of String) From {
                ExtPptx,
                ExtPotx,
                ExtPpt,
                ExtPot
            })
        _allAcceptablePowerPointFiles = CreateFilter("All acceptable PowerPoint Files", _allAcceptablePowerPointFilesExt)
        _pptPresentations = CreateFilter("PowerPoint Presentations", ExtPptx)
        _pptTemplates = CreateFilter("PowerPoint Templates", ExtPotx)
        _pptOpenDocumentPresentations = CreateFilter("OpenDocument Presentation", ExtOdp)

        ' The order of this list is the order of the filters in TemplateBasedOnFilter, joined with
        ' "|", so the combined PowerPoint filter comes first.
        _basedOnFilters =
            New List(Of String) From {
                _allAcceptablePowerPointFiles,
                _pptPresentations,
                _pptTemplates,
                _pptOpenDocumentPresentations
            }
        Name = AppName
        GUID = "{91493440-5A91-11CF-8700-00AA0060263B}"
        ProcessName = "POWERPNT"
        DefaultTemplateExtension = "potx"
        TemplateBasedOnFilter = String.Join("|", _basedOnFilters)
        AddinTypeId = "PowerPointTemplateDesigner.Connect"
        MaxBookmarkNameLength = 255

        ' Set VBA variables
        FillerVarName = "pfr"
        DocumentVarName = "prs"
        AppVarName = "appPowerPoint"
        DocumentsCollectionName = "Presentations"
        ' The generated lines use msoTrue, a constant of the Office library, so the reference is
        ' added to the database project only when it is not already there.
        AccessHelper.AddReferenceIfNotExist("Office", "{2DF8D04C-5BFA-101B-BDE5-00AA0044DE52}")
    End Sub

    ''' <summary>
    ''' Returns two lines, each indented by one tab: the declaration and creation of appPowerPoint,
    ''' then the declaration of prs as PowerPoint.Presentation, which is assigned later by the
    ''' SetDocCodeLine statement.
    ''' </summary>
    Friend Overrides Function CreateAppCodeLines(procedureName As String) As List(Of String)
        Dim retval As New List(Of String)

        retval.Add(New String(vbTab, 1) &
                   "Dim " & AppVarName & " As PowerPoint.Application: " &
                   "Set " & AppVarName & " = New PowerPoint.Application")
        retval.Add(New String(vbTab, 1) &
                   "Dim " & DocumentVarName & " As PowerPoint.Presentation")
        Return retval
    End Function

    ''' <summary>
    ''' For indent 2 the result is two tabs followed by "appPowerPoint.Activate".
    ''' </summary>
    Friend Overrides Function ActivateCodeLine(indent As Integer) As String
        Return New String(vbTab, indent) & AppVarName & ".Activate"
    End Function

    ''' <summary>
    ''' Untitled:=msoTrue opens the template as a new untitled presentation, so a later save does
    ''' not write back into the template file named by strTemplateFile.
    ''' </summary>
    Friend Overrides Function SetDocCodeLine(indent As Integer) As String
        Return New String(vbTab, indent) &
               "Set " & DocumentVarName & " = " &
               AppVarName & ".Presentations.Open(Filename:=strTemplateFile, Untitled:=msoTrue)"
    End Function

    ''' <summary>
    ''' Binds a new PowerPointFiller to prs, so in the generated procedure this line has to follow
    ''' the SetDocCodeLine statement that assigns prs.
    ''' </summary>
    Friend Overrides Function SetFillerCodeLine(indent As Integer) As String
        Return New String(vbTab, indent) &
               "Dim " & FillerVarName & " As New PowerPointFiller: " &
               "Set " & FillerVarName & ".Presentation = " & DocumentVarName
    End Function

    ''' <summary>
    ''' Returns a 'SaveAs' code line for VBA
    ''' </summary>
    ''' <param name="indent"></param>
    ''' <param name="fileFormat"></param>
    ''' <param name="addToRecentFiles"></param>
    ''' <returns></returns>
    ''' <remarks>Does not really add to Recent Files.
    ''' </remarks>
    Friend Overrides Function SaveAsCodeLine(indent As Integer, fileFormat As String, Optional addToRecentFiles As Boolean = True) As String
        ' fileFormat is inserted into the VBA text unchanged, so it must already be a valid VBA
        ' expression, such as a constant name like ppSaveAsPDF.
        Return New String(vbTab, indent) & DocumentVarName & ".SaveAs " &
               "FileName:=strFullFileName, " &
               "FileFormat:=" & fileFormat
    End Function

    Friend Overrides Function ExportCodeLine(exportType As String) As String
        ' Export uses the same SaveAs statement as SaveAsCodeLine but with no indentation, since
        ' PowerPoint writes formats such as PDF and RTF through SaveAs as well.
        Return $"{DocumentVarName}.SaveAs FileName:=strFullFileName, FileFormat:={exportType}"
    End Function

    Friend Overrides Function FillListCodeLine() As String
        ' Composite format string: {0} is the bookmark name, {1} the VBA function that turns the
        ' control into a one-dimensional array, and {2}{3} are joined into the control reference
        ' after "!".
        Return FillerVarName & ".FillListFromArray " &
                "Bookmark:=""{0}"", " &
                "Array1D:={1}(Control:=!{2}{3})"
    End Function

    Friend Overrides Function FillPictureLine() As String
        ' {0} is the bookmark and {1} the control whose value, read through ControlValue, is
        ' passed as the image file path.
        Return FillerVarName & ".FillPicture " &
                "Bookmark:=""{0}"", " &
                "ImageFile:=ControlValue(Control:=!{1})"
    End Function

    Friend Overrides Function FillInsertOleObjectLine() As String
        Return FillerVarName & ".FillOLEObject " &
                "Bookmark:=""{0}"", " &
                "FileName:=ControlValue(Control:=!{1})"
    End Function

    ''' <summary>
    ''' Unlike the picture and OLE lines, this passes the control itself instead of its value, so
    ''' the filler can read the attachment from the control.
    ''' </summary>
    Friend Overrides Function FillAttachmentLine() As String
        Return FillerVarName & ".FillPictureFromAttachment " &
            "Bookmark:=""{0}"", " &
            "Control:=!{1}"
    End Function

    ''' <summary>
    ''' In both forms {0} is the filler method to call and {1} the bookmark; the datasheet form
    ''' reads through ControlValue with a reference built from {2}{3}.
    ''' </summary>
    Friend Overrides Function FillElementLine(useDatasheet As Boolean) As String
        If useDatasheet Then
            Return FillerVarName & ".{0} " &
                "Bookmark:=""{1}"", " &
                "Value:=ControlValue(Control:=!{2}{3})"
        Else
            ' Nz replaces a Null field value with an empty value, so the filler method never
            ' receives Null.
            Return FillerVarName & ".{0} " &
                "Bookmark:=""{1}"", " &
                "Value:=Nz(!{2}.Value)"
        End If
    End Function

    Friend Overrides Function FillTableCodeLine(indent As Integer, bookmark As String) As String
        ' The bookmark is wrapped in square brackets: bookmark "Items" at indent 1 gives a tab,
        ' then pfr.FillTableFromArray Bookmark:="[Items]", Array2D:=arr2D.
        Return New String(vbTab, indent) & FillerVarName & ".FillTableFromArray " &
               "Bookmark:=""[" & bookmark & "]"", " &
               "Array2D:=arr2D"
    End Function

    Friend Overrides Function CloseDocumentLines(indent As Integer, save As Boolean) As List(Of String)
        ' With save False and indent 1 the result is two lines, "prs.Saved = msoTrue" then
        ' "prs.Close"; marking the presentation saved lets Close run without a save prompt and
        ' discards the changes. With save True only the Close line is returned.
        Dim retval = New List(Of String)
        If Not save Then
            retval.Add(New String(vbTab, indent) & DocumentVarName & ".Saved = msoTrue")
        End If
        retval.Add(New String(vbTab, indent) & DocumentVarName & ".Close")
        Return retval
    End Function

    ''' <summary>
    ''' The trailing numbers are the file-format values that GetValueOfEnumMemberByName returns for
    ''' each Type name.
    ''' </summary>
    Friend Overrides Sub CreateSaveAsTypeList()
        SaveAsDocumentTypes.Add(New SaveAsType With {
            .Description = "PowerPoint Presentation", '24
            .Extensions = ExtPptx,
            .Type = "ppSaveAsOpenXMLPresentation"
            })
        SaveAsDocumentTypes.Add(New SaveAsType With {
            .Description = "PowerPoint Macro-Enabled Presentation", '25
            .Extensions = "*.pptm",
            .Type = "ppSaveAsOpenXMLPresentationMacroEnabled"
            })
        SaveAsDocumentTypes.Add(New SaveAsType With {
            .Description = "PowerPoint Show", '28
            .Extensions = "*.ppsx",
            .Type = "ppSaveAsOpenXMLShow"
            })
        SaveAsDocumentTypes.Add(New SaveAsType With {
            .Description = "PowerPoint Macro-Enabled Show", '29
            .Extensions = "*.ppsm",
            .Type = "ppSaveAsOpenXMLShowMacroEnabled"
            })
        ' PDF, RTF and the picture presentation are the only entries marked NonNativeType, and
        ' each carries an ExportType equal to its Type.
        SaveAsDocumentTypes.Add(New SaveAsType With {
            .Description = "PDF Document Format", '32
            .Extensions = "*.pdf",
            .Type = "ppSaveAsPDF",
            .NonNativeType = True,
            .ExportType = "ppSaveAsPDF"
            })
        SaveAsDocumentTypes.Add(New SaveAsType With {
            .Description = "Outline/RTF", '6
            .Extensions = "*.rtf",
            .Type = "ppSaveAsRTF",
            .NonNativeType = True,
           .ExportType = "ppSaveAsRTF"
           })
        ' Three entries share *.pptx, so an extension alone cannot tell them apart; Description
        ' and Type can.
        SaveAsDocumentTypes.Add(New SaveAsType With {
            .Description = "PowerPoint Picture Presentation", '36  (not for this filler!)
            .Extensions = ExtPptx,
            .Type = "ppSaveAsOpenXMLPicturePresentation",
            .NonNativeType = True,
                .ExportType = "ppSaveAsOpenXMLPicturePresentation"
        })
        SaveAsDocumentTypes.Add(New SaveAsType With {
            .Description = "Strict Open XML Presentation", '38
            .Extensions = ExtPptx,
            .Type = "ppSaveAsStrictOpenXMLPresentation"
            })
        SaveAsDocumentTypes.Add(New SaveAsType With {
            .Description = "OpenDocument Presentation",  '35
            .Extensions = ExtOdp,
            .Type = "ppSaveAsOpenDocumentPresentation"
            })
    End Sub

    ''' <summary>
    ''' Opens an existing template file in PowerPoint for the add-in. It returns False when
    ''' PowerPoint, the presentation or the add-in data step fails, and True otherwise, which
    ''' includes the case where the add-in is missing and the message has already been shown.
    ''' </summary>
    Friend Overrides Function OpenTemplate(templateFile As String, temporaryFile As String, xml As XDocument,
            Optional visible As Boolean = True,
            Optional caller As Integer = 0) As Boolean
        Try
            ' Start the hosting application, open the document
            ' An unregistered ProgID makes CreateObject throw. That case ends in the Catch below,
            ' not in the Nothing check.
            Application = CreateObject("PowerPoint.Application")
            If Application Is Nothing Then
                Return False
            End If

            ' GetCOMAddIn fills Addin. A missing add-in only quits PowerPoint and shows a message;
            ' no exception is thrown, and the flow goes on to the Document check.
            GetCOMAddIn(Application)

            If Addin Is Nothing Then
                Quit()
                MessageBox.Show(Connect.Handle, String.Format(TemplateDesignerIsNotInstalled, Name),
                        AppSettings.AppProduct, MessageBoxButtons.OK, MessageBoxIcon.Error)
                'no throwing here, as TD is not critical here and this message is enough
            Else
                If visible Then
                    BringToFront(Nothing)
                End If
                ' Presentations is read by late binding, because Application is a plain object
                ' created by ProgID.
                Documents = Application.GetType.InvokeMember("Presentations", Reflection.BindingFlags.GetProperty, Nothing,
                                                             Application, Nothing)
                Dim visibleTriState As Microsoft.Office.Core.MsoTriState = If(visible, Microsoft.Office.Core.MsoTriState.msoTrue,
                                                    Microsoft.Office.Core.MsoTriState.msoFalse)
                ' The Open arguments are FileName, ReadOnly False, Untitled False (so the template
                ' file itself is edited) and WithWindow, which follows the visible flag.
                Dim args() = New Object() {templateFile, Microsoft.Office.Core.MsoTriState.msoFalse,
                    Microsoft.Office.Core.MsoTriState.msoFalse, visibleTriState}
                Document = Documents.GetType.InvokeMember("Open", System.Reflection.BindingFlags.Instance Or
                    System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.InvokeMethod, Nothing,
                    Documents, args)
            End If

            If Document Is Nothing Then
                Return False
            End If
            ' On failure PowerPoint is quit before returning, so no instance is left running.
            If Not SetAddinData(temporaryFile, xml, False) Then
                Quit()
                Return False
            End If
            ' The filters are read from the running application only once and cached for later
            ' calls.
            If FileDialogFilters Is Nothing Then
                FileDialogFilters = GetFilters(Application)
            End If
            ' In hidden mode the presentation is marked saved so Close does not prompt, then it is
            ' closed and PowerPoint is quit, leaving nothing open.
            If Not visible Then
                Dim args = New Object() {Microsoft.Office.Core.MsoTriState.msoTrue}
                Document.GetType.InvokeMember("Saved", System.Reflection.BindingFlags.SetProperty, Nothing, Document,
                    args)
                Document.GetType.InvokeMember("Close", System.Reflection.BindingFlags.InvokeMethod, Nothing, Document,
                    Nothing)
                Quit()
            End If
        Catch ex As Exception
            ' Any other COM or reflection failure is reported here and ends in False instead of
            ' reaching the caller as an exception.
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "",
                               "The action you requested was not performed.", "")
            Return False
        Finally
            ' Finally also runs after the early Return False statements, so the COM references are
            ' released on every path.
            ReleaseAppObjects()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Opens templateFile when it exists. Otherwise it builds a new template from basedOnFile, or
    ''' from PowerPoint's default if that file is also missing, and saves it as
    ''' defaultTemplateFileName. All failures are turned into a False result.
    ''' </summary>
    Friend Overrides Function CreateTemplate(
            templateFile As String,
            defaultTemplateFileName As String,
            temporaryFile As String,
            basedOnFile As String,
            xml As XDocument,
            Optional visible As Boolean = True,
            Optional caller As Integer = 0) _
            As Boolean
        Try
            ' Start the hosting application, open the document
            Application = CreateObject("PowerPoint.Application")
            If Application Is Nothing Then
                ' The empty-message exception is caught by the DocumentCreationException handler
                ' below, which returns False without reporting it.
                Throw New DocumentCreationException("")
            End If

            ' Unlike OpenTemplate, the filters are read here before the add-in check, so they are
            ' cached even when the add-in turns out to be missing.
            If FileDialogFilters Is Nothing Then
                FileDialogFilters = GetFilters(Application)
            End If

            GetCOMAddIn(Application)

            If Addin Is Nothing Then
                Quit()
                MessageBox.Show(Connect.Handle, String.Format(TemplateDesignerIsNotInstalled, Name),
                        AppSettings.AppProduct, MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Unlike OpenTemplate, a missing add-in ends the call with False after the
                ' message.
                Throw New DocumentCreationException(String.Format(TemplateDesignerIsNotInstalled, Name))
            End If

            Documents = Application.GetType.InvokeMember("Presentations", Reflection.BindingFlags.GetProperty, Nothing,
                                                        Application, Nothing)

            If visible Then
                BringToFront(Nothing)
            End If

            ' Becomes True only when a new template is derived instead of opened, and is passed on
            ' to SetAddinData.
            Dim hidden As Boolean = False

            'Give first priority to the actual template file.
            If Not String.IsNullOrEmpty(templateFile) AndAlso File.Exists(templateFile) Then
                ' if templateFile is NOT an empty string do this 
                Dim args() = New Object() {templateFile, Microsoft.Office.Core.MsoTriState.msoFalse,
                                           Microsoft.Office.Core.MsoTriState.msoFalse,
                                           Microsoft.Office.Core.MsoTriState.msoTrue}
                ' ReadOnly and Untitled are False so the existing template is edited in place;
                ' WithWindow is always True here, whatever the visible flag is.
                Document = Documents.GetType.InvokeMember("Open", System.Reflection.BindingFlags.Instance Or
                                                             System.Reflection.BindingFlags.Public Or
                                                             System.Reflection.BindingFlags.InvokeMethod, Nothing,
                                                         Documents, args)


            Else
                ' Use basedOnFile otherwise
                hidden = True
                ' PowerPoint filters are already handled by DocumentsFilter
                Dim FileDialogDocument As String = Nothing
                ' A basedOnFile path that does not exist is ignored, so the code falls back to a
                ' new default presentation instead of failing.
                If Not String.IsNullOrEmpty(basedOnFile) AndAlso File.Exists(basedOnFile) Then FileDialogDocument = basedOnFile

                If String.IsNullOrEmpty(FileDialogDocument) Then
                    'Create a new one, based on the default template
                    Dim args() = New Object() {Microsoft.Office.Core.MsoTriState.msoTrue}
                    ' Presentations.Add with WithWindow msoTrue creates a blank presentation in a
                    ' window.
                    Document = Documents.GetType.InvokeMember("Add", System.Reflection.BindingFlags.Instance Or
                            System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.InvokeMethod,
                            Nothing, Documents, args)
                Else ' Open the Document and return a reference to that document
                    ' Untitled msoTrue opens the base file as an untitled copy, so the SaveAs
                    ' below writes the template and leaves basedOnFile untouched.
                    Dim args() = New Object() {FileDialogDocument, Microsoft.Office.Core.MsoTriState.msoFalse,
                                               Microsoft.Office.Core.MsoTriState.msoTrue,
                                               Microsoft.Office.Core.MsoTriState.msoTrue}
                    Document = Documents.GetType.InvokeMember("Open", System.Reflection.BindingFlags.Instance Or
                        System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.InvokeMethod, Nothing,
                                                              Documents, args)
                End If
                'create a template from the document using the template name
                'and template folder name
                templateFile = defaultTemplateFileName
                ' Format 26 saves as an Open XML template, and the third argument turns on
                ' embedding of TrueType fonts; templateFile now holds the new path, so
                ' BringToFront below receives it.
                Dim args2() = New Object() {templateFile, 26, ' ppSaveAsOpenXMLTemplate
                                            Microsoft.Office.Core.MsoTriState.msoTrue}
                Document.GetType.InvokeMember("SaveAs", System.Reflection.BindingFlags.Instance Or
                    System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.InvokeMethod, Nothing,
                                              Document, args2)
                ' Reset saved state.
                args2 = New Object() {Microsoft.Office.Core.MsoTriState.msoFalse}
                Document.GetType.InvokeMember("Saved", System.Reflection.BindingFlags.SetProperty, Nothing, Document,
                                              args2)
            End If

            If Document Is Nothing Then
                Throw New DocumentCreationException("")
            End If
            If Not SetAddinData(temporaryFile, xml, hidden) Then
                Quit()
                Throw New DocumentCreationException("")
            End If
            BringToFront(templateFile)
            ' Without a window the presentation is marked saved so that quitting PowerPoint raises
            ' no save prompt.
            If Not visible Then
                Dim args = New Object() {Microsoft.Office.Core.MsoTriState.msoTrue}
                Document.GetType.InvokeMember("Saved", System.Reflection.BindingFlags.SetProperty, Nothing, Document,
                                              args)
                Quit()
            End If

        Catch ex As DocumentCreationException
            'errors are handled by the calling function
            Return False
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "",
                               "The action you requested was not performed.", "")
            Return False
        Finally
            ' Runs after both Catch handlers and after a normal end, so the COM objects are
            ' released on every path.
            ReleaseAppObjects()
        End Try
        Return True
    End Function


    Friend Overrides Sub Quit(Optional appIsHidden As Boolean = False)
        ' The add-in, when there is one, is disconnected while PowerPoint is still running, before
        ' Quit ends the process. appIsHidden is not read.
        If Addin IsNot Nothing Then Addin.Connect = False
        Application.GetType.InvokeMember("Quit", System.Reflection.BindingFlags.Instance Or
            System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.InvokeMethod, Nothing,
                 Application, Nothing)
    End Sub

    ''' <summary>
    ''' Maps a PowerPoint save-as format name to its numeric value. For example, "ppSaveAsPDF"
    ''' returns 32 and "ppSaveAsOpenXMLTemplate" returns 26. The table is rebuilt on each call.
    ''' </summary>
    Friend Overrides Function GetValueOfEnumMemberByName(enumMemberName As String) As Integer
        'https://docs.microsoft.com/en-us/office/vba/api/microsoft.office.interop.powerpoint.ppsaveasfiletype
        Dim enumDirectory As New Dictionary(Of String, Integer) From {
            {"ppSaveAsPresentation", 1},
            {"ppSaveAsTemplate", 5},
            {"ppSaveAsRTF", 6},
            {"ppSaveAsShow", 7},
            {"ppSaveAsAddIn", 8},
            {"ppSaveAsDefault", 11},
            {"ppSaveAsMetaFile", 15},
            {"ppSaveAsGIF", 16},
            {"ppSaveAsJPG", 17},
            {"ppSaveAsPNG", 18},
            {"ppSaveAsBMP", 19},
            {"ppSaveAsTIF", 21},
            {"ppSaveAsEMF", 23},
            {"ppSaveAsOpenXMLPresentation", 24}, '<pptx
            {"ppSaveAsOpenXMLPresentationMacroEnabled", 25}, '<pptm
            {"ppSaveAsOpenXMLTemplate", 26}, '<potx
            {"ppSaveAsOpenXMLTemplateMacroEnabled", 27}, '<potm
            {"ppSaveAsOpenXMLShow", 28}, '<ppsx
            {"ppSaveAsOpenXMLShowMacroEnabled", 29}, '<ppsm
            {"ppSaveAsOpenXMLAddin", 30}, '<ppam
            {"ppSaveAsOpenXMLTheme", 31}, '<thmx
            {"ppSaveAsPDF", 32},
            {"ppSaveAsXPS", 33},
            {"ppSaveAsXMLPresentation", 34}, '<Not Supported>,
            {"ppSaveAsOpenDocumentPresentation", 35}, '<odp
            {"ppSaveAsOpenXMLPicturePresentation", 36}, '<pptx
            {"ppSaveAsWMV", 37},
            {"ppSaveAsStrictOpenXMLPresentation", 38}, '<pptx
            {"ppSaveAsMP4", 39},
            {"ppSaveAsAnimatedGIF", 40},
            {"ppSaveAsExternalConverter", 64000}
            }

        ' The lookup uses the dictionary's default comparer and is case-sensitive, so
        ' "ppsaveaspdf" is not found; any unknown name returns 0, which is not a value in the
        ' table.
        If enumDirectory.Keys.Contains(enumMemberName) Then
            Return enumDirectory(enumMemberName)
        End If
        Return 0
    End Function

End Class
