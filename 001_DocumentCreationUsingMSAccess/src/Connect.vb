' Runs a COM add-in inside Microsoft Access. On connection it takes the Access application object
' and checks whether Access is the runtime; for full Access it also subscribes to VBA project add
' and remove events through a COM connection point. Ribbon markup comes from an embedded resource,
' and every ribbon callback is forwarded to the shared RibbonManager, which the project events
' also drive. Disconnection undoes that subscription and releases the Access COM references before
' forcing garbage collection. A demo folder is unpacked from a zip beside the add-in whenever that
' folder is missing from My Documents.
#Region "Imports directives"
Imports System.IO
Imports System.Reflection
Imports System.Security
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes

Imports Extensibility
Imports Microsoft.Office.Core
Imports Microsoft.Vbe.Interop
#End Region

''' <summary>
''' The Guid and ProgId attributes fix the COM identity under which the add-in is registered and
''' created by the host.
''' </summary>
<Guid("04FB55A2-DC4A-4806-9037-438DD93DD996"), ComVisible(True), _
ProgId("quariTix.Connect")> _
Public Class Connect
    Implements IDTExtensibility2
    Implements IRibbonExtensibility

#Region "Member variables"
    Private Shared _connectMode As ext_ConnectMode
    ''' <summary>
    ''' Set only when visual styles cannot be enabled during a connection made after startup;
    ''' OnConnection then returns before touching Access.
    ''' </summary>
    Private _skipInitializeAddIn As Boolean
    Private Shared _addIn As COMAddIn = Nothing
    ''' <summary>
    ''' Created lazily by Handle and kept for the rest of the process.
    ''' </summary>
    Private Shared _windowMain As NativeWindow = Nothing
    Private _hwnd As IntPtr = IntPtr.Zero
    Private _sink As VBProjectsEventsSink = Nothing
    ''' <summary>
    ''' Cookie returned by Advise; Unadvise needs this exact value to detach the sink.
    ''' </summary>
    Private Shared _projectsEventsCookie As Integer
    Private Shared _projectsEventsConnectionPoint As IConnectionPoint = Nothing
    Private _projectLoaded As Boolean
    ''' <summary>
    ''' Only ever incremented, so the version check below runs once, on the first unprotected
    ''' project added.
    ''' </summary>
    Private _projectCount As Integer
    ''' <summary>
    ''' Built in the shared constructor, so it exists before any instance or ribbon callback uses
    ''' it.
    ''' </summary>
    Friend Shared RibbonManager As RibbonManager
#End Region

#Region "Constructor"
    Public Sub New()
    End Sub
#End Region

