' Holds the settings for generating VBA document-creation procedures in an Access project, and
' Execute turns them into code. Execute builds one creator for each non-empty procedure name.
' Unless running as a unit test, it then inserts the module through ModuleInsertionManager. Next
' it calls CreateCode on every creator. If requested, it starts a short timer that later brings
' the VBA editor's code pane to the front.
Imports System.Windows.Forms

Friend Class DocumentCreationWizard
    ''' <summary>
    ''' One-shot timer created by Execute only when OpenVBE is set; TimerTick stops and disposes it
    ''' on the first tick.
    ''' </summary>
    Private _timer As System.Windows.Forms.Timer = Nothing

    ''' <summary>
    ''' Backing field for CurrentProjectPath; stays Nothing until first read or explicitly set.
    ''' </summary>
    Private _currentProjectPath As String = Nothing

    Friend Property DestinationApplication As DestApp

    Friend Property ProcedureNameSingleRecord As String

    Friend Property FriendlyNameSingleRecord As String

    Friend Property ProcedureNameAllRecords As String

    Friend Property FriendlyNameAllRecords As String

    Friend Property ProcedureNameSelectedRecords As String

    Friend Property FriendlyNameSelectedRecords As String

    Friend Property TemplateFile As String

    Friend Property ObjectType As DocumentProcessCreatorCore.AccessObjectType

    Friend Property ObjectName As String

    Friend Property ModuleName As String = Nothing

    Friend Property Elements As New Generic.List(Of AccessControl)

    Friend Property AllElements As New Generic.List(Of AccessControl)

    Friend Property UseDatasheet As Boolean

    Friend Property StartFromButton As Boolean

    Friend Property OpenVBE As Boolean

    Friend Property IsPreview As Boolean

    Friend Property SaveCreatedDocument As Boolean

    Friend Property UseSaveAsDialog As Boolean

    Friend Property OverwriteExistingFile As Boolean

    Friend Property AddSuffix As Boolean

    Public Property Suffix As String

    Friend Property AllowReplacingExistingFile As Boolean

    Friend Property UseSaveAsDialogIfFileAlreadyExists As Boolean

    Friend Property Folder As String = Nothing

    Friend Property FileName As String = Nothing

    Friend Property CloseDocumentAfterSaving As Boolean

    Friend Property RecordDocuments As Boolean

    Friend Property SaveAsType As SaveAsType = Nothing

    Friend Property FilterIndex As Integer

    ''' <summary>
    ''' Execute appends to this list and never clears it, so a second Execute call adds the same
    ''' creators again; creators added beforehand also get CreateCode called.
    ''' </summary>
    Friend Property Creators As New List(Of DocumentProcessCreatorCore)

    Friend Property IsUnitTest As Boolean

    Friend Property GeneratedCodeLines As List(Of String) = Nothing

    Friend Property CloseIntermediate As Boolean

    Friend Property DeleteIntermediate As Boolean

    Friend Property OpenExportedDocument As Boolean

    Friend Property CreateMacroSingleRecord As Boolean

    Friend Property CreateMacroSelectedRecords As Boolean

    Friend Property CreateMacroAllRecords As Boolean

    Friend Property TempFile As String = Nothing

    Friend Property CurrentProjectPath As String
        Get
            ' A null or empty value triggers a lazy read of the open Access project's path, which
            ' is then cached; an assigned path is used as-is without touching Access.
            If String.IsNullOrEmpty(_currentProjectPath) Then
                _currentProjectPath = AccessHelper.Application.CurrentProject.Path
            End If
            Return _currentProjectPath
        End Get
        Set(value As String)
            _currentProjectPath = value
        End Set
    End Property

    Public Property Exception As Exception = Nothing

    Friend Function Execute() As Boolean
        ' Each of the three procedure names that is non-empty adds one creator, so zero to three
        ' are added, in the order single, all, selected; names are normalized with a 255 limit and
        ' "_" as arguments.
        If Not String.IsNullOrEmpty(ProcedureNameSingleRecord) Then
            _Creators.Add(New SingleDocumentProcessCreator() With {
                    .DocumentCreationWizard = Me,
                    .ProcedureName = Helper.NormalizeVBAName(ProcedureNameSingleRecord, 255, "_"),
                    .FriendlyName = FriendlyNameSingleRecord,
                    .CreateMacro = CreateMacroSingleRecord
                    })
        End If
        If Not String.IsNullOrEmpty(ProcedureNameAllRecords) Then
            _Creators.Add(New AllDocumentsProcessCreator() With {
                    .DocumentCreationWizard = Me,
                    .ProcedureName = Helper.NormalizeVBAName(ProcedureNameAllRecords, 255, "_"),
                    .FriendlyName = FriendlyNameAllRecords,
                    .CreateMacro = CreateMacroAllRecords
                    })
        End If
        If Not String.IsNullOrEmpty(ProcedureNameSelectedRecords) Then
            _Creators.Add(New SelectedDocumentsProcessCreator() With {
                    .DocumentCreationWizard = Me,
                    .ProcedureName = Helper.NormalizeVBAName(ProcedureNameSelectedRecords, 255, "_"),
                    .FriendlyName = FriendlyNameSelectedRecords,
                    .CreateMacro = CreateMacroSelectedRecords
                    })
        End If
        ' Module insertion runs only when there is at least one creator and this is not a unit
        ' test; if it fails, Execute returns False before any code is created.
        If _Creators.Count > 0 Then
            If Not IsUnitTest Then
                If Not New ModuleInsertionManager() With {.DocumentCreationWizard = Me}.Execute Then
                    Return False
                End If
            End If
        End If

        For Each creator In _Creators
            creator.CreateCode()
        Next

        ' Showing the code pane is deferred 200 ms through the message loop instead of being done
        ' inline, so it happens after Execute has returned.
        If OpenVBE AndAlso Not IsUnitTest Then
            _timer = New System.Windows.Forms.Timer() With {.Interval = 200}
            AddHandler _timer.Tick, AddressOf TimerTick
            _timer.Start()
        End If

        Return True
    End Function

    Private Sub TimerTick(sender As Object, e As EventArgs)
        ' Stopping and disposing first makes the tick run exactly once.
        _timer.Stop()
        _timer.Dispose()

        ' Any failure while showing the pane, including a missing active code pane, is ignored so
        ' the tick never throws.
        Try
            AccessHelper.Application.VBE.ActiveCodePane.Show()
        Catch ex As Exception
        End Try
    End Sub

End Class
