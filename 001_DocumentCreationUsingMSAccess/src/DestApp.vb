' Describes one target application for document generation and holds its settings, its live COM
' objects and overridable hooks. Most hooks return empty text, an empty list or False in this base
' class, and the subclasses chosen by GetAppByName supply the real values. The template workflow
' runs in order: GetCOMAddIn locates the add-in, SetAddinData connects it and passes parameters,
' BringToFront shows the application window, and ReleaseAppObjects frees every COM object the
' instance holds. The Shared Current property holds one instance for the whole program.
Imports System.IO.Path
Imports System.Diagnostics
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Office.Core
Imports System.Xml.Linq

Friend Class DestApp
    ''' <summary>
    ''' Composite format string whose {0} placeholder is filled when the message is formatted.
    ''' </summary>
    Friend Const TemplateDesignerIsNotInstalled As String = "{0} Template Designer is not installed!"
    ''' <summary>
    ''' Shared across the whole program and Nothing until something assigns it.
    ''' </summary>
    Friend Shared Property Current As DestApp = Nothing

    Friend Property GUID As String
    Friend Property DefaultTemplateExtension As String
    Friend Property TemplateBasedOnFilter As String
    Friend Property Name As String
    ''' <summary>
    ''' Initialized before the constructor body runs, so CreateSaveAsTypeList overrides called from
    ''' New can add to it.
    ''' </summary>
    Friend Property SaveAsDocumentTypes As List(Of SaveAsType) = New List(Of SaveAsType)
    ''' <summary>
    ''' Upper bound used by BookmarkNormalizeName, which counts only the normalized name and not the
    ''' subFormId prefix.
    ''' </summary>
    Friend Property MaxBookmarkNameLength As Integer = 255
    ''' <summary>
    ''' Starts as Nothing, unlike SaveAsDocumentTypes, so callers must assign it before use.
    ''' </summary>
    Friend Property FileDialogFilters As List(Of SaveAsType) = Nothing
    Friend Property FillerVarName As String
    Friend Property DocumentVarName As String
    Friend Property DocumentsCollectionName As String
    Friend Property AppVarName As String
    Friend Property AppHwnd As IntPtr
    Friend Property AddinTypeId As String
    Friend Property ProcessName As String = String.Empty
    ''' <summary>
    ''' Sent to the add-in as "1" or "0" by SetAddinData.
    ''' </summary>
    Friend Property HasLicenseKey As Boolean

    'Object values to be releases
    Friend Property Preferences As Preferences = Nothing
    ''' <summary>
    ''' These fields hold live COM references, and ReleaseAppObjects releases each one and sets it
    ''' back to Nothing.
    ''' </summary>
    Friend Application As Object = Nothing
    Friend Addin As COMAddIn = Nothing
    Friend ComAddins As COMAddIns = Nothing
    Friend Documents As Object = Nothing
    Friend Document As Object = Nothing
    Friend AddInObject As Object = Nothing

    Friend Sub New()
        ' The overridable call dispatches to the subclass version, so each target fills its own
        ' list.
        CreateSaveAsTypeList()
    End Sub

    Friend Overridable Sub AddReference()
        ' Nothing is added when GUID is empty, so targets without a type library skip the
        ' reference.
        If Not String.IsNullOrEmpty(GUID) Then AccessHelper.AddReferenceIfNotExist(Name, GUID)
    End Sub

    Friend Overridable Function FillerPrefix() As String
        Return Name
    End Function

    Friend Overridable Sub CreateSaveAsTypeList()
    End Sub

    ''' <summary>
    ''' Keeps letters and underscores and drops every other character except digits. A digit is kept
    ''' only after something is already kept, and a leading digit becomes "x". For example,
    ''' "1st-Name" gives "x", then "xst", then "xstName". Empty input returns Nothing, and input
    ''' with nothing kept returns just subFormId or Nothing.
    ''' </summary>
    Friend Overridable Function BookmarkNormalizeName(name As String, Optional subFormId As String = Nothing) As String
        Dim bookmark As String = Nothing
        If String.IsNullOrEmpty(name) Then Return bookmark
        For Each c As Char In name
            If Char.IsLetter(c) OrElse c = "_"c Then
                bookmark &= c
            ElseIf Char.IsDigit(c) Then
                If String.IsNullOrEmpty(bookmark) Then
                    bookmark &= "x"
                Else
                    bookmark &= c
                End If
            Else
                Continue For
            End If
            ' Checked only after an append, so output stops exactly at MaxBookmarkNameLength, and
            ' skipped characters never trigger it.
            If bookmark.Length = MaxBookmarkNameLength Then Exit For
        Next
        ' Prepended after the length cap, so a prefixed result can be longer than
        ' MaxBookmarkNameLength.
        If subFormId IsNot Nothing Then bookmark = subFormId & bookmark
        Return bookmark
    End Function

    Friend Overridable Function CreateAppCodeLines(procedureName As String) As List(Of String)
        Return New List(Of String)
    End Function

    Friend Overridable Function SetDocCodeLine(indent As Integer) As String
        Return String.Empty
    End Function

    Friend Overridable Function SetFillerCodeLine(indent As Integer) As String
        Return String.Empty
    End Function

    Friend Overridable Function UpdateFieldsCodeLine(indent As Integer) As List(Of String)
        Return New List(Of String)
    End Function

    Friend Overridable Function SaveAsCodeLine(indent As Integer, fileFormat As String, Optional addToRecentFiles As Boolean = True) As String
        Return String.Empty
    End Function

    Friend Overridable Function ActivateCodeLine(indent As Integer) As String
        Return String.Empty
    End Function

    Friend Overridable Function ExportCodeLine(exportType As String) As String
        Return String.Empty
    End Function

    Friend Overridable Function FillListCodeLine() As String
        Return String.Empty
    End Function

    Friend Overridable Function FillElementLine(useDatasheet As Boolean) As String
        Return String.Empty
    End Function

    Friend Overridable Function FillPictureLine() As String
        Return String.Empty
    End Function

    Friend Overridable Function FillAttachmentLine() As String
        Return String.Empty
    End Function

    Friend Overridable Function AddHyperlinkLine() As String
        ' Returns a format template for a generated code line: {0} takes the bookmark name and {1}
        ' the control name, and the doubled quotes produce literal quotes in the output.
        Return FillerVarName & ".AddHyperlink Bookmark:=""{0}"", Value:=ControlValue(Control:=!{1}, UseDisplayValue:=False)"
    End Function

    Friend Overridable Function FillInsertOleObjectLine() As String
        Return String.Empty
    End Function

    Friend Overridable Function FillInsertFileLine() As String
        Return String.Empty
    End Function

    Friend Overridable Function FillTableCodeLine(indent As Integer, bookmark As String) As String
        Return String.Empty
    End Function

    Friend Overridable Function CloseDocumentLines(indent As Integer, save As Boolean) As List(Of String)
        Dim save_opt As String = If(save, "True", "False")
        ' The indent is a count of tabs. With indent 2, DocumentVarName "doc" and save True, the
        ' result is two tabs followed by "doc.Close True".
        Return New List(Of String) From {New String(CChar(vbTab), indent) & DocumentVarName & ".Close " & save_opt}
    End Function

    Friend Overridable Function OpenTemplate(templateFile As String, temporaryFile As String, xml As XDocument, Optional visible As Boolean = True, Optional caller As Integer = 0) As Boolean
        ' The base class reports failure, so only subclasses that override this can open a
        ' template.
        Return False
    End Function

    Friend Overridable Function CreateTemplate(templateFile As String, defaultTemplateFile As String, temporaryFile As String, basedOn As String, xml As XDocument, Optional visible As Boolean = True, Optional caller As Integer = 0) As Boolean
        Return False
    End Function

    Friend Overridable Sub Quit(Optional appIsHidden As Boolean = False)
    End Sub

    ''' <summary>
    ''' Without a caption, asks the application object for its active window handle and ignores any
    ''' error. With a caption, scans the processes of that name. If neither gives a handle, falls
    ''' back to the main window of the last process returned.
    ''' </summary>
    Friend Overridable Function GetAppHwnd(processName As String, caption As String, app As Object) As IntPtr
        Dim hwnd As IntPtr = IntPtr.Zero
        If String.IsNullOrEmpty(caption) Then
            Try
                hwnd = New IntPtr(CInt(app.activewindow.hwnd))
            Catch ex As Exception
            End Try
        Else
            ' Find window
            For Each proc As Process In Process.GetProcessesByName(processName)
                ' The loop has no Exit For, so the last matching process wins, and a process with
                ' an empty title also counts as a match.
                If proc.MainWindowTitle.Contains(caption) OrElse String.IsNullOrEmpty(proc.MainWindowTitle) Then
                    hwnd = proc.MainWindowHandle
                End If
            Next
        End If
        If hwnd = IntPtr.Zero Then
            Dim processes() As Process = Process.GetProcessesByName(processName)
            ' May still be zero if that process has no main window, and callers check for zero.
            If processes.Length > 0 Then hwnd = processes(processes.Length - 1).MainWindowHandle
        End If
        Return hwnd
    End Function

    Friend Sub GetCOMAddIn(application As Object)
        Try
            ' The property is read through reflection because the application is late bound, and a
            ' failure leaves ComAddins as Nothing.
            ComAddins = CType(application.GetType().InvokeMember("COMAddIns", Reflection.BindingFlags.GetProperty,
                        Nothing, application, Nothing), COMAddIns)
        Catch
        End Try
        If ComAddins Is Nothing Then Exit Sub
        Try
            ' A lookup failure leaves Addin as Nothing.
            Addin = ComAddins.Item(AddinTypeId)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Requires Addin to be set by GetCOMAddIn first, because Addin.Connect is read outside any
    ''' Try. Returns False when connecting fails or the parameters cannot be passed.
    ''' </summary>
    Friend Function SetAddinData(temporaryFile As String, xml As XDocument, createTemplate As Boolean) As Boolean
        If Not Addin.Connect Then
            Try
                Addin.Connect = True
            Catch e As Exception
                MessageBox.Show(Connect.Handle, Name & " Template Designer is not connected!", AppSettings.AppProduct(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
        End If

        Try
            ' Kept in a field so ReleaseAppObjects can release it later.
            AddInObject = Addin.Object
            With AddInObject
                'this will add a parameter which the Template Settings UserForm in the add-in will check
                'and display if TempFile exists and is not equal to vbNullString.
                .AddParameter("TempFile", temporaryFile)
                'this parameter makes the add-in create a new template instead of opening an existing one.
                If createTemplate Then .AddParameter("NewTemplate", "1")
                'this parameter contains all field information
                .AddParameter("XML", xml.ToString)
                'this parameter is used to disable Online/Offline control because only the development version (MS Access database) has a license key.
                .AddParameter("HasLicenseKey", If(HasLicenseKey, "1", "0"))
                'For Outlook we do not need ShowTaskPane
                Try
                    .ShowTaskPane()
                Catch ex As Exception
                End Try
            End With
        Catch e As Exception
            ' Any failure while passing parameters is reported and ends the call with False.
            Helper.ReportError(e, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
            Return False
        End Try
        Return True
    End Function

    Friend Sub BringWindowToFront(hwnd As IntPtr)
        Dim placement As New Unmanaged.WindowPlacement
        Unmanaged.GetWindowPlacement(hwnd, placement)
        ' A showCmd of 2 means the window is minimized, and it is restored first so that bringing
        ' it to the foreground actually shows it.
        If placement.showCmd = 2 Then Unmanaged.ShowWindow(hwnd, Unmanaged.ShowWindowCommands.Restore)
        Unmanaged.SetForegroundWindow(hwnd)
    End Sub

    Friend Overridable Sub BringToFront(templateFile As String)
        Dim args() As Object = {True}
        ' Sets Visible to True through reflection, with the value passed as the single argument.
        Application.GetType().InvokeMember("Visible", Reflection.BindingFlags.SetProperty, Nothing, Application, args)
        Dim caption As String = Nothing
        If Not String.IsNullOrEmpty(templateFile) Then
            ' Only the file name with its extension is used, and GetAppHwnd matches it as a
            ' substring of window titles.
            caption = GetFileName(templateFile)
        End If
        AppHwnd = GetAppHwnd(ProcessName, caption, Application)
        ' A zero handle means no window was found, so activation is skipped.
        If AppHwnd <> IntPtr.Zero Then BringWindowToFront(AppHwnd)
    End Sub

    Friend Shared Function GetFilters(application As Object) As List(Of SaveAsType)
        Dim filters As New List(Of SaveAsType)
        Dim fileDialog As Microsoft.Office.Core.FileDialog = Nothing
        Dim fileDialogFilter As Microsoft.Office.Core.FileDialogFilter = Nothing

        Try
            ' DestApp could be Word, Excel, PowerPoint or Visio
            Dim args() As Object = {MsoFileDialogType.msoFileDialogSaveAs}
            fileDialog = CType(application.GetType.InvokeMember("FileDialog", Reflection.BindingFlags.GetProperty,
                        Nothing, application, args), Microsoft.Office.Core.FileDialog)
            ' DestApp could be Word, Excel, PowerPoint or Visio
            ' Microsoft.Office.Core.FileDialog object members which are MemberTypes.Field
            ' found by InvokeMember method can not be used in With ... End With statement
            ' or late bound by VBA object because the # of required parameters does not match
            ' they has to be early bound
            For i As Integer = 1 To fileDialog.Filters.Count
                fileDialogFilter = fileDialog.Filters(i)
                ' Office's filters are 1-based, and Index keeps that number. On an error, the
                ' filters collected so far are still returned.
                filters.Add(New SaveAsType With {.Description = fileDialogFilter.Description, .Extensions =
                   fileDialogFilter.Extensions, .Index = i})
            Next
        Catch e As Exception
            Helper.ReportError(e, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
        Finally
            ' Only the dialog and the filter assigned last are released here.
            If fileDialog IsNot Nothing Then Helper.MarshalReleaseComObject(fileDialog)
            If fileDialogFilter IsNot Nothing Then Helper.MarshalReleaseComObject(fileDialogFilter)
        End Try
        Return filters
    End Function

    Friend Sub ReleaseAppObjects()
        Try
            ' Make sure to release all automation objects
            If Document IsNot Nothing Then Helper.MarshalReleaseComObject(Document)
            If AddInObject IsNot Nothing Then Helper.MarshalReleaseComObject(AddInObject)
            If Addin IsNot Nothing Then Helper.MarshalReleaseComObject(Addin)
            If ComAddins IsNot Nothing Then Helper.MarshalReleaseComObject(ComAddins)
            If Documents IsNot Nothing Then Helper.MarshalReleaseComObject(Documents)
            If Application IsNot Nothing Then Helper.MarshalReleaseComObject(Application)
            Application = Nothing
            Documents = Nothing
            Document = Nothing
            ComAddins = Nothing
            Addin = Nothing
            AddInObject = Nothing
        Catch
        End Try

        ' Release Automation objects
        GC.Collect()
        ' Two collect-and-wait passes finalize wrappers freed by the first pass, so no .NET
        ' references to the COM objects are left.
        GC.WaitForPendingFinalizers()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    Friend Overridable Function GetValueOfEnumMemberByName(enumMemberName As String) As Integer
        ' The base class maps every name to 0.
        Return 0
    End Function

    Friend Shared Function GetAppByName(appName As String) As DestApp
        ' The match is exact and case-sensitive, and any other name returns Nothing.
        If appName = "Word" Then
            Return New DestAppWord
        ElseIf appName = "Excel" Then
            Return New DestAppExcel
        ElseIf appName = "PowerPoint" Then
            Return New DestAppPowerPoint
        ElseIf appName = "HTML" Then
            Return New DestAppHTML
        ElseIf appName = "Outlook" Then
            Return New DestAppOutlook
        Else
            Return Nothing
        End If
    End Function

    Friend Function CreateFilter(description As String, extensions As String) As String
        ' Builds a "description|pattern" filter entry. CreateFilter("Text", "*.txt") gives "Text
        ' (*.txt)|*.txt".
        Return String.Format("{0} ({1})|{1}", description, extensions)
    End Function

End Class