#Region "Extensibility Interface Implementation"
    ''' <summary>
    ''' Add-in is loaded
    ''' </summary>
    Public Sub OnConnection(Application As Object, ConnectMode As ext_ConnectMode, _
     AddInInst As Object, ByRef custom As Array) Implements _
          IDTExtensibility2.OnConnection

        ' SetProcessDPIAware exists only from Windows Vista (major version 6) on, and not off Windows.
        If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major >= 6 Then
            SetProcessDPIAware()
        End If

        ' If enabling visual styles fails during startup, the error is swallowed and loading goes
        ' on; only a connection after startup asks for a restart and stops.
        Try
            System.Windows.Forms.Application.EnableVisualStyles()
            System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(True)
        Catch ex As Exception
            If ConnectMode = ext_ConnectMode.ext_cm_AfterStartup Then
                MessageBox.Show("The CALVETRO Document Creation can be used after restarting the application", "CALVETRO Document Creation", _
                                MessageBoxButtons.OK)
                _skipInitializeAddIn = True
                Exit Sub
            End If
        End Try

        ' AccessHelper gets the same reference; OnDisconnection releases both.
        AccessApplication = CType(Application, Microsoft.Office.Interop.Access.Application)
        AccessHelper.Application = AccessApplication

        ' Access window handle
        _hwnd = New System.IntPtr(AccessApplication.hWndAccessApp)

        ' Stored here, but nothing else in the code shown reads it.
        _connectMode = ConnectMode

        Try
            ' SysCmd with acSysCmdRuntime reports whether the runtime is running; on error the
            ' flag keeps its previous value.
            RibbonManager.IsRunTimeAccess = CBool(AccessApplication.SysCmd(Microsoft.Office.Interop.Access.AcSysCmdAction.acSysCmdRuntime))
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
        End Try

        ' Project event subscription and the unit-test flag are set up only when this is not the
        ' runtime.
        If RibbonManager.IsRunTimeAccess = False Then
            'Register an event listener for projects changes
            _sink = New VBProjectsEventsSink
            ' The VBProjects collection is used as a connection-point container; the point is
            ' found by the IID of the event dispatch interface, and Advise returns the cookie
            ' stored for later.
            Dim cpc As IConnectionPointContainer = AccessApplication.VBE.VBProjects
            Dim iidVBProjectsEvents As Guid = GetType(_dispVBProjectsEvents).GUID
            cpc.FindConnectionPoint(iidVBProjectsEvents, _projectsEventsConnectionPoint)
            _projectsEventsConnectionPoint.Advise(_sink, _projectsEventsCookie)
            AddHandler _sink.ProjectAdded, AddressOf ProjectAdded
            AddHandler _sink.ProjectRemoved, AddressOf ProjectRemoved

            ' True when either unit-test file exists.
            AppSettings.GenerateUnitTests = File.Exists(AppSettings.UnitTestFile) OrElse File.Exists(AppSettings.UnitTestXMLFile)
        End If

        LicenseManager.Initialize()

        ' Runs last; its failures are reported there and never abort the connection.
        DemoFileOperations()
    End Sub 'OnConnection

    Shared Sub New()

        RibbonManager = New RibbonManager()
    End Sub

    ''' <summary>
    ''' Add-in is unloaded
    ''' </summary>
    Public Sub OnDisconnection(RemoveMode As ext_DisconnectMode, ByRef custom As Array) _
              Implements IDTExtensibility2.OnDisconnection

        ' The host keeps no reference to the project events sink of an unloaded add-in.
        If _projectsEventsConnectionPoint IsNot Nothing Then
            ' Unadvise errors are ignored so that the COM references below are still released.
            Try
                _projectsEventsConnectionPoint.Unadvise(_projectsEventsCookie)
            Catch
            End Try
            _projectsEventsConnectionPoint = Nothing
        End If
        ' Both references are released and cleared; the double collect-and-wait then lets pending
        ' runtime-callable-wrapper finalizers run, so Access is not held open by the add-in.
        If AccessHelper.Application IsNot Nothing Then
            Helper.MarshalReleaseComObject(AccessHelper.Application)
            AccessHelper.Application = Nothing
        End If
        If AccessApplication IsNot Nothing Then
            Helper.MarshalReleaseComObject(AccessApplication)
            AccessApplication = Nothing
        End If
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
        GC.WaitForPendingFinalizers()

        ' Uses the window handle saved in OnConnection, because the application object is already
        ' released here; the Access process is looked up from that window and added to a Job.
        If RemoveMode = ext_DisconnectMode.ext_dm_HostShutdown AndAlso AppSettings.UseCloseHandle Then
            Dim closeJob As Job = New Job()
            Dim processId As UInteger = 0
            Job.GetWindowThreadProcessId(_hwnd, processId)
            closeJob.AddProcess(System.Diagnostics.Process.GetProcessById(CInt(processId)).Handle)
            closeJob.Dispose()
        End If
    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As Array) Implements IDTExtensibility2.OnAddInsUpdate
    End Sub

    Public Sub OnStartupComplete(ByRef custom As Array) Implements IDTExtensibility2.OnStartupComplete
    End Sub

    Public Sub OnBeginShutdown(ByRef custom As Array) Implements IDTExtensibility2.OnBeginShutdown
    End Sub

#End Region

