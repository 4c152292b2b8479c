Imports System.IO

''' <summary>
''' Copies VBA standard modules, class modules and user forms from text files in the application
''' folder into the open Access project. A component is skipped when a component of that name is
''' already there. The class also picks the module name that the wizard will write generated code
''' into.
''' </summary>
Public Class ModuleInsertionManager
    Friend Const ProgressClass = "IProgressBar"
    Friend Const ProgressForm = "ProgressDialog"
    Friend Const DocumentCreationModule = "DocumentCreation"
    Friend Const DocumentCreationHelperModule = "DocumentCreationHelpers"
    Friend Const DocumentCreationAttributesModule = "DocumentCreationAttributes"
    ''' <summary>
    ''' A numbered document creation module is reused only while it holds fewer than this many
    ''' procedures. Once a module reaches 20, Execute tries the next suffix.
    ''' </summary>
    Private Const MaxDCProceduresInModule As Integer = 20
    Private Const DocumentCreationMessagesModule = "DocumentCreationMessages"
    Private Const TempModule = "Temp4TOPS"
    Private Const AccessControlModule = "AccessControl"
    ''' <summary>
    ''' Format pattern where {0} becomes the destination application's filler prefix, so a prefix of
    ''' "X" gives the class name "XFiller".
    ''' </summary>
    Private Const DestAppFillerClass = "{0}Filler"
    Private Const SelectedRecordsClass = "SelectedRecords"
    Private Const TimerModule = "Timer"
    Private Const DocumentsTableModule = "DocumentsTable"

    ''' <summary>
    ''' These are snapshots of component names taken from AccessHelper. ImportModuleIfNecessary
    ''' checks against them, so the matching list must be loaded before that call. They are not
    ''' refreshed after an import.
    ''' </summary>
    Private _standardModuleList As New List(Of String)
    Private _classModuleList As New List(Of String)
    Private _msformModuleList As New List(Of String)

    ''' <summary>
    ''' When this is Nothing, Execute imports only the four shared standard modules and sets no
    ''' module name.
    ''' </summary>
    Friend Property DocumentCreationWizard As DocumentCreationWizard = Nothing
    Friend Property Action As String = Nothing
    ''' <summary>
    ''' Ensures that any insertions can occur.  E.g., the progress class can be inserted
    ''' </summary>
    ''' <returns>True if the progress class and form are available</returns>
    Friend Function TestProgress() As Boolean
        Try
            ' Loaded first because ImportModuleIfNecessary checks the progress class against this
            ' list.
            _classModuleList = AccessHelper.ClassModules()
            ImportModuleIfNecessary(ProgressClass, Microsoft.Vbe.Interop.vbext_ComponentType.vbext_ct_ClassModule)
            ' The form goes in through LoadFromText rather than VBComponents.Import, and only when
            ' no form of that name exists.
            If Not AccessHelper.Forms(False).Contains(ProgressForm) Then
                Dim strFormFilename As String = Path.Combine(AppSettings.AppPath(), "ProgressDialog.txt")
                If Not File.Exists(strFormFilename) Then
                    Throw New FileNotFoundException("File " & strFormFilename & " not found")
                End If
                AccessHelper.Application.LoadFromText(Microsoft.Office.Interop.Access.AcObjectType.acForm,
                                                      ProgressForm,
                                                      strFormFilename)
            End If
        Catch ex As Exception
            ' Any failure, including a missing source file, is reported here and turned into False
            ' so the caller can stop.
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Imports the modules a document creation run needs and stores on the wizard the name of the
    ''' module to receive generated code. If an import fails partway, the modules already imported
    ''' stay in the project and False is returned.
    ''' </summary>
    Friend Function Execute() As Boolean
        Dim blnExists As Boolean
        Try
            _standardModuleList = AccessHelper.StandardModules()
            _classModuleList = AccessHelper.ClassModules()

            ImportModuleIfNecessary(DocumentCreationMessagesModule, Microsoft.Vbe.Interop.vbext_ComponentType.vbext_ct_StdModule)
            ImportModuleIfNecessary(DocumentCreationAttributesModule, Microsoft.Vbe.Interop.vbext_ComponentType.vbext_ct_StdModule)
            ImportModuleIfNecessary(DocumentCreationHelperModule, Microsoft.Vbe.Interop.vbext_ComponentType.vbext_ct_StdModule)
            ImportModuleIfNecessary(AccessControlModule, Microsoft.Vbe.Interop.vbext_ComponentType.vbext_ct_StdModule)

            If DocumentCreationWizard IsNot Nothing Then
                ImportModuleIfNecessary(String.Format(DestAppFillerClass, DocumentCreationWizard.DestinationApplication.FillerPrefix()),
                                        Microsoft.Vbe.Interop.vbext_ComponentType.vbext_ct_ClassModule)

                If TypeOf DocumentCreationWizard.DestinationApplication Is DestAppOutlook Then
                    ' Loaded only on this path because the only MSForm import happens here.
                    _msformModuleList = AccessHelper.MSFormsModules()
                    ImportModuleIfNecessary("DocumentCreationOutlookHelpers", Microsoft.Vbe.Interop.vbext_ComponentType.vbext_ct_StdModule)
                    ImportModuleIfNecessary("EmailAccountSelection", Microsoft.Vbe.Interop.vbext_ComponentType.vbext_ct_MSForm)
                End If

                If DocumentCreationWizard.StartFromButton Then
                    ImportModuleIfNecessary(SelectedRecordsClass, Microsoft.Vbe.Interop.vbext_ComponentType.vbext_ct_ClassModule)
                    ImportModuleIfNecessary(TimerModule, Microsoft.Vbe.Interop.vbext_ComponentType.vbext_ct_StdModule)
                End If

                If DocumentCreationWizard.RecordDocuments Then
                    ImportModuleIfNecessary(DocumentsTableModule, Microsoft.Vbe.Interop.vbext_ComponentType.vbext_ct_StdModule)
                End If

                If DocumentCreationWizard.IsPreview Then
                    ' A preview always targets the fixed temporary module, never a numbered one.
                    DocumentCreationWizard.ModuleName = TempModule
                Else
                    ' Work out name of next available DC module
                    Dim strModuleName As String = DocumentCreationModule & DocumentCreationWizard.DestinationApplication.Name & "{0}"
                    Dim strSuffix As String = String.Empty
                    Dim intSuffix As Integer = 0
                    ' The first candidate has an empty suffix, then "1", "2" and so on follow. For
                    ' example, if the unsuffixed module has 20 procedures and the module with
                    ' suffix "1" has 5, suffix "1" is chosen. A name not yet present is also
                    ' chosen, and a new module will be created under it.
                    While Not blnExists
                        Dim strNewModuleName As String = String.Format(strModuleName, strSuffix)
                        ' The module list is queried again on each pass rather than read from
                        ' _standardModuleList.
                        If AccessHelper.StandardModules().Contains(strNewModuleName) Then
                            If AccessHelper.ModuleProcedures(strNewModuleName, True).Count < MaxDCProceduresInModule Then
                                ' Assigning the formatted name also drops the "{0}", so the value
                                ' is final when the loop ends.
                                strModuleName = strNewModuleName
                                blnExists = True
                            End If
                        Else
                            strModuleName = strNewModuleName
                            blnExists = True
                        End If
                        intSuffix += 1
                        strSuffix = intSuffix.ToString()
                    End While
                    DocumentCreationWizard.ModuleName = strModuleName
                End If
            End If
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
            Return False
        End Try

        Return True
    End Function

    Private Sub ImportModuleIfNecessary(moduleName As String, moduleType As Microsoft.Vbe.Interop.vbext_ComponentType)
        Dim moduleFilename As String
        Dim moduleList As List(Of String)

        ' The component type picks both the list to check and the file extension. Any type other
        ' than a standard module or MSForm is treated as a class (.cls).
        If moduleType = Microsoft.Vbe.Interop.vbext_ComponentType.vbext_ct_StdModule Then
            moduleList = _standardModuleList
            moduleFilename = Path.Combine(AppSettings.AppPath(), moduleName & ".bas")
        ElseIf moduleType = Microsoft.Vbe.Interop.vbext_ComponentType.vbext_ct_MSForm Then
            ' The reference is ensured before the existence check, so it is added even when the
            ' form is already present.
            AccessHelper.AddReferenceIfNotExist("MSForms", "{0D452EE1-E08F-101A-852E-02608C4D0BB4}")   ' former MSForm2 GUID
            moduleList = _msformModuleList
            moduleFilename = Path.Combine(AppSettings.AppPath(), moduleName & ".frm")
        Else
            moduleList = _classModuleList
            moduleFilename = Path.Combine(AppSettings.AppPath(), moduleName & ".cls")
        End If
        ' Names are compared without regard to case, matching how VBA treats component names.
        If Not moduleList.Contains(moduleName, StringComparer.OrdinalIgnoreCase) Then
            If File.Exists(moduleFilename) Then
                AccessHelper.Application.VBE.ActiveVBProject.VBComponents.Import(moduleFilename)
                ' Saving straight after the import keeps the new module in the database.
                AccessHelper.Application.DoCmd.Save(Microsoft.Office.Interop.Access.AcObjectType.acModule, moduleName)
            Else
                ' Callers catch this and report it as a failed action.
                Throw New FileNotFoundException("File " & moduleFilename & " not found")
            End If
        End If
    End Sub
End Class
