' Example start of the Access add-in: plays Access and nothing more. It opens a database of the
' Access stand-in, loads the add-in as Access does, shows its ribbon as buttons and the database
' objects as a list. Usage: AccessHost <database.xml>
Imports System.Drawing
Imports System.Xml.Linq
Imports Extensibility
Imports Microsoft.Office.Core
Imports Access = Microsoft.Office.Interop.Access

''' <summary>
''' Runs the add-in inside a Windows Forms window that plays the part of the Access user interface.
''' Main creates the Access application and a HostWindow; the window connects the add-in, reads its
''' ribbon XML, and turns each visible group and button into controls. Every ribbon callback named
''' in the XML (onLoad, getVisible, getImage, onAction) is found on the add-in by name through
''' reflection and invoked. Application events keep the object list and a read-only VBA editor
''' window in step with the database. The add-in is disconnected when the window closes.
''' </summary>
Module Program
    <STAThread>
    Sub Main(args As String())
        Application.EnableVisualStyles()
        Dim app As New Access.Application()
        Dim window As New HostWindow(app)
        ' The window is built before the database opens, so its ObjectsChanged handler is already
        ' attached when the database loads; the form handle does not exist yet, so FillObjects
        ' runs at once.
        If args.Length > 0 Then app.OpenCurrentDatabase(args(0))
        Application.Run(window)
    End Sub
End Module