#Region "Event handlers for VBProjectsEvents on Application"
    ''' <summary>
    ''' Protected projects never reach here, because the sink filters them out.
    ''' </summary>
    Private Sub ProjectAdded(sender As Object, e As DispatcherEventArgs(Of VBProject))
        _projectCount += 1
        If _projectCount = 1 Then
            VersionManager.CheckVersions()
        End If
        RibbonManager.ProjectAdded(False)
    End Sub

    ''' <summary>
    ''' Errors are reported here instead of propagating back into the COM event call.
    ''' </summary>
    Private Sub ProjectRemoved(sender As Object, e As DispatcherEventArgs(Of VBProject))
        Try
            RibbonManager.ProjectRemoved()
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
        End Try
    End Sub
#End Region

#Region "DLLImports"
    Public Declare Function SetProcessDPIAware Lib "user32.dll" () As Boolean
#End Region

#Region "Provide NativeWindow for add-in forms"
    ''' <summary>
    ''' The first read must happen while AccessHelper.Application is set; later reads return the
    ''' cached window even after disconnection.
    ''' </summary>
    Friend Shared ReadOnly Property Handle As NativeWindow
        Get
            If _windowMain Is Nothing Then
                _windowMain = New NativeWindow()
                _windowMain.AssignHandle(New IntPtr(AccessHelper.Application.hWndAccessApp))
            End If
            Return _windowMain
        End Get
    End Property
#End Region

#Region "Ribbon XML loading"
    ''' <summary>
    ''' Every RibbonID gets the same markup; the resource is matched case-insensitively, and Nothing
    ''' is returned if no match is found.
    ''' </summary>
    Public Function GetCustomUI(RibbonID As String) As String Implements IRibbonExtensibility.GetCustomUI
        Return GetResourceText("DocumentCreationUsingMSAccess.ribbon.xml")
    End Function
#End Region

#Region "Provide Ribbon callbacks"
    ''' <summary>
    ''' Store the Ribbon object
    ''' </summary>
    Public Sub Ribbon_Load(ribbonUI As IRibbonUI)
        ' Office calls this on ribbon load; RibbonManager keeps the IRibbonUI it passes.
        RibbonManager.Ribbon = ribbonUI
    End Sub

    ''' <summary>
    ''' This and the following callbacks only delegate to the shared RibbonManager, so ribbon logic
    ''' lives there.
    ''' </summary>
    Public Function GetEnabled(control As IRibbonControl) As Boolean
        Return RibbonManager.GetEnabled(control)
    End Function

    Public Function GetVisible(control As IRibbonControl) As Boolean
        Return RibbonManager.GetVisible(control)
    End Function

    Public Function GetImage(control As IRibbonControl) As Image
        Return RibbonManager.GetImage(control)
    End Function
#End Region

#Region "Ribbon button click handlers"
    Public Sub OnActionButton(button As IRibbonControl)
        RibbonManager.OnActionButton(button)
    End Sub
#End Region

#Region "DemoFileOperations"
    Private Sub DemoFileOperations()
        ' The presence of this folder is the only test for whether the demo is already installed.
        Dim demoFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "CALVETRO Document Creation Demo")
        Try
            If Not Directory.Exists(demoFolder) Then
                Dim zipFolder As String = Path.Combine(AppSettings.AppPath, "4topsdocumentcreationdemo.zip")
                ' The exception is raised before the folder is created, so the catch below only
                ' reports it and nothing is left to clean up.
                If Not File.Exists(zipFolder) Then Throw New FileNotFoundException("File " & zipFolder & " not found")
                Directory.CreateDirectory(demoFolder)
                ' On failure the partial folder is deleted so that the next load tries again; on
                ' success the zip is removed, and a failed delete is ignored.
                If Not ExtractFilesFromZip(zipFolder, demoFolder) Then
                    Directory.Delete(demoFolder, True)
                Else
                    Try
                        File.Delete(zipFolder)
                    Catch
                    End Try
                End If
            End If
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
        End Try
    End Sub

    Private Shared Function ExtractFilesFromZip(zipPath As String, extractPath As String) As Boolean
        Try
            Using archive As System.IO.Compression.ZipArchive = IO.Compression.ZipFile.OpenRead(zipPath)
                For Each entry As System.IO.Compression.ZipArchiveEntry In archive.Entries
                    ' GetFullPath resolves segments such as "..", so an entry named "..\x.txt"
                    ' becomes a path one level above extractPath and fails the prefix test below.
                    Dim destinationPath As String = Path.GetFullPath(Path.Combine(extractPath, entry.FullName))

                    If Not destinationPath.StartsWith(extractPath, StringComparison.OrdinalIgnoreCase) Then
                        Throw New IOException("Trying to extract file outside of destination directory. See this link for more info: https://snyk.io/research/zip-slip-vulnerability")
                    End If

                    ' An entry with an empty Name is a folder entry, because its full name ends
                    ' with a slash.
                    If entry.Name = "" Then
                        ' If the entry is a directory, create it
                        Directory.CreateDirectory(Path.GetDirectoryName(destinationPath))
                    Else
                        ' Extract the file, into its folder also when the zip has no entry for it
                        Directory.CreateDirectory(Path.GetDirectoryName(destinationPath))
                        ' Existing files are overwritten.
                        entry.ExtractToFile(destinationPath, True)
                    End If
                Next
            End Using
            Return True
        Catch ex As FileNotFoundException
            MessageBox.Show(ex.Message)
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
        End Try
        Return False
    End Function

#End Region

    ''' <summary>
    ''' Scans the manifest names in order and returns the text of the first case-insensitive match;
    ''' "documentcreationusingmsaccess.RIBBON.XML" would find the same resource.
    ''' </summary>
    Friend Shared Function GetResourceText(resourceName As String) As String
        Dim asm As Assembly = Assembly.GetExecutingAssembly()
        Dim resourceNames() As String = asm.GetManifestResourceNames()
        Dim i As Integer
        For i = 0 To resourceNames.Length - 1
            If String.Compare(resourceName, resourceNames(i), StringComparison.OrdinalIgnoreCase) = 0 Then
                Using resourceReader As StreamReader = New StreamReader(asm.GetManifestResourceStream(resourceNames(i)))
                    If resourceReader IsNot Nothing Then
                        Return resourceReader.ReadToEnd()
                    End If
                End Using
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Assigned in OnConnection and cleared in OnDisconnection after it is released.
    ''' </summary>
    Friend Shared AccessApplication As Microsoft.Office.Interop.Access.Application
