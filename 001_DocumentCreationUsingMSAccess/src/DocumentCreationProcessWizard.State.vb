Imports System.IO
Imports Microsoft.Office.Interop

Partial Public Class DocumentCreationProcessWizard
    Inherits System.Windows.Forms.Form

    'The text of this const is "{0}templates.txt" and is a filespec of the file containing
    'recently accessed template file specs where {0} is replaced by the name of the destination app.
    'It is assigned to the global variable _lastUsedTemplatesFile. 

    'Used to access the destination application instance.

    'path to most recently used folders.
    Private _lastUsedFolder As String = Path.Combine(AppSettings.AppDataFolder, "lastused")


    'set of _templates available
    Private _templates As New List(Of String)

    'initial folder for choosing the basedon template file.
    Private _initialBasedOnFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)

    'initial folder for choosing a document to be mailed.
    Private _initialDocumentFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)

    'folder most recently used to add an attachment.

    ''' <summary>
    ''' This returns the live list, not a copy. Changes made by callers change the wizard's
    ''' elements.
    ''' </summary>
    Friend ReadOnly Property Elements As List(Of AccessControl)
        Get
            Return _elements
        End Get
    End Property

    'The Elements of the form being manipulated. 
    'Each element is a control on the form.
    Private _elements As New List(Of AccessControl)

    'Elements that have been selected by the user
    Private _selectedElements As New List(Of AccessControl)

    'Current page index.
    Private _currentWizardPageIndex As WizardPageIndex = WizardPageIndex.Source


    'Wizard pages


    'This FileSystemWatcher is used to watch the location of the temp file.

    'When _destApp is an app in the Microsoft Office collection, this field 
    'represents a file with an extension of .doc, .xls, or .mdb. The file may
    'not have an extension if the specified file is one of the mail
    'formats.
    'Description - This is the file selected from the "Save As" page.

    'The name of the template file.

    'The name of the BaseOn template file chosen during the template selection stage.

    Private _subFormControls As New List(Of AccessControl)
    Private _procedureName As New List(Of String)
    Private _friendlyName As New List(Of String)

    'A list of existing macro / procedure names
    Private _existingProcedures As New List(Of String)

    'Each page visited for the first time is added to _visitedPages
    Private _visitedPages As New Stack(Of WizardPageIndex)

    ''' <summary>
    ''' This list parallels the wizard pages list and is populated with the help pages
    ''' for each page. SetPageIndex(i) sets _currentWizardPageIndex to WizardPageIndex i which
    ''' in turn sets the page to the same index in wizardPage and the corresponding help page to the
    ''' same index in _panelHelpPages. 
    ''' </summary>
    Private _panelHelpPages As New List(Of String) From {"wizard/data-source.htm",
                                                         "wizard/email.htm#recipients",
                                                         "wizard/email.htm#subject",
                                                         "wizard/template.htm",
                                                         "mail-options.htm",
                                                         "wizard/email.htm#attachments",
                                                         "wizard/single-Or-multiple.htm",
                                                         "wizard/single-record.htm",
                                                         "wizard/single-record.htm",
                                                         "wizard/single-record.htm",
                                                         "wizard/save-as.htm",
                                                         "wizard/save-as-type.htm",
                                                         "wizard/save-as-folder.htm",
                                                         "wizard/save-as-filename.htm",
                                                         "wizard/save-as-no-automatic-overwriting.htm",
                                                         "wizard/save-as-type.htm#intermediate-files",
                                                         "wizard/index.htm#vba-code-generator"}

    'See Preferences class.
    Private _prefs As New Preferences


    'List of Acceess processes running immediately before creating a
    'intermediate document.
    Private _existingDestAppProcesses As New List(Of Integer)

    'List of files to delete when exiting.
    Private _filesToDeleteOnClose As New List(Of String)

    Private _selectedObjectType As Access.AcObjectType = Access.AcObjectType.acForm

    ''' <summary>
    ''' MailOptions starts out listed here, so it is the one page excluded by default.
    ''' </summary>
    Private _pagesNotIncluded As New List(Of WizardPageIndex) From {
        WizardPageIndex.MailOptions
    }

    Friend FileDialogFilters As New List(Of SaveAsType)

    Private Property SingleRecordProcedureName As String
        Get
            ' The name counts only while its checkbox is ticked. Otherwise the getter returns
            ' Nothing, whatever the text box holds. A ticked box with a blank name returns "", not
            ' Nothing.
            If CheckBoxSingle.Checked Then
                Return TextBoxProcedureNameSingleRecord.Text.Trim()
            Else
                Return Nothing
            End If
        End Get
        Set(value As String)
            ' The setter writes the text even when the checkbox is unticked.
            TextBoxProcedureNameSingleRecord.Text = value
        End Set
    End Property

    Private Property AllRecordsProcedureName As String
        Get
            If CheckBoxAll.Checked Then
                Return TextBoxProcedureNameAllRecords.Text.Trim()
            Else
                Return Nothing
            End If
        End Get
        Set(value As String)
            TextBoxProcedureNameAllRecords.Text = value
        End Set
    End Property

    Private Property SelectedRecordsProcedureName As String
        Get
            If CheckBoxSelected.Checked Then
                Return TextBoxProcedureNameSelectedRecords.Text.Trim()
            Else
                Return Nothing
            End If
        End Get
        Set(value As String)
            TextBoxProcedureNameSelectedRecords.Text = value
        End Set
    End Property

    Private Property SingleRecordFriendlyName As String
        Get
            ' A blank friendly name falls back to the trimmed procedure name, even if the checkbox
            ' is unticked. For example, friendly "" and procedure " Foo " give "Foo". Both blank
            ' give "".
            Dim name As String = TextBoxFriendlyNameSingleRecord.Text.Trim()
            If String.IsNullOrEmpty(name) Then
                name = TextBoxProcedureNameSingleRecord.Text.Trim()
            End If
            Return name
        End Get
        Set(value As String)
            TextBoxFriendlyNameSingleRecord.Text = value
        End Set
    End Property

    Private Property AllRecordsFriendlyName As String
        Get
            ' Same fallback as the single-record name: the trimmed procedure name is used when the
            ' friendly name is blank.
            Dim name As String = TextBoxFriendlyNameAllRecords.Text.Trim()
            If String.IsNullOrEmpty(name) Then
                name = TextBoxProcedureNameAllRecords.Text.Trim()
            End If
            Return name
        End Get
        Set(value As String)
            TextBoxFriendlyNameAllRecords.Text = value
        End Set
    End Property

    Private Property SelectedRecordsFriendlyName As String
        Get
            ' Same fallback as the single-record name: the trimmed procedure name is used when the
            ' friendly name is blank.
            Dim name As String = TextboxFriendlyNameSelectedRecords.Text.Trim()
            If String.IsNullOrEmpty(name) Then
                name = TextBoxProcedureNameSelectedRecords.Text.Trim()
            End If
            Return name
        End Get
        Set(value As String)
            TextboxFriendlyNameSelectedRecords.Text = value
        End Set
    End Property


    Friend Sub New(destinationApp As DestApp)
        InitializeComponent()

        ' Field initializers run before this body, so _lastUsedFolder is already set here. For
        ' example, an app named "Mail" gives "<AppDataFolder>\lastused\Mailtemplates.txt".
        _lastUsedTemplatesFile = Path.Combine(_lastUsedFolder, String.Format(LastUsedTemplatesFile, destinationApp.Name))
        _destApp = destinationApp
        ' This replaces the shared current instance, so code reading DestApp.Current afterwards
        ' sees this wizard's app.
        DestApp.Current = _destApp
        'Must set destination app name in the following.
        CheckBoxDeleteIntermediate.Text = "Delete " & _destApp.Name & " intermediate document"
        CheckBoxCloseIntermediate.Text = "Close " & _destApp.Name & " intermediate document"
        If TypeOf _destApp Is DestAppOutlook Then
            ' Only the Outlook app loads accounts. The event may be raised off the UI thread,
            ' which is why AppendContacts marshals its call.
            AddHandler CType(_destApp, DestAppOutlook).GetOutlookAccountsComplete, AddressOf GetOutlookAccountsComplete
        End If
    End Sub
    Private Sub GetOutlookAccountsComplete(sender As Object, e As EventArgs)
        ' ToArray hands AppendContacts its own array, so the list it adds from is fixed when this
        ' call is made.
        AppendContacts(CType(_destApp, DestAppOutlook).Emails.ToArray)
    End Sub

    Public Sub AppendContacts(value As String())
        ' Controls may only be touched on the thread that created them. A call from any other
        ' thread is re-posted to the UI thread.
        If Me.InvokeRequired Then
            Dim method As New Action(Of String())(AddressOf AppendContacts)

            ' The array is wrapped in an Object array so it arrives as the single String()
            ' argument. Passed bare, it would be taken as the argument list, with one argument per
            ' string. BeginInvoke queues the call and returns at once without waiting for it.
            Me.BeginInvoke(method, New Object() {value})
            Return
        End If

        LabelPleaseWait.Visible = False
        ' Clearing first means a repeated completion replaces the list instead of appending
        ' duplicates.
        ListBoxContacts.Items.Clear()
        ListBoxContacts.Items.AddRange(value)
    End Sub

    ''' <summary>
    ''' Sets the index of the next page and selects the corresponding page.
    ''' </summary>
    ''' <param name="index"></param>
    Friend Sub SetPageIndex(index As WizardPageIndex)
        ' The index is stored before SelectWizardPage runs, because the page to show is not passed
        ' to it.
        _currentWizardPageIndex = index

        SelectWizardPage()
    End Sub


    ''' <summary>
    ''' Add a page to the _visitedPages stack if not encountered before.
    ''' </summary>
    ''' <param name="pageIndex"></param>
    Friend Sub AddVisitedPage(pageIndex As WizardPageIndex)
        ' A page already on the stack is not pushed again, so the stack keeps each page once, in
        ' order of first visit. Contains scans the whole stack, which is cheap for this small page
        ' count.
        If Not _visitedPages.Contains(pageIndex) Then
            _visitedPages.Push(pageIndex)
        End If
    End Sub


    Friend Sub SetTempFile(filename As String)
        _tempFile = filename

        ' The filename must include an existing directory. A bare name gives an empty directory,
        ' and the FileSystemWatcher constructor throws on an empty path.
        _tempFileWatcher = New FileSystemWatcher(Path.GetDirectoryName(_tempFile))
        ' The filter limits events to this one file name inside the watched folder.
        _tempFileWatcher.Filter = Path.GetFileName(_tempFile)
        AddHandler _tempFileWatcher.Created, AddressOf TempFileCreated
        ' Created and Changed share one handler, so TempFileCreated can run several times for a
        ' single save. It runs on a thread-pool thread, not the UI thread.
        AddHandler _tempFileWatcher.Changed, AddressOf TempFileCreated
        ' Raising is enabled only after both handlers are attached, so no early event goes
        ' unhandled.
        _tempFileWatcher.EnableRaisingEvents = True
    End Sub

End Class