''' <summary>The host window: the add-in's ribbon as buttons, and the database objects.</summary>
Class HostWindow
    Inherits Form
    Implements IRibbonUI

    Private ReadOnly _app As Access.Application
    Private ReadOnly _addIn As New DocumentCreationUsingMSAccess.Connect()
    Private ReadOnly _ribbon As New FlowLayoutPanel() With {.Dock = DockStyle.Top, .AutoSize = True}
    Private ReadOnly _objects As New ListBox() With {.Dock = DockStyle.Fill}
    Private ReadOnly _ribbonXml As XDocument
    Friend ActiveTab As String

    Friend Sub New(app As Access.Application)
        _app = app
        _app.HostWindow = Me
        Text = "Access"
        Size = New Size(900, 600)
        ' Docking is laid out from the last-added control backwards, so adding the list first and
        ' the menu last puts the menu on top, the ribbon under it, and lets the list fill the
        ' rest.
        Controls.Add(_objects)
        Controls.Add(_ribbon)
        Dim menu As New MenuStrip()
        Dim file = New ToolStripMenuItem("File")
        file.DropDownItems.Add("Open database...", Nothing, AddressOf OpenDatabase)
        file.DropDownItems.Add("Close database", Nothing, Sub() _app.CloseCurrentDatabase())
        file.DropDownItems.Add("Exit", Nothing, Sub() Close())
        menu.Items.Add(file)
        Controls.Add(menu)
        AddHandler _objects.SelectedIndexChanged, AddressOf ObjectChosen
        AddHandler _objects.DoubleClick, AddressOf ObjectOpened
        ' These events run through BeginInvokeIfReady: once the handle exists, the refresh is
        ' queued to the window's message loop rather than run inside the event.
        AddHandler _app.ObjectsChanged, Sub() BeginInvokeIfReady(AddressOf FillObjects)
        AddHandler _app.VBE.Changed, Sub() BeginInvokeIfReady(AddressOf ShowEditor)

        ' OnConnection and OnDisconnection take the custom array ByRef, so an empty array is
        ' passed in a variable.
        Dim custom As Array = New Object() {}
        _addIn.OnConnection(_app, ext_ConnectMode.ext_cm_AfterStartup, Nothing, custom)
        ' The add-in's ribbon for the database ribbon id is parsed once; later redraws only re-run
        ' the callbacks against this XML.
        _ribbonXml = XDocument.Parse(_addIn.GetCustomUI("Microsoft.Access.Database"))
        ' onLoad receives the window itself as the IRibbonUI, so the add-in can later call
        ' Invalidate or InvalidateControl to redraw the buttons.
        Callback(_ribbonXml.Root, "onLoad", Me)
        Invalidate()
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        Dim custom As Array = New Object() {}
        ' OnDisconnection runs before the base handler, while the application and this window are
        ' still usable.
        _addIn.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, custom)
        MyBase.OnFormClosed(e)
    End Sub

    Private Sub BeginInvokeIfReady(action As Action)
        If IsHandleCreated Then BeginInvoke(action) Else action()
    End Sub

    ''' <summary>Calls the add-in's callback named in the attribute, as the ribbon does.</summary>
    Private Function Callback(element As XElement, attribute As String, ParamArray args As Object()) As Object
        ' CStr on a missing XAttribute yields Nothing, so an element without this callback
        ' attribute returns Nothing and no reflection call is made.
        Dim name As String = CStr(element.Attribute(attribute))
        If name Is Nothing Then Return Nothing
        ' GetMethod finds only public methods by exact name, and args are passed as given, so the
        ' callback's parameters must match them.
        Return _addIn.GetType().GetMethod(name).Invoke(_addIn, args)
    End Function

    ''' <summary>Rebuilds the buttons, asking the add-in for visibility and images.</summary>
    Public Overloads Sub Invalidate() Implements IRibbonUI.Invalidate
        ' Every redraw throws away all groups and buttons and builds them again from the XML, so
        ' button objects do not survive an Invalidate.
        _ribbon.Controls.Clear()
        ' Groups are matched by local name at any depth, so the ribbon namespace and the tab
        ' nesting do not matter.
        For Each group As XElement In _ribbonXml.Descendants().Where(Function(e) e.Name.LocalName = "group")
            If Not Visible(group) Then Continue For
            Dim box As New GroupBox() With {.Text = CStr(group.Attribute("label")), .AutoSize = True}
            Dim buttons As New FlowLayoutPanel() With {.Dock = DockStyle.Fill, .AutoSize = True}
            ' Only buttons that are direct children of a group are shown; each one's getVisible is
            ' asked at every redraw.
            For Each b As XElement In group.Elements().Where(Function(e) e.Name.LocalName = "button" AndAlso Visible(e))
                Dim control As New RibbonControl(CStr(b.Attribute("id")))
                Dim button As New Button() With {.Text = CStr(b.Attribute("label")), .Name = control.Id, .AutoSize = True,
                                                 .Image = TryCast(Callback(b, "getImage", control), Image), .TextImageRelation = TextImageRelation.ImageAboveText}
                ' The lambda captures this iteration's b and control, so each button reports its
                ' own id to onAction.
                AddHandler button.Click, Sub() Callback(b, "onAction", control)
                buttons.Controls.Add(button)
            Next
            box.Controls.Add(buttons)
            _ribbon.Controls.Add(box)
        Next
    End Sub

    Private Function Visible(element As XElement) As Boolean
        Dim result As Object = Callback(element, "getVisible", New RibbonControl(CStr(element.Attribute("id"))))
        ' A missing getVisible attribute gives Nothing and counts as visible; a callback that
        ' returns False hides the element.
        Return result Is Nothing OrElse CBool(result)
    End Function

    Public Sub InvalidateControl(ControlID As String) Implements IRibbonUI.InvalidateControl
        ' Redrawing is not done per control: one control's change rebuilds the whole ribbon.
        Invalidate()
    End Sub

    Public Sub ActivateTabMso(ControlID As String) Implements IRibbonUI.ActivateTabMso
        ' The tab id is only recorded, because the window shows no tabs.
        ActiveTab = ControlID
    End Sub

    ''' <summary>The ribbon buttons shown now, by id (for a caller that drives the window).</summary>
    Friend Function RibbonButton(id As String) As Button
        ' The search includes children because buttons sit inside group boxes; after a redraw it
        ' finds the new button.
        Return _ribbon.Controls.Find(id, True).OfType(Of Button)().FirstOrDefault()
    End Function

    Private Sub OpenDatabase(sender As Object, e As EventArgs)
        Using dialog As New OpenFileDialog() With {.Filter = "Database (*.xml)|*.xml"}
            If dialog.ShowDialog(Me) = DialogResult.OK Then
                ' A non-empty ActiveVBProject is used as the sign that a database is open, and
                ' that database is closed before the next one opens.
                If _app.VBE.ActiveVBProject IsNot Nothing Then _app.CloseCurrentDatabase()
                _app.OpenCurrentDatabase(dialog.FileName)
            End If
        End Using
    End Sub

    Private Sub FillObjects()
        Dim current = _objects.SelectedItem
        _objects.Items.Clear()
        If _app.VBE.ActiveVBProject IsNot Nothing Then
            Text = "Access - " & _app.CurrentProject.Name
            For Each type As Access.AcObjectType In {Access.AcObjectType.acTable, Access.AcObjectType.acQuery, Access.AcObjectType.acForm}
                ' The object type picks the collection: forms come from CurrentProject, and tables
                ' and queries come from CurrentData.
                Dim all = If(type = Access.AcObjectType.acForm, _app.CurrentProject.AllForms, If(type = Access.AcObjectType.acTable, _app.CurrentData.AllTables, _app.CurrentData.AllQueries))
                For Each o As Access.AccessObject In all
                    _objects.Items.Add(New ObjectItem(o))
                Next
            Next
        Else
            Text = "Access"
        End If
        ' The ribbon is rebuilt because the add-in's getVisible answers may depend on which
        ' database is open.
        Invalidate()
    End Sub

    Private Sub ObjectChosen(sender As Object, e As EventArgs)
        Dim item = TryCast(_objects.SelectedItem, ObjectItem)
        If item Is Nothing Then Return
        ' The chosen object is stored on the application as its current object name and type.
        _app.CurrentObjectName = item.Object.Name
        _app.CurrentObjectType = item.Object.Type
    End Sub

    Private Sub ObjectOpened(sender As Object, e As EventArgs)
        Dim item = TryCast(_objects.SelectedItem, ObjectItem)
        If item Is Nothing Then Return
        Select Case item.Object.Type
            Case Access.AcObjectType.acForm
                _app.DoCmd.OpenForm(item.Object.Name)
            Case Access.AcObjectType.acTable
                _app.DoCmd.OpenTable(item.Object.Name)
            ' The loop fills the list only with tables, queries and forms, so this branch handles
            ' queries.
            Case Else
                _app.DoCmd.OpenQuery(item.Object.Name)
        End Select
    End Sub

    Private _editor As Form
    Private ReadOnly _code As New TextBox() With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Font = New Font(FontFamily.GenericMonospace, 9)}

    ''' <summary>The VBA editor window: the code of the module whose pane was shown last.</summary>
    Private Sub ShowEditor()
        If Not _app.VBE.MainWindow.Visible Then
            ' The editor form is only hidden, so it and its text box are reused the next time the
            ' VBE is shown.
            If _editor IsNot Nothing Then _editor.Hide()
            Return
        End If
        If _editor Is Nothing OrElse _editor.IsDisposed Then
            _editor = New Form() With {.Text = _app.VBE.MainWindow.Caption, .Size = New Size(800, 600)}
            _editor.Controls.Add(_code)
            ' Closing is cancelled and turned into hiding the VBE main window, so the form's
            ' visibility keeps following the VBE's.
            AddHandler _editor.FormClosing, Sub(s, e)
                                                e.Cancel = True
                                                _app.VBE.MainWindow.Visible = False
                                            End Sub
        End If
        Dim pane = _app.VBE.ActiveCodePane
        If pane IsNot Nothing Then
            _editor.Text = _app.VBE.MainWindow.Caption & " - " & pane.CodeModule.Name
            ' The text box shows whatever the code module's ToString returns, and it is read-only.
            _code.Text = pane.CodeModule.ToString()
        End If
        _editor.Show(Me)
    End Sub

    Private Class ObjectItem
        Friend ReadOnly [Object] As Access.AccessObject
        Friend Sub New(o As Access.AccessObject)
            [Object] = o
        End Sub
        Public Overrides Function ToString() As String
            ' Substring(2) drops the two-letter prefix of the enum name, so acTable and a loaded
            ' object named Customers show as "Table: Customers (open)".
            Return [Object].Type.ToString().Substring(2) & ": " & [Object].Name & If([Object].IsLoaded, " (open)", "")
        End Function
    End Class
End Class

''' <summary>The control a ribbon callback is called for.</summary>
Class RibbonControl
    Implements IRibbonControl

    ''' <summary>
    ''' Only Id is ever set, so Context and Tag stay Nothing for every callback.
    ''' </summary>
    Friend Sub New(id As String)
        Me.Id = id
    End Sub

    Public ReadOnly Property Id As String Implements IRibbonControl.Id
    Public ReadOnly Property Context As Object Implements IRibbonControl.Context
    Public ReadOnly Property Tag As String Implements IRibbonControl.Tag
End Class
