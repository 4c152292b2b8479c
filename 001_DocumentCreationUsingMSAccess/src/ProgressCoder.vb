''' <summary>
''' Produces tab-indented lines of VBA source that create, advance and check a Form_ProgressDialog
''' progress bar inside a generated record loop. The constructor turns off UseProgressAllowed when
''' ModuleInsertionManager.TestProgress cannot find the progress modules. SetCounter and
''' SaveCreatedDocument decide which lines are emitted.
''' </summary>
Friend Class ProgressCoder

	Friend Property SetCounter As Boolean
	Friend Property UseProgressAllowed As Boolean
	Friend Property SaveCreatedDocument As Boolean

	Sub New()
		UseProgressAllowed = True

		Dim foundProgress As Boolean
		' The ModuleInsertionManager contains the code that moves the
		' progress modules to their correct workbooks. Use that code 
		' to check wether the module were copied correctly.
		Dim mgr As New ModuleInsertionManager
		foundProgress = mgr.TestProgress

		' test if all needed modules are available
		If Not foundProgress Then UseProgressAllowed = False
	End Sub

	''' <summary>
	''' With SetCounter, the counter is declared and iRecords is read from .RecordCount, so the
	''' lines belong inside a With block on a recordset; without it, i and iRecords are used but not
	''' declared here. An indent of 2 prefixes each line with two tabs.
	''' </summary>
	Friend Function InitLines(indent As Integer) As List(Of String)
		Dim list As New List(Of String)

		If SetCounter Then
			list.Add($"{New String(vbTab, indent)}Dim i As Long")
			list.Add($"{New String(vbTab, indent)}Dim iRecords As Long: iRecords = .RecordCount")
		End If
		list.Add($"{New String(vbTab, indent)}Dim diag As IProgressBar: Set diag = New Form_ProgressDialog")
		list.Add($"{New String(vbTab, indent)}diag.Configure ""Creating documents"", ""Starting ..."", 0, iRecords")
		list.Add($"{New String(vbTab, indent)}diag.Show")

		Return list
	End Function

	Friend Function CancelLine(indent As Integer) As String
		' Emitted inside the loop; jumps to a HandleExit label that the surrounding generated code
		' must contain.
		Return $"{New String(vbTab, indent)}If diag.CancelIsPressed Then GoTo HandleExit"
	End Function

	Friend Function UpdateLines(indent As Integer) As List(Of String)
		Dim list As New List(Of String)

		If SetCounter Then list.Add($"{New String(vbTab, indent)}i = i + 1")
		list.Add($"{New String(vbTab, indent)}diag.Value = i")
		If SaveCreatedDocument Then
			' Relies on strFullFileName, GetBaseName and GetExtensionName existing in the
			' generated code, and yields text such as "Last created: Letter.docx (3 - 10)".
			list.Add($"{New String(vbTab, indent)}diag.Status = ""Last created: "" & GetBaseName(strFullFileName) & ""."" & GetExtensionName(strFullFileName) & "" ("" & i & "" - "" & iRecords & "")""")
		Else
			list.Add($"{New String(vbTab, indent)}diag.Status = i & "" documents created out of "" & iRecords")
		End If

		Return list
	End Function

End Class
