''' <summary>
''' Describes Word as a destination application. It fills the shared DestApp settings for Word and
''' produces the VBA source lines that a generated Access procedure uses to start Word, create a
''' document from strTemplateFile, fill bookmarks through a WordFiller object, and save or export
''' the result. Those lines assume the procedure declares strTemplateFile, strFullFileName and
''' arr2D. Separately, OpenTemplate and CreateTemplate drive a fresh Word instance by reflection,
''' require the designer COM add-in and pass it data. Both work on the base-class Application,
''' Documents and Document fields and release them in their Finally blocks. The format names in the
''' save-as list resolve to numbers through GetValueOfEnumMemberByName.
''' </summary>
Friend Class DestAppWord
	Inherits DestApp

	Friend Const AppName As String = "Word"
	Friend Const ExtDocx As String = "*.docx"
	Friend Const ExtDotx As String = "*.dotx"
	Friend Const ExtDoc As String = "*.doc"
	Friend Const ExtDot As String = "*.dot"
	Friend Const ExtWeb As String = "*.htm;*.html;*.mht;*.mhtml" 'Web Archive, HTML, Single-File Web Page
	Friend Const ExtRtf As String = "*.rtf"
	Friend Const ExtTxt As String = "*.txt"
	Friend Const ExtOdt As String = "*.odt" 'OpenDocumentText
	Friend Const ExtPdf As String = "*.pdf"
	Friend Const ExtXml As String = "*.xml"
	''' <summary>
	''' Joined with semicolons into one pattern list such as "*.docx;*.dotx;*.doc;...", and since
	''' ExtWeb already holds four patterns the result stays flat. Plain text (*.txt) is left out of
	''' this combined filter, though it has its own entry below.
	''' </summary>
	Private ReadOnly _allAcceptableWordDocumentsExt As String = String.Join(";", New List(Of String) From
	{
		ExtDocx,
		ExtDotx,
		ExtDoc,
		ExtDot,
		ExtRtf,
		ExtWeb,
		ExtXml,
		ExtOdt,
		ExtPdf
	})
	''' <summary>
	''' Field initializers run after MyBase.New and in declaration order, so each CreateFilter call
	''' here sees the extension list above it already built.
	''' </summary>
	Private ReadOnly _allAcceptableWordDocuments As String = CreateFilter("All acceptable Word Documents", _allAcceptableWordDocumentsExt)
	Private ReadOnly _wordDocuments As String = CreateFilter("Word Documents", ExtDocx)
	Private ReadOnly _wordTemplates As String = CreateFilter("Word Templates", ExtDotx)
	Private ReadOnly _xmlFiles As String = CreateFilter("XML Files", ExtXml)
	Private ReadOnly _word97Documents As String = CreateFilter("Word 97-2003 Documents", ExtDoc)
	Private ReadOnly _allWebPages As String = CreateFilter("All Web Pages", ExtWeb)
	Private ReadOnly _word97Templates As String = CreateFilter("Word 97-2003 Templates", ExtDot)
	Private ReadOnly _richTextFormat As String = CreateFilter("Rich Text Format", ExtRtf)
	Private ReadOnly _textFiles As String = CreateFilter("Text files", ExtTxt)
	Private ReadOnly _openDocumentText As String = CreateFilter("Open Document Text", ExtOdt)
	Private ReadOnly _pdfFiles As String = CreateFilter("PDF Files", ExtPdf)

	''' <summary>
	''' Order matters twice. These filters must be declared above this list, or the list would hold
	''' Nothing. The list order is also the order of the entries in the based-on filter, with the
	''' combined filter first.
	''' </summary>
	Private ReadOnly _basedOnFilters As New List(Of String) From
	{
		_allAcceptableWordDocuments,
		_wordDocuments,
		_wordTemplates,
		_xmlFiles,
		_word97Documents,
		_allWebPages,
		_word97Templates,
		_richTextFormat,
		_textFiles,
		_openDocumentText,
		_pdfFiles
	}

	''' <summary>
	''' The variable names set here (appWord, doc, wfr) are the identifiers that every generated
	''' code line below refers to, so changing one renames it throughout the generated VBA.
	''' </summary>
	Friend Sub New()

		MyBase.New()

		Name = AppName
		ProcessName = "WINWORD"
		GUID = "{00020905-0000-0000-C000-000000000046}" 'GuidAttribute
		DefaultTemplateExtension = "dotx"
		' Entries are joined with |, the separator FileDialog.Filter expects between filter
		' entries.
		TemplateBasedOnFilter = String.Join("|", _basedOnFilters)
		MaxBookmarkNameLength = 40 'The name may not exceed 40 characters.
		FillerVarName = "wfr"
		DocumentVarName = "doc"
		AppVarName = "appWord"
		DocumentsCollectionName = "Documents"
		AddinTypeId = "WordTemplateDesigner.Connect"

	End Sub

	Friend Overrides Function CreateAppCodeLines(ByVal procedureName As String) As List(Of String)
		Dim codeLines As New List(Of String)
		' Declares and creates the application and an unassigned document variable, each at one
		' tab. SetDocCodeLine assigns the document later.
		codeLines.Add(New String(vbTab, 1) & "Dim " & AppVarName & " As Word.Application: Set " & AppVarName & " = New Word.Application")
		codeLines.Add(New String(vbTab, 1) & "Dim " & DocumentVarName & " As Word.Document")
		Return codeLines
	End Function

	Friend Overrides Function ActivateCodeLine(ByVal indent As Integer) As String
		Return New String(vbTab, indent) & AppVarName & ".Activate"
	End Function

	Friend Overrides Function SetDocCodeLine(ByVal indent As Integer) As String
		' Relies on the generated procedure having set strTemplateFile. Documents.Add creates a
		' visible new document from that template.
		Return New String(vbTab, indent) & "Set " & DocumentVarName & " = " & AppVarName & ".Documents.Add(Template:=strTemplateFile, Visible:=True)"
	End Function

	Friend Overrides Function SetFillerCodeLine(ByVal indent As Integer) As String
		' Hands the document to a WordFiller instance, so this line must be emitted after the
		' SetDocCodeLine line.
		Return New String(vbTab, indent) & "Dim " & FillerVarName & " As New WordFiller: Set " & FillerVarName & ".Document = " & DocumentVarName
	End Function

	Friend Overrides Function UpdateFieldsCodeLine(ByVal indent As Integer) As List(Of String)
		Dim result As New List(Of String)
		' Fields are updated first, then tables of contents, one line each at the same indent.
		result.Add(New String(vbTab, indent) & FillerVarName & ".UpdateAllFields")
		result.Add(New String(vbTab, indent) & FillerVarName & ".UpdateAllTablesOfContents")
		Return result
	End Function

	Friend Overrides Function SaveAsCodeLine(ByVal indent As Integer, ByVal fileFormat As String, Optional ByVal addToRecentFiles As Boolean = True) As String
		' {0} is the slot for the optional argument. For example, indent 2, fileFormat
		' "wdFormatRTF" and addToRecentFiles False give two tabs, then "doc.SaveAs
		' FileName:=strFullFileName, FileFormat:=wdFormatRTF, AddToRecentFiles:=False". With True
		' the line ends after wdFormatRTF. Because the whole line passes through String.Format,
		' fileFormat must not contain braces.
		Dim codeLine As String = New String(vbTab, indent) & DocumentVarName & ".SaveAs FileName:=strFullFileName, FileFormat:=" & fileFormat & "{0}"
		Dim s As String = String.Empty

		If Not addToRecentFiles Then
			s = ", AddToRecentFiles:=False"
		End If

		Return String.Format(codeLine, s)

	End Function

	Friend Overrides Function ExportCodeLine(ByVal exportType As String) As String
		' Returned without indentation and with {0} still open, so the caller must format in the
		' OpenAfterExport value and add any tabs.
		Return DocumentVarName & ".ExportAsFixedFormat OutputFileName:=strFullFileName, ExportFormat:=" & exportType & ", OpenAfterExport:={0}"
	End Function

	Friend Overrides Function FillListCodeLine() As String
		' Format template for the caller: {0} is the bookmark name, {1} is the function called
		' with the control, {2} is the control name after the Access ! lookup, and {3} is text
		' appended to that control reference.
		Return FillerVarName & ".FillListFromArray Bookmark:=""{0}"", Array1D:={1}(Control:=!{2}{3})"
	End Function

	Friend Overrides Function FillPictureLine() As String
		' The picture, insert-file and OLE lines share one shape: {0} is the bookmark, and {1} is
		' the control whose ControlValue gives the file path.
		Return FillerVarName & ".FillPicture Bookmark:=""{0}"", ImageFile:=ControlValue(Control:=!{1})"
	End Function

	Friend Overrides Function FillInsertFileLine() As String
		Return FillerVarName & ".InsertFile Bookmark:=""{0}"", FileName:=ControlValue(Control:=!{1})"
	End Function

	Friend Overrides Function FillInsertOleObjectLine() As String
		Return FillerVarName & ".FillOLEObject Bookmark:=""{0}"", FileName:=ControlValue(Control:=!{1})"
	End Function

	Friend Overrides Function FillAttachmentLine() As String
		' Passes the control itself rather than its value.
		Return FillerVarName & ".FillPictureFromAttachment Bookmark:=""{0}"", Control:=!{1}"
	End Function

	Friend Overrides Function FillElementLine(ByVal useDatasheet As Boolean) As String
		Dim result As String
		' In both forms {0} is the WordFiller method name. With a datasheet the value comes
		' through ControlValue, with a {3} suffix. Otherwise Nz replaces a Null control value, so
		' the filler never receives Null.
		If useDatasheet Then
			result = FillerVarName & ".{0} Bookmark:=""{1}"", Value:=ControlValue(Control:=!{2}{3})"
		Else
			result = FillerVarName & ".{0} Bookmark:=""{1}"", Value:=Nz(!{2}.Value)"
		End If
		Return result
	End Function

	Friend Overrides Function FillTableCodeLine(ByVal indent As Integer, ByVal bookmark As String) As String
		' The bookmark is written in directly, not left as a placeholder. The generated code must
		' fill arr2D before this line.
		Return New String(vbTab, indent) & FillerVarName & ".FillTableFromArray Bookmark:=""" & bookmark & """, Array2D:=arr2D"
	End Function

	Friend Overrides Sub CreateSaveAsTypeList()
		' Appends twelve entries without clearing SaveAsDocumentTypes, so a second call duplicates
		' them. Every Type and ExportType string here is a key in GetValueOfEnumMemberByName.
		SaveAsDocumentTypes.Add(New SaveAsType() With
		{
			.Description = "Word Document",
			.Extensions = ExtDocx,
			.Type = "wdFormatXMLDocument"
		})

		SaveAsDocumentTypes.Add(New SaveAsType() With
		{
			.Description = "Word Macro-Enabled Document",
			.Extensions = "*.docm",
			.Type = "wdFormatXMLDocumentMacroEnabled"
		})

		SaveAsDocumentTypes.Add(New SaveAsType() With
		{
			.Description = "Word 97-2003 Document",
			.Extensions = ExtDoc,
			.Type = "wdFormatDocument"
		})

		' PDF and XPS are the only entries marked NonNativeType with an ExportType. Each
		' ExportType resolves to the same number as its Type (17 and 18).
		SaveAsDocumentTypes.Add(New SaveAsType() With
		{
			.Description = "PDF",
			.Extensions = ExtPdf,
			.Type = "wdFormatPDF",
			.NonNativeType = True,
			.ExportType = "wdExportFormatPDF"
		})

		SaveAsDocumentTypes.Add(New SaveAsType() With
		{
			.Description = "XPS Document",
			.Extensions = "*.xps",
			.Type = "wdFormatXPS",
			.NonNativeType = True,
			.ExportType = "wdExportFormatXPS"
		})

		' Extensions here are comma-separated, unlike the semicolon lists used in the file
		' filters.
		SaveAsDocumentTypes.Add(New SaveAsType() With
		{
			.Description = "Single File Web Page",
			.Extensions = "*.mht, *.mhtml",
			.Type = "wdFormatWebArchive"
		})

		SaveAsDocumentTypes.Add(New SaveAsType() With
		{
			.Description = "Web Page",
			.Extensions = "*.htm, *.html",
			.Type = "wdFormatHTML"
		})

		SaveAsDocumentTypes.Add(New SaveAsType() With
		{
			.Description = "Web Page, Filtered",
			.Extensions = "*.htm, *.html",
			.Type = "wdFormatFilteredHTML"
		})

		SaveAsDocumentTypes.Add(New SaveAsType() With
		{
			.Description = "Rich Text Format",
			.Extensions = ExtRtf,
			.Type = "wdFormatRTF"
		})

		SaveAsDocumentTypes.Add(New SaveAsType() With
		{
			.Description = "Plain Text Format",
			.Extensions = ExtTxt,
			.Type = "wdFormatText"
		})

		SaveAsDocumentTypes.Add(New SaveAsType() With
		{
			.Description = "Word XML Document",
			.Extensions = ExtXml,
			.Type = "wdFormatXML"
		})

		SaveAsDocumentTypes.Add(New SaveAsType() With
		{
			.Description = "OpenDocument Text",
			.Extensions = ExtOdt,
			.Type = "wdFormatOpenDocumentText"
		})

	End Sub

	Friend Overrides Function OpenTemplate(ByVal templateFile As String, ByVal temporaryFile As String, ByVal xml As System.Xml.Linq.XDocument, Optional ByVal visible As Boolean = True, Optional ByVal caller As Int32 = 0) As Boolean
		Try
			' Every Word call below goes through reflection InvokeMember on the late-bound COM
			' object.
			Application = CreateObject("Word.Application")
			If Application IsNot Nothing Then
				' Without the add-in, Word is quit and the user is shown an error before the
				' Document check below.
				GetCOMAddIn(Application)
				If Addin IsNot Nothing Then
					If visible Then BringToFront(Nothing)
					Documents = Application.GetType().InvokeMember("Documents", Reflection.BindingFlags.GetProperty, Nothing, Application, Nothing)
					' Documents.Open positional arguments: the template path, ConfirmConversions
					' True, ReadOnly False and AddToRecentFiles False. The remaining twelve are
					' left as AccessHelper.MissingValue.
					Dim methodParameters() As Object = {templateFile, True, False, False, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue}
					Document = Documents.GetType().InvokeMember("Open", Reflection.BindingFlags.InvokeMethod Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance, Nothing, Documents, methodParameters)
				Else
					Quit(False)
					MessageBox.Show(Connect.Handle, String.Format(TemplateDesignerIsNotInstalled, Name), AppSettings.AppProduct(), MessageBoxButtons.OK, MessageBoxIcon.Error)
				End If
				' The template becomes usable only once SetAddinData has handed the temporary file
				' and XML to the add-in. False is passed here, while CreateTemplate passes True
				' when it builds a new document.
				If Document IsNot Nothing Then
					If Not SetAddinData(temporaryFile, xml, False) Then
						Quit(False)
						Return False
					End If
				Else
					Return False
				End If
			Else
				Return False
			End If
			' In hidden mode the document is opened only to pass data to the add-in. It is marked
			' unchanged so quitting finds nothing to save, and then Word is closed.
			If Not visible Then
				Dim parameters() As Object = {True}
				Document.GetType().InvokeMember("Saved", Reflection.BindingFlags.SetProperty, Nothing, Document, parameters)
				Quit(False)
			End If
		Catch ex As System.Exception
			Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
			Return False
		Finally
			' Runs on every path, including the early Returns inside the Try.
			ReleaseAppObjects()
		End Try

		Return True

	End Function

	''' <summary>
	''' Works like OpenTemplate with two differences. Failures are signalled by throwing
	''' DocumentCreationException, which is caught below and returned as False. A missing or
	''' nonexistent templateFile produces a new template instead of an error.
	''' </summary>
	Friend Overrides Function CreateTemplate(ByVal templateFile As String, ByVal defaultTemplateFileName As String, ByVal temporaryFile As String, ByVal basedOnFile As String, ByVal xml As System.Xml.Linq.XDocument, Optional ByVal visible As Boolean = True, Optional ByVal caller As Int32 = 0) As Boolean

		Dim objTemplateIsBasedOnValue As Boolean

		Try
			Application = CreateObject("Word.Application")
			If Application IsNot Nothing Then
				' Dialog filters are read from Word only the first time, then reused on later
				' calls.
				If FileDialogFilters Is Nothing Then
					FileDialogFilters = GetFilters(Application)
				End If
				GetCOMAddIn(Application)
				If Addin IsNot Nothing Then
					Documents = Application.GetType().InvokeMember("Documents", Reflection.BindingFlags.GetProperty, Nothing, Application, Nothing)
					If visible Then
						BringToFront(Nothing)
					End If
					' An existing template file is opened with the same positional Open arguments
					' as in OpenTemplate. Otherwise a new template is built.
					If Not String.IsNullOrEmpty(templateFile) AndAlso IO.File.Exists(templateFile) Then
						Dim parameters() As Object = {templateFile, True, False, False, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue}
						Document = Documents.GetType().InvokeMember("Open", Reflection.BindingFlags.InvokeMethod Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance, Nothing, Documents, parameters)
					Else
						objTemplateIsBasedOnValue = True
						Dim objTemplateIsBasedOn As Object = AccessHelper.MissingValue
						' A valid basedOnFile becomes the Template argument of Documents.Add.
						' Otherwise that argument stays AccessHelper.MissingValue.
						If Not String.IsNullOrEmpty(basedOnFile) AndAlso IO.File.Exists(basedOnFile) Then
							objTemplateIsBasedOn = basedOnFile
						End If
						' Documents.Add positional arguments: Template, NewTemplate True,
						' DocumentType, then Visible True.
						Dim parameters() As Object = {objTemplateIsBasedOn, True, 0, True}
						Document = Documents.GetType().InvokeMember("Add", Reflection.BindingFlags.InvokeMethod Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance, Nothing, Documents, parameters)
						' Reassigned so that the BringToFront call below receives the new file
						' name.
						templateFile = defaultTemplateFileName
						' SaveAs positional arguments: the new name, file format 14, and
						' AddToRecentFiles False in fifth place. The rest are left as
						' AccessHelper.MissingValue.
						Dim parameters2() As Object = {templateFile, 14, AccessHelper.MissingValue, AccessHelper.MissingValue, False, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue, AccessHelper.MissingValue}
						Document.GetType().InvokeMember("SaveAs", Reflection.BindingFlags.InvokeMethod Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance, Nothing, Document, parameters2)
						Dim parameters3() As Object = {False}
						' Setting Saved to False makes Word treat the freshly saved template as
						' having unsaved changes.
						Document.GetType().InvokeMember("Saved", Reflection.BindingFlags.SetProperty, Nothing, Document, parameters3)
					End If
				Else
					Quit(False)
					MessageBox.Show(Connect.Handle, String.Format(TemplateDesignerIsNotInstalled, Name), AppSettings.AppProduct(), MessageBoxButtons.OK, MessageBoxIcon.Error)
					' Throwing after the message sends this case to the DocumentCreationException
					' handler, which returns False without a second report.
					Throw New DocumentCreationException(String.Format(TemplateDesignerIsNotInstalled, Name))
				End If
				If Document IsNot Nothing Then
					' True tells SetAddinData that the document was created here rather than
					' opened. On failure Word is quit before the throw.
					If Not SetAddinData(temporaryFile, xml, objTemplateIsBasedOnValue) Then
						Quit(False)
						Throw New DocumentCreationException("")
					End If
					' Receives the final file name, which is defaultTemplateFileName for a new
					' template.
					BringToFront(templateFile)
				Else
					Throw New DocumentCreationException("")
				End If
			Else
				Throw New DocumentCreationException("")
			End If
			If Not visible Then
				Dim parameters() As Object = {True}
				Document.GetType().InvokeMember("Saved", Reflection.BindingFlags.SetProperty, Nothing, Document, parameters)
				Quit(False)
			End If
		Catch dcex As DocumentCreationException
			' These failures return False without a report; only other exceptions go to
			' Helper.ReportError.
			Return False
		Catch ex As System.Exception
			Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
			Return False
		Finally
			ReleaseAppObjects()
		End Try

		Return True

	End Function

	''' <summary>
	''' Looks up the number for a format or export name; for example, "wdFormatPDF" and
	''' "wdExportFormatPDF" both give 17. An unknown name such as "wdFormatDocx" gives 0, the same
	''' value as wdFormatDocument, so a miss cannot be told apart from that entry. The dictionary is
	''' rebuilt on every call.
	''' </summary>
	Friend Overrides Function GetValueOfEnumMemberByName(ByVal enumMemberName As String) As Int32

		Dim dict As Dictionary(Of String, Int32) = New Dictionary(Of String, Int32) From
		{
			{"wdFormatXMLDocument", 12},
			{"wdFormatXMLDocumentMacroEnabled", 13},
			{"wdFormatDocument", 0},
			{"wdFormatPDF", 17},
			{"wdExportFormatPDF", 17},
			{"wdFormatXPS", 18},
			{"wdExportFormatXPS", 18},
			{"wdFormatWebArchive", 9},
			{"wdFormatHTML", 8},
			{"wdFormatFilteredHTML", 10},
			{"wdFormatRTF", 6},
			{"wdFormatText", 2},
			{"wdFormatXML", 11},
			{"wdFormatOpenDocumentText", 23}
		}

		If dict.Keys.Contains(enumMemberName) Then
			Return dict(enumMemberName)
		Else
			Return 0
		End If

	End Function

	Friend Overrides Sub Quit(Optional ByVal appIsHidden As Boolean = False)
		' Calls Application.Quit late-bound with True first and the other two arguments left as
		' AccessHelper.MissingValue; appIsHidden does not change the call. Callers set Saved first
		' when the document should not be written.
		Dim parameters() As Object = {True, AccessHelper.MissingValue, AccessHelper.MissingValue}
		Application.GetType().InvokeMember("Quit", Reflection.BindingFlags.InvokeMethod Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance, Nothing, Application, parameters)
	End Sub

End Class