End Class

''' <summary>
''' Receives VBProjects dispatch calls from the VBA editor and re-raises add and remove as .NET
''' events for unprotected projects only.
''' </summary>
Class VBProjectsEventsSink
    Implements _dispVBProjectsEvents

#Region "ProjectAdded Event"

    Friend Event ProjectAdded As EventHandler(Of DispatcherEventArgs(Of VBProject))

    Friend Sub ItemAdded(VBProject As VBProject) Implements _dispVBProjectsEvents.ItemAdded
        If VBProject.Protection = vbext_ProjectProtection.vbext_pp_none Then RaiseEvent ProjectAdded(VBProject, New DispatcherEventArgs(Of VBProject)(VBProject))
    End Sub
#End Region

#Region "ProjectRemoved Event"
    Friend Event ProjectRemoved As EventHandler(Of DispatcherEventArgs(Of VBProject))

    Friend Sub ItemRemoved(VBProject As VBProject) Implements _dispVBProjectsEvents.ItemRemoved
        Try
            If VBProject.Protection = vbext_ProjectProtection.vbext_pp_none Then
                RaiseEvent ProjectRemoved(VBProject, New DispatcherEventArgs(Of VBProject)(VBProject))
            End If
        Catch ex As Exception
            ' Errors are shown in a message box rather than thrown back into the VBA editor's
            ' event call.
            MsgBox(ex.ToString())
        End Try
    End Sub
#End Region

#Region "ProjectRenamed Event"

    ''' <summary>
    ''' Rename and activation are received but ignored; they exist only to satisfy the dispatch
    ''' interface.
    ''' </summary>
    Friend Sub ItemRenamed(VBProject As VBProject, OldName As String) Implements _dispVBProjectsEvents.ItemRenamed
    End Sub
#End Region

#Region "ItemActivated Event"

    Friend Sub ItemActivated(VBProject As VBProject) Implements _dispVBProjectsEvents.ItemActivated
    End Sub
#End Region

End Class
