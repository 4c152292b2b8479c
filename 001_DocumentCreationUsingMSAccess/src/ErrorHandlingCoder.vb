''' <summary>
''' Emits the VBA error handler that starts at the HandleError label, choosing its cases from
''' Boolean flags set before CreateCode is called. Each flagged error number gets a Case with a
''' message box; with no flags set, a generic ErrorHandle call is emitted instead. The tail either
''' resumes at HandleExit or asks whether to go on.
''' </summary>
Friend Class ErrorHandlingCoder
    Friend Property HandleError3021 As Boolean
    Friend Property HandleError5152 As Boolean
    Friend Property HandleError5356 As Boolean
    Friend Property HandleErrorCreateFolder As Boolean
    'ErrorLine "Outlook does not recognize one or more names"
    Friend Property HandleErrorOutlookNotRecognizeNames As Boolean
    Friend Property SingleRecord As Boolean
    Friend Property IsPreview As Boolean

    ''' <summary>
    ''' Builds the MsgBox line. A variable name is appended after the description, so
    ''' "strFullFileName" gives MsgBox "Error " &amp; Err.Number &amp; ": " &amp; Err.Description
    ''' &amp; " " &amp; strFullFileName, vbExclamation.
    ''' </summary>
    Private Function ErrorMessage(Optional VariableName As String = "") As String
        Dim s As String = ""
        If Len(VariableName) > 0 Then
            s = "& "" "" & " & VariableName
        End If
        Return Replace("MsgBox ""Error "" & Err.Number & "": "" & Err.Description[0], vbExclamation", "[0]", " " & s)

    End Function

    Friend Function CreateCode() As List(Of String)

        ' This label is the target of the On Error GoTo HandleError that the save code turns back
        ' on.
        Dim lstCode As New List(Of String) From {"HandleError:"}
        Dim lstErrHandling As New List(Of String)
        Dim lst5152 As New List(Of String)
        If HandleError5152 Then
            lstErrHandling.Add(New String(ControlChars.Tab, 1) & "Case 5152 'This is not a valid file name")
            lstErrHandling.Add(New String(ControlChars.Tab, 2) & ErrorMessage("strFullFileName"))
        End If
        If HandleError5356 Then
            lstErrHandling.Add(New String(ControlChars.Tab, 1) & "Case 5356 'Word cannot save this file because it is already open elsewhere")
            lstErrHandling.Add(New String(ControlChars.Tab, 2) & ErrorMessage())
        End If
        If HandleError3021 Then
            lstErrHandling.Add(New String(ControlChars.Tab, 1) & "Case 3021 'No current record")
            lstErrHandling.Add(New String(ControlChars.Tab, 2) & ErrorMessage())
            ' Only the no-current-record case leaves at once; the other cases fall through to the
            ' common tail below.
            lstErrHandling.Add(New String(ControlChars.Tab, 2) & "Resume HandleExit")
        End If
        If HandleErrorOutlookNotRecognizeNames Then
            ' This case shows the message and then displays the mimEmail item.
            lstErrHandling.Add(New String(ControlChars.Tab, 1) & "Case -2147467259 'Outlook does not recognize one or more names")
            lstErrHandling.Add(New String(ControlChars.Tab, 2) & ErrorMessage())
            lstErrHandling.Add(New String(ControlChars.Tab, 2) & "mimEmail.Display")
        End If
        If lstErrHandling.Count > 0 Then
            lstCode.Add(New String(ControlChars.Tab, 1) & "Select Case Err.Number")
            lstCode.AddRange(lstErrHandling)
            lstCode.Add(New String(ControlChars.Tab, 1) & "End Select")
        Else
            lstErrHandling.Add(New String(ControlChars.Tab, 1) & ErrorMessage())
            ' Without specific cases, the generic call carries a {0} placeholder that this method
            ' leaves unfilled.
            lstCode.Add(New String(ControlChars.Tab, 1) & "ErrorHandle Err, ""{0}""")
        End If

        ' With a single record the handler ends at HandleExit. Otherwise OK resumes at the
        ' statement after the error, and Cancel stops processing.
        If SingleRecord Then
            lstCode.Add(New String(ControlChars.Tab, 1) & "Resume HandleExit")
        Else
            lstCode.Add(New String(ControlChars.Tab, 1) & "Select Case MsgBox(buttons:=vbOKCancel + vbExclamation, prompt:=ContinueProcessing)")
            lstCode.Add(New String(ControlChars.Tab, 1) & "Case vbOK")
            lstCode.Add(New String(ControlChars.Tab, 2) & "Resume Next")
            lstCode.Add(New String(ControlChars.Tab, 1) & "Case vbCancel")
            lstCode.Add(New String(ControlChars.Tab, 2) & "Resume HandleExit")
            lstCode.Add(New String(ControlChars.Tab, 1) & "End Select")
        End If

        Return lstCode

    End Function
End Class
