Imports System.Reflection
Imports Extensibility
Imports Microsoft.Office.Core
Imports Access = Microsoft.Office.Interop.Access

''' <summary>
''' Plays Access for the tests: opens a copy of the demo database, loads the add-in through
''' Connect, and answers and records the message boxes the add-in shows.
''' </summary>
Friend Class AccessTestHost
    Implements IDisposable

    ''' <summary>
    ''' Each host gets its own Access application, add-in instance and temporary folder named by a
    ''' fresh GUID, so tests share no files.
    ''' </summary>
    Friend ReadOnly App As New Access.Application()
    Friend ReadOnly AddIn As New Connect()
    Friend ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "dc-" & Guid.NewGuid().ToString("N"))
    Friend ReadOnly Database As String

    ''' <summary>
    ''' With trusted False, the copied demo XML gets trusted="false" on its root; with openDatabase
    ''' False, Access starts with no current database, so a test can check the add-in before any
    ''' database is open.
    ''' </summary>
    Friend Sub New(Optional trusted As Boolean = True, Optional openDatabase As Boolean = True)
        Directory.CreateDirectory(Folder)
        Database = Path.Combine(Folder, "Demo.xml")
        Dim xml = XDocument.Load(Path.Combine(Path.GetDirectoryName(GetType(AccessTestHost).Assembly.Location), "DocumentCreationDemo.xml"))
        If Not trusted Then xml.Root.SetAttributeValue("trusted", "false")
        xml.Save(Database)
        ' Connecting, loading the ribbon and opening the database all run inside MessagesOf, so
        ' each message box shown at start-up is closed with OK and its text kept.
        StartMessages = MessagesOf(Sub()
                                       AddIn.OnConnection(App, ext_ConnectMode.ext_cm_AfterStartup, Nothing, New Object() {})
                                       AddIn.Ribbon_Load(New Ribbon())
                                       If openDatabase Then App.OpenCurrentDatabase(Database)
                                   End Sub)
    End Sub

    ''' <summary>The message boxes shown while the add-in loaded.</summary>
    Friend ReadOnly StartMessages As List(Of String)

    ''' <summary>
    ''' Click and Visible call the add-in's ribbon callbacks with a stub control that carries only
    ''' the id.
    ''' </summary>
    Friend Sub Click(id As String)
        AddIn.OnActionButton(New Control(id))
    End Sub

    Friend Function Visible(id As String) As Boolean
        Return AddIn.GetVisible(New Control(id))
    End Function

    ''' <summary>
    ''' The add-in is disconnected before the folder is deleted, and the recursive delete removes
    ''' the database copy and anything else written there.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        AddIn.OnDisconnection(ext_DisconnectMode.ext_dm_UserClosed, New Object() {})
        Directory.Delete(Folder, True)
    End Sub

    ''' <summary>
    ''' Runs the action and closes each message box it shows with the given answer; returns their
    ''' texts.
    ''' </summary>
    Friend Shared Function MessagesOf(action As Action, Optional answer As DialogResult = DialogResult.OK, Optional dialog As Action(Of Form) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim answered As New List(Of Form)
        ' The timer's ticks arrive only while the thread pumps messages, which happens inside the
        ' modal loops of the dialogs and boxes that action opens.
        Using timer As New Timer() With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       ' A dialog of the add-in is answered once, by the caller's action.
                                       For Each shown As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso f.GetType().Name <> "MessageBoxForm" AndAlso Not answered.Contains(f)).ToList()
                                           ' A form is recorded before dialog runs, so a later
                                           ' tick skips it even if it stays open.
                                           answered.Add(shown)
                                           If dialog IsNot Nothing Then dialog(shown)
                                       Next
                                       For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                           ' The text is read by reflection from every private
                                           ' instance string field of the box, joined with " | ".
                                           Dim fields = box.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).Where(Function(f) f.FieldType Is GetType(String))
                                           texts.Add(String.Join(" | ", fields.Select(Function(f) CStr(f.GetValue(box)))))
                                           ' Setting DialogResult before Close makes the box
                                           ' return the given answer, for example Cancel when a
                                           ' test passes DialogResult.Cancel.
                                           box.DialogResult = answer
                                           box.Close()
                                       Next
                                   End Sub
            timer.Start()
            ' The timer is disposed once action returns, so any box shown afterwards is not
            ' answered.
            action()
        End Using
        Return texts
    End Function

    Friend Class Control
        Implements IRibbonControl
        Friend Sub New(id As String)
            Me.Id = id
        End Sub
        Public ReadOnly Property Id As String Implements IRibbonControl.Id
        Public ReadOnly Property Context As Object Implements IRibbonControl.Context
        Public ReadOnly Property Tag As String Implements IRibbonControl.Tag
    End Class

    Friend Class Ribbon
        Implements IRibbonUI
        ''' <summary>
        ''' Invalidated counts both Invalidate and InvalidateControl calls, so a test can check that
        ''' the ribbon was refreshed.
        ''' </summary>
        Friend Invalidated As Integer
        ''' <summary>
        ''' ActiveTab keeps the id last passed to ActivateTabMso.
        ''' </summary>
        Friend ActiveTab As String
        Public Sub Invalidate() Implements IRibbonUI.Invalidate
            Invalidated += 1
        End Sub
        Public Sub InvalidateControl(ControlID As String) Implements IRibbonUI.InvalidateControl
            Invalidated += 1
        End Sub
        Public Sub ActivateTabMso(ControlID As String) Implements IRibbonUI.ActivateTabMso
            ActiveTab = ControlID
        End Sub
    End Class
End Class
