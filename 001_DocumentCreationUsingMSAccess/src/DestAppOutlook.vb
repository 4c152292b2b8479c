' Builds the Outlook email destination by wrapping an embedded DestAppHTML instance that is
' flagged as used by Outlook, so template handling and most code-line generation simply forward to
' it. On top of that, the class emits VBA that creates an Outlook MailItem from the first
' configured mail item, fills its addresses and HTML body from the filler, adds attachments and
' then displays, sends or saves it. The constructor also starts a background worker that reads
' contact email addresses from Outlook through late-bound COM, stores them in Emails and then
' raises GetOutlookAccountsComplete. The mail lines rely on the Account and application variables
' declared by CreateAppCodeLines earlier in the same generated procedure.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Access
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Access.Dao
Imports UiAppKnowledgeReleaseII
Imports DocumentCreationUsingMSAccess.My.Resources

Friend Class DestAppOutlook
    Inherits DestApp
    Friend Const AppName As String = "Outlook"
    ''' <summary>
    ''' Only the first entry is read, and only when it is an OutlookMail; any other content produces
    ''' no mail code.
    ''' </summary>
    Friend Property Items As New List(Of OutlookItem)
    ''' <summary>
    ''' Filled asynchronously; until GetOutlookAccountsComplete fires, readers see the empty list
    ''' created here.
    ''' </summary>
    Friend Property Emails As New List(Of String)
