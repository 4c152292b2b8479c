' Keeps user settings in an XML file in the application data folder and loads that file into an
' in-memory XmlDocument. If the file is missing, it is first created from an embedded default
' resource. Each typed property reads or writes the value attribute of one element, located
' through PreferenceNodeAttribute, which maps a setting name to its section and element kind.
' Changes stay in memory until Save writes the file. The constructor calls Load, so a new instance
' already holds the document. ControlVisible separately scans the ribbon groups and their controls
' for a visibility flag.
Imports System.IO
Imports System.Xml

Friend Class Preferences

	Private Const PreferenceFile As String = "preferences.xml"

	''' <summary>
	''' Each constant serves both as the name attribute searched for in the XML and as a case key in
	''' PreferenceNodeAttribute.
	''' </summary>
	Private Const cSuffix As String = "Suffix"
	Private Const cTemplatePath As String = "Template Path"
	Private Const cDocumentPath As String = "Document Path"
	Private Const cSaveDocuments As String = "Save documents"
	Private Const cValue As String = "value"
	Private Const cGettingStarted As String = "Getting started"
	Private Const cOverwrite As String = "Overwrite"
	Private Const cCreateMacro As String = "Create macro"
	Private Const cRecordDocument As String = "Record document"
	Private Const cDateFormatInFilePath As String = "Date in file path"
	Private Const cDateFormatInText As String = "Date in text"
	Private Const cProcedurenameSingle As String = "Procedurename Single"
	Private Const cProcedurenameAll As String = "Procedurename All"
	Private Const cProcedurenameSelected As String = "Procedurename Selected"
	Private Const cFriendlynameSingle As String = "Friendlyname Single"
	Private Const cFriendlynameAll As String = "Friendlyname All"
	Private Const cFriendlynameSelected As String = "Friendlyname Selected"

	''' <summary>
	''' Evaluated when the instance is created, by combining AppDataFolder with the file name.
	''' </summary>
	Friend PreferenceFullFilename As String = Path.Combine(AppDataFolder, PreferenceFile)
	''' <summary>
	''' Replaced on every Load, so any edits not yet saved are discarded by a reload.
	''' </summary>
	Friend XmlDoc As XmlDocument = Nothing

	Friend Sub New()
		Load()
	End Sub

	Friend Sub Load()
		XmlDoc = New XmlDocument

		Try
			' Writing the default copy first means the load below reads the shipped defaults on
			' first run.
			If Not File.Exists(PreferenceFullFilename) Then
				' no PreferenceFile in AppData (or other folder set by the user).
				File.WriteAllText(PreferenceFullFilename, Connect.GetResourceText("DocumentCreationUsingMSAccess.preferences.xml"))
			End If

			XmlDoc.Load(PreferenceFullFilename)
		Catch ex As Exception
			' After a failure XmlDoc is left as an empty document, so getters return empty strings
			' or False and setters do nothing, because PreferenceNodeAttribute swallows the failed
			' lookup.
			ReportError(ex)
		End Try
	End Sub

	''' <summary>
	''' Setters only change the in-memory document; nothing is persisted until this runs, and errors
	''' here are not caught.
	''' </summary>
	Friend Sub Save()
		XmlDoc.Save(PreferenceFullFilename)
	End Sub

	Friend Property DontShowAgainGettingStarted As Boolean
		Get
			' TryParse accepts "True" or "False" in any case; an empty or unreadable value leaves
			' b False.
			Dim b As Boolean : Boolean.TryParse(GetAttributeValue(cGettingStarted), b) : Return b
		End Get
		Set(value As Boolean)
			' ToString gives "True" or "False", which the getter parses back.
			SetAttributeValue(cGettingStarted, value.ToString)
		End Set
	End Property

	Friend Property DateFormatInText As String
		Get
			Return GetAttributeValue(cDateFormatInText)
		End Get
		Set(value As String)
			SetAttributeValue(cDateFormatInText, value)
		End Set
	End Property

	Friend Property DateFormatInFilePath As String
		Get
			Return GetAttributeValue(cDateFormatInFilePath)
		End Get
		Set(value As String)
			SetAttributeValue(cDateFormatInFilePath, value)
		End Set
	End Property

	Friend Property Suffix As String
		Get
			Return GetAttributeValue(cSuffix)
		End Get
		Set(value As String)
			SetAttributeValue(cSuffix, value)
		End Set
	End Property

	Friend Property TemplateFolder As String
		Get
			Return GetAttributeValue(cTemplatePath)
		End Get
		Set(value As String)
			' Besides storing the path, the setter seeds the folder with WebPage.html and
			' EmailBody.html copied from AppPath; the folder must already exist for the copy to
			' work.
			SetAttributeValue(cTemplatePath, value)
	
			' Existing files in the template folder are never overwritten, and a file missing from
			' AppPath is simply skipped.
			If Not File.Exists(Path.Combine(value, "WebPage.html")) Then
				If File.Exists(Path.Combine(AppPath, "WebPage.html")) Then
					File.Copy(Path.Combine(AppPath, "WebPage.html"), Path.Combine(value, "WebPage.html"))
				End If
			End If

			If Not File.Exists(Path.Combine(value, "EmailBody.html")) Then
				If File.Exists(Path.Combine(AppPath, "EmailBody.html")) Then
					File.Copy(Path.Combine(AppPath, "EmailBody.html"), Path.Combine(value, "EmailBody.html"))
				End If
			End If
		End Set
	End Property

	Friend Property ProcedurenameSingle As String
		Get
			Return GetAttributeValue(cProcedurenameSingle)
		End Get
		Set(value As String)
			SetAttributeValue(cProcedurenameSingle, value)
		End Set
	End Property

	Friend Property ProcedurenameAll As String
		Get
			Return GetAttributeValue(cProcedurenameAll)
		End Get
		Set(value As String)
			SetAttributeValue(cProcedurenameAll, value)
		End Set
	End Property

	Friend Property ProcedurenameSelected As String
		Get
			Return GetAttributeValue(cProcedurenameSelected)
		End Get
		Set(value As String)
			SetAttributeValue(cProcedurenameSelected, value)
		End Set
	End Property

	Friend Property FriendlynameSingle As String
		Get
			Return GetAttributeValue(cFriendlynameSingle)
		End Get
		Set(value As String)
			SetAttributeValue(cFriendlynameSingle, value)
		End Set
	End Property

	Friend Property FriendlynameSelected As String
		Get
			Return GetAttributeValue(cFriendlynameSelected)
		End Get
		Set(value As String)
			SetAttributeValue(cFriendlynameSelected, value)
		End Set
	End Property

	Friend Property FriendlynameAll As String
		Get
			Return GetAttributeValue(cFriendlynameAll)
		End Get
		Set(value As String)
			SetAttributeValue(cFriendlynameAll, value)
		End Set
	End Property

	Friend Property SaveDocuments() As Boolean
		Get
			Dim b As Boolean : Boolean.TryParse(GetAttributeValue(cSaveDocuments), b) : Return b
		End Get
		Set(value As Boolean)
			SetAttributeValue(cSaveDocuments, value.ToString)
		End Set
	End Property

	Friend Property Overwrite() As Boolean
		Get
			Dim b As Boolean : Boolean.TryParse(GetAttributeValue(cOverwrite), b) : Return b
		End Get
		Set(value As Boolean)
			SetAttributeValue(cOverwrite, value.ToString)
		End Set
	End Property

	Friend Property CreateMacro() As Boolean
		Get
			Dim b As Boolean : Boolean.TryParse(GetAttributeValue(cCreateMacro), b) : Return b
		End Get
		Set(value As Boolean)
			SetAttributeValue(cCreateMacro, value.ToString)
		End Set
	End Property

	Friend Property RecordDocument() As Boolean
		Get
			Dim b As Boolean : Boolean.TryParse(GetAttributeValue(cRecordDocument), b) : Return b
		End Get
		Set(value As Boolean)
			SetAttributeValue(cRecordDocument, value.ToString)
		End Set
	End Property

	Friend Property DocumentFolder As String
		Get
			Return GetAttributeValue(cDocumentPath)
		End Get
		Set(value As String)
			SetAttributeValue(cDocumentPath, value)
		End Set
	End Property

	''' <summary>
	''' Checks each ribbon group's id, then the ids of the controls under the group's first child
	''' node; the first match with a parsable visible attribute decides the result. Example: a
	''' control with id "btnRun" and visible "true" returns True. When nothing matches, the result
	''' is False.
	''' </summary>
	Friend Function ControlVisible(controlId As String) As Boolean
		Dim visible As Boolean

		Dim nodes As XmlNodeList = XmlDoc.SelectNodes("/preferences/ribbon/groups/group")
		Try
			For n = 0 To nodes.Count - 1
				If nodes(n).Attributes("id").Value = controlId Then
					If Boolean.TryParse(nodes(n).Attributes("visible").Value, visible) Then Return visible
				End If
				' A group with no child nodes, or an element without an id attribute, raises an
				' error that ends the search through the handler, which returns False.
				For c = 0 To nodes(n).ChildNodes(0).ChildNodes.Count - 1
					If nodes(n).ChildNodes(0).ChildNodes(c).Attributes("id").Value = controlId Then
						If Boolean.TryParse(nodes(n).ChildNodes(0).ChildNodes(c).Attributes("visible").Value, visible) Then Return visible
					End If
				Next c
			Next n
		Catch ex As Exception
			ReportError(ex)
		End Try

		Return visible
	End Function

	Private Function PreferenceNodeAttribute(name As String) As Xml.XmlAttribute
		Try
			Select Case name
				Case cTemplatePath
					Return XmlDoc.SelectSingleNode("/preferences/template/textbox[@name='" & name & "']").Attributes(cValue)
				Case cSuffix, cDocumentPath
					Return XmlDoc.SelectSingleNode("/preferences/save/textbox[@name='" & name & "']").Attributes(cValue)
				Case cSaveDocuments, cOverwrite
					Return XmlDoc.SelectSingleNode("/preferences/save/checkbox[@name='" & name & "']").Attributes(cValue)
				Case cCreateMacro, cRecordDocument
					Return XmlDoc.SelectSingleNode("/preferences/extras/checkbox[@name='" & name & "']").Attributes(cValue)
				Case cDateFormatInFilePath, cDateFormatInText
					Return XmlDoc.SelectSingleNode("/preferences/formatting/textbox[@name='" & name & "']").Attributes(cValue)
				Case cProcedurenameSingle, cProcedurenameAll, cProcedurenameSelected, cFriendlynameSingle, cFriendlynameAll, cFriendlynameSelected
					Return XmlDoc.SelectSingleNode("/preferences/naming/textbox[@name='" & name & "']").Attributes(cValue)
				Case cGettingStarted
					Return XmlDoc.SelectSingleNode("/preferences/dontshowagain/checkbox[@name='" & name & "']").Attributes(cValue)
			End Select
		Catch
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' Parameter is untyped; a setting that cannot be found reads as String.Empty.
	''' </summary>
	Private Function GetAttributeValue(attributeName) As String
		Dim value As String = String.Empty

		Dim attr As XmlAttribute = PreferenceNodeAttribute(attributeName)
		If attr IsNot Nothing Then value = attr.Value

		Return value
	End Function

	''' <summary>
	''' Silently does nothing when the element is missing; value arrives untyped and is converted to
	''' String on assignment.
	''' </summary>
	Private Sub SetAttributeValue(attributeName, value)
		Dim attr As XmlAttribute = PreferenceNodeAttribute(attributeName)
		If attr IsNot Nothing Then attr.Value = value
	End Sub

End Class