#Region "+ PROPERTIES +"
    Friend Shared Property ProgId As String = "Outlook.Application"
    ''' <summary>
    ''' Delegate that produces the HTML body and most code lines for this destination.
    ''' </summary>
    Friend DestAppHTML As New DestAppHTML
#End Region
#Region "+   EVENT   +"
    ''' <summary>
    ''' Raised with Nothing as sender and arguments once the address lookup ends, even when it
    ''' collected nothing.
    ''' </summary>
    Friend Event GetOutlookAccountsComplete As EventHandler
#End Region

#Region "======================== OUTLOOK WIZARD FORM ========================"
#Region " GET EMAIL ACCOUNTS "

    ''' <summary>
    ''' Constructing an instance immediately starts the Outlook contact lookup in the background.
    ''' </summary>
    Friend Sub New()
        Name = AppName
        DestAppHTML.UsedByOutlook = True
        DefaultTemplateExtension = DestAppHTML.DefaultTemplateExtension
        FillerVarName = DestAppHTML.FillerVarName
        GUID = "{00062FFF-0000-0000-C000-000000000046}"
        AppVarName = "appOutlook"

        GetOutlookAccounts()

        FileDialogFilters = DestAppHTML.FileDialogFilters
    End Sub
    ''' <summary>
    ''' Adds the references handled by the base class, then those the HTML delegate needs for its
    ''' own generated code.
    ''' </summary>
    Friend Overrides Sub AddReference()
        MyBase.AddReference()
        DestAppHTML.AddReference()
    End Sub
    ''' <summary>
    ''' Emits the procedure prologue: for procedureName "Invoice" the third line is If Not
    ''' SelectEmailAccount(appOutlook, "Invoice", Account) Then GoTo HandleExit, so the generated
    ''' procedure needs a HandleExit label and a SelectEmailAccount routine.
    ''' </summary>
    Friend Overrides Function CreateAppCodeLines(procedureName As String) As List(Of String)
        Dim codeLines As New List(Of String)
        codeLines.Add(New String(vbTab, 1) & "Dim " & AppVarName & " As Outlook.Application: Set " & AppVarName & " = New Outlook.Application")
        codeLines.Add(New String(vbTab, 1) & "Dim Account As Outlook.Account")
        codeLines.Add(New String(vbTab, 1) & String.Format("If Not SelectEmailAccount({0}, ""{1}"", Account) Then GoTo HandleExit", AppVarName, procedureName))
        Return codeLines
    End Function
    Friend Overrides Function SetFillerCodeLine(indent As Integer) As String
        Return DestAppHTML.SetFillerCodeLine(indent)
    End Function
    Friend Overrides Function FillAttachmentLine() As String
        Return DestAppHTML.FillAttachmentLine
    End Function
    Friend Overrides Function FillElementLine(useDatasheet As Boolean) As String
        Return DestAppHTML.FillElementLine(useDatasheet)
    End Function
    Friend Overrides Function FillTableCodeLine(indent As Integer, bookmark As String) As String
        Return DestAppHTML.FillTableCodeLine(indent, bookmark)
    End Function
    Friend Overrides Function FillPictureLine() As String
        Return DestAppHTML.FillPictureLine()
    End Function
    Friend Overrides Function FillListCodeLine() As String
        Return DestAppHTML.FillListCodeLine()
    End Function
    Friend Overrides Function FillInsertFileLine() As String
        Return DestAppHTML.FillInsertFileLine()
    End Function
    ''' <summary>
    ''' Returns an empty list when Items is empty or its first entry is not an OutlookMail, and sets
    ''' DocumentVarName to "mimEmail" as a side effect even then. To, CC, BCC and Subject are
    ''' inserted unquoted, so they must already be valid VBA expressions.
    ''' </summary>
    Friend Function CreateMailCodeLines(indent As Integer, creator As DocumentProcessCreatorCore) As List(Of String)
        Dim result As New List(Of String)
        DocumentVarName = "mimEmail"
        Dim hasInspector As Boolean = False
        Dim hasFileVariable As Boolean = False
        If Items.Count > 0 AndAlso TypeOf Items(0) Is OutlookMail Then
            Dim item As OutlookMail = CType(Items(0), OutlookMail)
            result.Add(New String(vbTab, indent) & "Dim " & DocumentVarName & " As " & AppName & ".MailItem")
            result.Add(New String(vbTab, indent) & "Set " & DocumentVarName & " = " & AppVarName & ".CreateItem(olMailItem)")
            result.Add(New String(vbTab, indent) & "If Not Account Is Nothing Then")
            result.Add(New String(vbTab, indent + 1) & DocumentVarName & ".Sender = Account.CurrentUser.AddressEntry")
            result.Add(New String(vbTab, indent + 1) & DocumentVarName & ".SendUsingAccount = Account")
            result.Add(New String(vbTab, indent) & "End If")
            ' To is always emitted, whereas CC, BCC and Subject are skipped when empty.
            result.Add(New String(vbTab, indent) & DocumentVarName & ".To = " & item.To)
            If Not String.IsNullOrEmpty(item.CC) Then result.Add(New String(vbTab, indent) & DocumentVarName & ".CC = " & item.CC)
            If Not String.IsNullOrEmpty(item.BCC) Then result.Add(New String(vbTab, indent) & DocumentVarName & ".BCC = " & item.BCC)
            If Not String.IsNullOrEmpty(item.Subject) Then result.Add(New String(vbTab, indent) & DocumentVarName & ".Subject = " & item.Subject)
            result.Add(New String(vbTab, indent) & DocumentVarName & ".HTMLBody = " & FillerVarName & ".HTML")
            If item.Attachments.Count > 0 Then
                For Each filePath As String In item.Attachments
                    ' Paths that exist on disk become quoted literals; any other entry is treated
                    ' as a name to resolve inside Access.
                    If File.Exists(filePath) Then
                        result.Add(New String(vbTab, indent) & DocumentVarName & ".Attachments.Add """ & filePath & """")
                    Else ' ASSUME QUERY OBJECT
                        ' Forms are the default; only the Table and Query wizard object types
                        ' switch the Access object type.
                        Dim objectType As AcObjectType = AcObjectType.acForm
                        Select Case creator.DocumentCreationWizard.ObjectType
                            Case DocumentProcessCreatorCore.AccessObjectType.Table : objectType = AcObjectType.acTable
                            Case DocumentProcessCreatorCore.AccessObjectType.Query : objectType = AcObjectType.acQuery
                        End Select
                        ' Calls the Access-side FriendlyNameToProcedureName routine, whose result
                        ' names a procedure that the generated code calls to obtain the file path;
                        ' an empty result drops the attachment without any output.
                        Dim fileFullName As String = AccessHelper.Application.Run("FriendlyNameToProcedureName", filePath, creator.DocumentCreationWizard.ObjectName, objectType)
                        If Not String.IsNullOrEmpty(fileFullName) Then
                            ' strFile is declared once, for the first attachment that needs it.
                            If Not hasFileVariable Then result.Add(New String(vbTab, indent) & "Dim strFile as String")
                            hasFileVariable = True
                            result.Add(New String(vbTab, indent) & "strFile = " & fileFullName & "()")
                            result.Add(New String(vbTab, indent) & DocumentVarName & ".Attachments.Add strFile")
                        End If
                    End If
                Next filePath
            End If
            ' MailAction and the dcMailAction enum must exist where this code is placed.
            result.Add(New String(vbTab, indent) & "Select Case MailAction")
            result.Add(New String(vbTab, indent) & "Case dcMailAction.Display")
            ' Processing all records shows each mail normally; otherwise the mail is shown
            ' non-modally through its inspector and minimized, and hasInspector records that the
            ' variable exists.
            If creator.Records = DocumentProcessCreatorCore.ProcessRecord.All Then
                result.Add(New String(vbTab, indent + 1) & DocumentVarName & ".Display")
            Else
                hasInspector = True
                result.Add(New String(vbTab, indent + 1) & "Dim inspector As Outlook.Inspector: Set Inspector = " & DocumentVarName & ".GetInspector")
                result.Add(New String(vbTab, indent + 1) & "inspector.Display False")
                result.Add(New String(vbTab, indent + 1) & "inspector.WindowState = olMinimized")

            End If
            result.Add(New String(vbTab, indent) & "Case dcMailAction.Send")
            result.Add(New String(vbTab, indent + 1) & DocumentVarName & ".Send")
            result.Add(New String(vbTab, indent) & "Case dcMailAction.Draft")
            ' Closing with olSave keeps the mail as a saved draft instead of sending it.
            result.Add(New String(vbTab, indent + 1) & DocumentVarName & ".Close olSave")
            result.Add(New String(vbTab, indent) & "End Select")
            ' The release is emitted only when the inspector branch declared the variable.
            If hasInspector Then result.Add(New String(vbTab, indent) & "Set inspector = Nothing")
            result.Add(New String(vbTab, indent) & "Set " & DocumentVarName & " = Nothing")
        End If
        Return result
    End Function
    Friend Overrides Function FillerPrefix() As String
        Return DestAppHTML.FillerPrefix
    End Function

    ''' <summary>
    ''' Opening reuses template creation with no default name or base file; the caller argument is
    ''' ignored and 1 is passed.
    ''' </summary>
    Friend Overrides Function OpenTemplate(templateFile As String, temporaryFile As String, xml As XDocument, Optional visible As Boolean = True, Optional caller As Integer = 0) As Boolean
        DestAppHTML.Preferences = Preferences
        Return CreateTemplate(templateFile, Nothing, temporaryFile, Nothing, xml, visible, 1)
    End Function
    ''' <summary>
    ''' Copies Preferences into the delegate first so the HTML template uses this destination's
    ''' settings; caller is always forwarded as 1.
    ''' </summary>
    Friend Overloads Overrides Function CreateTemplate(templateFile As String, defaultTemplateFileName As String, temporaryFile As String, basedOnFile As String, xml As XDocument, Optional visible As Boolean = True, Optional caller As Integer = 0) As Boolean
        DestAppHTML.Preferences = Preferences
        Return DestAppHTML.CreateTemplate(templateFile, defaultTemplateFileName, temporaryFile, basedOnFile, xml, visible, 1)
    End Function
    ''' <summary>
    ''' Runs GetEmails off the calling thread; the completion handler disposes the worker and raises
    ''' the event.
    ''' </summary>
    Private Sub GetOutlookAccounts()
        Dim bg As New BackgroundWorker
        AddHandler bg.DoWork, AddressOf GetEmailAccounts_DoWork
        AddHandler bg.RunWorkerCompleted, AddressOf GetEmailAccounts_Completed
        bg.RunWorkerAsync()
    End Sub
    Private Sub GetEmailAccounts_Completed(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
        CType(sender, BackgroundWorker).Dispose()
        RaiseEvent GetOutlookAccountsComplete(Nothing, Nothing)
    End Sub
    Private Sub GetEmailAccounts_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Emails = GetEmails()
    End Sub
#End Region
#Region " GET EMAIL ADDRESSES "

    ''' <summary>
    ''' Reuses a running Outlook if one exists, otherwise starts one and quits it afterwards. Every
    ''' exception is swallowed, so the result is whatever was collected before a failure, sorted
    ''' with the default string comparer and with duplicates kept.
    ''' </summary>
    Private Function GetEmails() As List(Of String)

        Dim outApp As Object = Nothing
        Dim managedOutApp As Boolean = False
        Dim result As New List(Of String)

        Try
            Try
                outApp = Marshal.GetActiveObject("Outlook.Application")
            Catch

            End Try

            If outApp Is Nothing Then
                ' If this throws, the outer Catch ends the lookup and an empty list is returned.
                outApp = CreateObject("Outlook.Application")
                managedOutApp = True
            End If

            If Not outApp Is Nothing Then

                Dim contacts As List(Of Object) = Nothing

                contacts = GetListOfContacts(outApp)

                If Not contacts Is Nothing Then

                    For Each contact As Object In contacts

                        ' Reads Email1Address to Email3Address; a contact with addresses in slots
                        ' 1 and 3 only contributes two entries, because an empty slot 2 is
                        ' skipped.
                        Dim Count As Integer = 1
                        Do
                            Dim emailAddress As String = Nothing
                            Try
                                emailAddress = contact.GetType().InvokeMember(String.Format("Email{0}Address", Count.ToString()), BindingFlags.GetProperty, Nothing, contact, Nothing)
                                ' An address containing "=Exchange Administrative" is not added
                                ' and ends the reading of that contact. A missing address throws
                                ' here, the error is ignored, and the empty check below skips it.
                                If emailAddress.IndexOf("=Exchange Administrative", StringComparison.OrdinalIgnoreCase) <> -1 Then Exit Do
                            Catch
                            End Try
                            If Not String.IsNullOrEmpty(emailAddress) Then result.Add(emailAddress)
                            Count += 1
                        Loop While Count <= 3
                        ' Contacts returned by GetListOfContacts are owned by this loop and
                        ' released once read.
                        Helper.MarshalReleaseComObject(contact)

                    Next

                End If

                ' Only an instance this method started is quit, so a user's running Outlook stays
                ' open.
                If managedOutApp Then outApp.GetType().InvokeMember("Quit", BindingFlags.Public Or BindingFlags.InvokeMethod Or BindingFlags.Instance, Nothing, outApp, Nothing)

            End If
        Catch
        Finally
            If Not outApp Is Nothing Then Helper.MarshalReleaseComObject(outApp)
        End Try

        result.Sort()

        Return result
    End Function
    ''' <summary>
    ''' Collects ContactItem objects from the two default folders chosen by ids 10 and 30 of the
    ''' MAPI namespace. Items whose TypeName does not contain "ContactItem" are released at once,
    ''' and the kept ones are left for the caller to release.
    ''' </summary>
    Private Function GetListOfContacts(app As Object) As List(Of Object)

        Dim contacts As List(Of Object) = Nothing

        Dim cont, rep, ns, firstFolder, theSecoFolder As Object
        cont = Nothing
        firstFolder = Nothing
        theSecoFolder = Nothing
        rep = Nothing
        ns = Nothing

        Try
            ' Created first inside the Try, so a later error still returns the non-null partial
            ' list.
            contacts = New List(Of Object)

            Dim Params As Object() = {"MAPI"}
            ns = app.GetType().InvokeMember("GetNamespace", BindingFlags.Public Or BindingFlags.InvokeMethod Or BindingFlags.Instance, Nothing, app, Params)
            Params = {10}

            Try
                firstFolder = ns.GetType().InvokeMember("GetDefaultFolder", BindingFlags.InvokeMethod, Nothing, ns, Params)
            Catch
                'Ignore

            End Try


            If Not firstFolder Is Nothing Then
                cont = firstFolder.GetType().InvokeMember("Items", BindingFlags.GetProperty, Nothing, firstFolder, Nothing)
                Dim itemCount As Integer = cont.GetType().InvokeMember("Count", BindingFlags.GetProperty, Nothing, cont, Nothing)
                ' Outlook item collections are 1-based, hence the loop runs from 1 to Count.
                For index As Integer = 1 To itemCount Step 1
                    Params = {index}
                    rep = cont.GetType().InvokeMember("Item", BindingFlags.InvokeMethod, Nothing, cont, Params)
                    If (TypeName(rep).Contains("ContactItem")) Then contacts.Add(rep) Else Helper.MarshalReleaseComObject(rep)
                Next
                Helper.MarshalReleaseComObject(cont)
                ' Cleared after release so the Finally block does not release it again; the second
                ' folder reuses this variable and Finally releases that one.
                cont = Nothing
            End If

            Params = {30}

            Try
                theSecoFolder = ns.GetType().InvokeMember("GetDefaultFolder", BindingFlags.InvokeMethod, Nothing, ns, Params)
            Catch
                'Ignore

            End Try

            If Not theSecoFolder Is Nothing Then
                cont = theSecoFolder.GetType().InvokeMember("Items", BindingFlags.GetProperty, Nothing, theSecoFolder, Nothing)
                Dim itemCount As Integer = cont.GetType().InvokeMember("Count", BindingFlags.GetProperty, Nothing, cont, Nothing)
                For index As Integer = 1 To itemCount Step 1
                    Params = {index}
                    rep = cont.GetType().InvokeMember("Item", BindingFlags.InvokeMethod, Nothing, cont, Params)
                    If (TypeName(rep).Contains("ContactItem")) Then contacts.Add(rep) Else Helper.MarshalReleaseComObject(rep)
                Next
            End If

        Catch ex As Exception
            ' Failures are shown to the user and the contacts gathered so far are still returned.
            MessageBox.Show(ex.Message)
        Finally

            If Not IsNothing(cont) Then Helper.MarshalReleaseComObject(cont)
            If Not IsNothing(firstFolder) Then Helper.MarshalReleaseComObject(firstFolder)
            If Not IsNothing(theSecoFolder) Then Helper.MarshalReleaseComObject(theSecoFolder)
            If Not IsNothing(ns) Then Helper.MarshalReleaseComObject(ns)

        End Try

        Return contacts
    End Function
#End Region
#End Region

    ''' <summary>
    ''' Probes only on the first call and caches the outcome in _isOutlookSupported; the warning,
    ''' however, is shown on every call while the cached value is False.
    ''' </summary>
    Friend Overloads Shared Function IsOutlookSupported() As Boolean
        If Not _isOutlookSupported.HasValue Then
            _isOutlookSupported = False ' DEFAULT TO BEING PESSIMISTIC
            Dim outApp As Object = Nothing
            Dim managedOutApp As Boolean = False
            Try
                outApp = Marshal.GetActiveObject(ProgId)
            Catch
            End Try

            If outApp Is Nothing Then
                ' CreateObject throws when the ProgId is not registered, meaning there is no
                ' desktop Outlook.
                Try
                    outApp = CreateObject(ProgId)
                    managedOutApp = True
                Catch
                End Try
            End If
            If outApp IsNot Nothing Then
                _isOutlookSupported = True
                ' Only an instance created by this probe is quit and released; a running one is
                ' left as it is.
                If managedOutApp Then
                    outApp.GetType().InvokeMember("Quit", BindingFlags.Public Or BindingFlags.InvokeMethod Or BindingFlags.Instance, Nothing, outApp, Nothing)
                    Helper.MarshalReleaseComObject(outApp)
                End If
            End If
        End If
        If Not _isOutlookSupported Then MessageBox.Show(Connect.Handle, "Email processes require the Outlook desktop version as the active email client.",
                                                        AppSettings.AppProduct, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Return _isOutlookSupported.Value
    End Function
    ''' <summary>
    ''' Nothing means Outlook has not been probed yet; otherwise it holds the result of the first
    ''' probe.
    ''' </summary>
    Private Shared _isOutlookSupported As Boolean?

End Class
