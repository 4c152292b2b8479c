' Wraps the running Access instance held in Application so that callers get plain lists and
' AccessControl descriptions instead of raw COM objects. It lists tables, queries, forms, reports,
' VBA modules and procedures, reads DAO field types and captions, opens and closes forms, and
' gathers a form's data-bound controls into AccessControl lists, recursing into subforms. Most
' calls go through Type.InvokeMember on late-bound COM objects, and intermediate objects are
' handed to Helper.MarshalReleaseComObject in Finally blocks. Recordsets from GetFormRecordset
' belong to the caller, who closes them with CloseRecordset. Failures are mostly swallowed or
' passed to Helper.ReportError, so callers usually get an empty list, 0 or Nothing; Run is the
' exception and throws DocumentCreationException.
Imports System.Reflection
Imports vbe = Microsoft.Vbe.Interop
Imports Microsoft.Office.Interop
Imports System.IO

''' <summary>
''' This class contains methods for massive MS Access procedures.
''' </summary>
Friend Class AccessHelper

#Region "Members"

    ''' <summary>
    ''' Values for the View argument of DoCmd.OpenForm; GetAccessForm uses Design together with
    ''' WindowMode.Hidden to load a form it only needs to inspect.
    ''' </summary>
    Friend Enum FormView
        Normal = 0
        Design = 1
        FormDS = 3
    End Enum
    Friend Enum FormDefaultView
        SingleForm = 0
        Continuous = 1
        PivotTable = 2
        PivotChart = 3
        Datasheet = 4
        SplitForm = 5
    End Enum
    ''' <summary>Acts just like the Window Mode argument in the OpenForm action</summary>
    Friend Enum WindowMode
        Normal = 0
        Hidden = 1
    End Enum
    ''' <summary>
    ''' Numeric values of a DAO Field.Type. GetFields compares against dbBoolean to pick a check
    ''' box, and the raw number is stored as AccessControl.DataType.
    ''' </summary>
    Friend Enum DaoDataType
        dbBoolean = 1
        dbByte = 2
        dbInteger = 3
        dbLong = 4
        dbCurrency = 5
        dbSingle = 6
        dbDouble = 7
        dbDate = 8
        dbBinary = 9
        dbText = 10
        dbLongBinary = 11
        dbMemo = 12
        dbBigInt = 16
        dbChar = 18
    End Enum
    ''' <summary>
    ''' Bit masks for a DAO Field.Attributes value, to be tested with And against
    ''' AccessControl.FieldAttributes rather than compared for equality.
    ''' </summary>
    Friend Enum DaoFieldAttributeEnum
        ''' <summary>The field value is an automatically incrementing number.</summary>
        dbAutoIncrField = &H10
        dbHyperlinkField = &H8000
    End Enum
    ''' <summary>
    ''' ToString of a member yields "bit32" or "bit64", which ApplicationInfo puts directly into its
    ''' text.
    ''' </summary>
    Friend Enum BitBits
        bit32 = 32
        bit64 = 64
    End Enum

#End Region
#Region "Properties"

    ''' <summary>
    ''' Passed for optional COM arguments that are left out, such as the type, options and lock
    ''' arguments of OpenRecordset, so DAO applies its defaults.
    ''' </summary>
    Friend Shared MissingValue As Object = Reflection.Missing.Value
    ''' <summary>
    ''' Returns Microsoft Access Application instance
    ''' </summary>
    Friend Shared Application As Access.Application = Connect.AccessApplication

#End Region

#Region "Method Shortcuts"

    ''' <summary>
    ''' Reads the "MDE" property of CurrentDb. A database without that property throws inside the
    ''' inner Try, and the function then returns its default False without reporting anything; only
    ''' a failure to get CurrentDb is reported.
    ''' </summary>
    Friend Shared Function IsMDE() As Boolean
        Dim mdeTest As Object = Nothing
        Try
            mdeTest = Application.GetType().InvokeMember("CurrentDb", BindingFlags.InvokeMethod, Nothing, Application, Nothing)
            Try
                ' The property value is compared with the string "T"; any other value gives False.
                IsMDE = (mdeTest.Properties("MDE").Value = "T")
            Catch
            End Try
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
        Finally
            If Not mdeTest Is Nothing Then
                Helper.MarshalReleaseComObject(mdeTest)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Does nothing when there is no Access instance. The argument array is ObjectType, ObjectName,
    ''' Save, and 1 is acSaveYes, so pending design changes are saved without a prompt.
    ''' </summary>
    Friend Shared Sub CloseForm(formName As String)
        If Application Is Nothing Then Exit Sub
        Dim docmd As Object = Application.GetType().InvokeMember("DoCmd", System.Reflection.BindingFlags.GetProperty, Nothing, Application, Nothing)
        If docmd IsNot Nothing Then
            Dim objParam As Object() = {Access.AcObjectType.acForm, formName, 1}
            docmd.GetType().InvokeMember("Close", BindingFlags.InvokeMethod, Nothing, docmd, objParam)
        End If
    End Sub
    ''' <summary>
    ''' Names whose lowercase form starts with "msys" are removed, so Access system tables such as
    ''' MSysObjects never reach the caller. The test is on the start of the name only.
    ''' </summary>
    Friend Shared Function Tables() As List(Of String)
        Dim lst As List(Of String) = GetAccessObjects("AllTables", "CurrentData", False)
        lst.RemoveAll(Function(s As String) s.ToLower.StartsWith("msys"))
        Return lst
    End Function
    ''' <summary>
    ''' With selectOnly True, each query name from AllQueries is looked up in CurrentDb.QueryDefs
    ''' and kept only when its Type is 0, the DAO select-query value. A name whose lookup throws is
    ''' skipped, and a failure to open CurrentDb yields an empty list. With selectOnly False, every
    ''' query name is returned unchecked.
    ''' </summary>
    Friend Shared Function Queries(Optional ByVal selectOnly As Boolean = True) As List(Of String)
        Dim lst As List(Of String) = GetAccessObjects("AllQueries", "CurrentData", False)
        If selectOnly Then
            Dim selList As New List(Of String)
            Dim docDB As Object = Nothing
            Dim qfdColl As Object = Nothing
            Dim qfd As Object = Nothing
            Try
                If lst.Count > 0 Then
                    docDB = Application.GetType().InvokeMember("CurrentDb", BindingFlags.InvokeMethod, Nothing, Application, Nothing)
                    If Not docDB Is Nothing Then
                        qfdColl = docDB.GetType().InvokeMember("QueryDefs", BindingFlags.GetProperty, Nothing, docDB, Nothing)
                        If Not qfdColl Is Nothing Then
                            For Each qryName As String In lst
                                Try
                                    Dim objParams As Object() = {qryName}
                                    qfd = qfdColl.GetType().InvokeMember("Item", BindingFlags.GetProperty, Nothing, qfdColl, objParams)
                                    If Not qfd Is Nothing Then
                                        ' Action, crosstab and other query kinds have non-zero DAO
                                        ' types and are dropped.
                                        If qfd.GetType().InvokeMember("Type", BindingFlags.GetProperty, Nothing, qfd, Nothing) = 0 Then
                                            selList.Add(qryName)
                                        End If
                                    End If
                                Catch
                                End Try
                            Next
                        End If
                    End If
                End If
            Catch
            Finally
                If Not qfd Is Nothing Then
                    Helper.MarshalReleaseComObject(qfd)
                End If
                If Not qfdColl Is Nothing Then
                    Helper.MarshalReleaseComObject(qfdColl)
                End If
                If Not docDB Is Nothing Then
                    Helper.MarshalReleaseComObject(docDB)
                End If
            End Try
            Return selList
        Else
            Return lst
        End If

    End Function
    ''' <summary>
    ''' With isLoaded True, only forms that are currently open are listed. OpenForm and
    ''' GetAccessForm rely on this to tell an open form from a closed one.
    ''' </summary>
    Friend Shared Function Forms(Optional ByVal isLoaded As Boolean = False) As List(Of String)
        Return GetAccessObjects("AllForms", "CurrentProject", isLoaded)
    End Function
    Friend Shared Function Reports(Optional ByVal isLoaded As Boolean = False) As List(Of String)
        Return GetAccessObjects("AllReports", "CurrentProject", isLoaded)
    End Function
    ''' <summary>
    ''' Opens the table as a DAO recordset of type 2 (dbOpenDynaset) and builds one AccessControl
    ''' per field, in field order. Each entry gets its name, DAO type, attributes, a control type
    ''' and a caption. Returns an empty list when Access or CurrentDb is unavailable.
    ''' </summary>
    Friend Shared Function GetFields(tableName As String) As List(Of AccessControl)
        Dim noParams As Object = Reflection.Missing.Value
        Dim col As New List(Of AccessControl)
        If Application IsNot Nothing Then
            Dim db As Object = Application.GetType().InvokeMember("CurrentDb", BindingFlags.InvokeMethod, Nothing, Application, Nothing)
            If db IsNot Nothing Then
                Dim objParams As Object() = {tableName, 2, 512, noParams}
                Dim rs As Object = db.GetType().InvokeMember("OpenRecordset", BindingFlags.InvokeMethod, Nothing, db, objParams)
                If rs IsNot Nothing Then
                    Dim tableFields As Object = rs.GetType().InvokeMember("Fields", BindingFlags.GetProperty, Nothing, rs, Nothing)
                    If tableFields IsNot Nothing Then
                        ' A table with no fields gives -1 here, so the loop body never runs.
                        Dim lastFieldIndex As Integer = tableFields.GetType().InvokeMember("Count", BindingFlags.GetProperty, Nothing, tableFields, Nothing) - 1
                        For icol As Integer = 0 To lastFieldIndex
                            Dim fieldIndexArgs As Object() = {icol}
                            Dim itm As Object = tableFields.GetType().InvokeMember("Item", BindingFlags.GetProperty, Nothing, tableFields, fieldIndexArgs)
                            If itm IsNot Nothing Then
                                Dim fieldControl As New AccessControl
                                Dim nm As String = itm.GetType().InvokeMember("Name", BindingFlags.GetProperty, Nothing, itm, Nothing)
                                fieldControl.Name = nm
                                Dim [Type] As Integer = itm.GetType().InvokeMember("Type", BindingFlags.GetProperty, Nothing, itm, Nothing)
                                ' Yes/No fields become check boxes; every other DAO type becomes a
                                ' text box.
                                If [Type] = DaoDataType.dbBoolean Then
                                    fieldControl.ControlType = AccessControl.AccessControlType.CheckBox
                                Else
                                    fieldControl.ControlType = AccessControl.AccessControlType.TextBox
                                End If
                                fieldControl.DataType = [Type]
                                fieldControl.FieldAttributes = itm.GetType().InvokeMember("Attributes", BindingFlags.GetProperty, Nothing, itm, Nothing)
                                Dim label As String = nm
                                ' A field has a "Caption" property only when one was set.
                                ' Otherwise Item throws and the label stays the field name. For
                                ' example, field "CustID" with Caption "Customer" yields
                                ' "Customer", and without a caption it yields "CustID".
                                Dim properties As Object = itm.GetType().InvokeMember("Properties", BindingFlags.GetProperty, Nothing, itm, Nothing)
                                If properties IsNot Nothing Then
                                    Try
                                        Dim captionArgs As Object() = {"Caption"}
                                        Dim captionProperty As Object = properties.GetType().InvokeMember("Item", BindingFlags.GetProperty, Nothing, properties, captionArgs)
                                        If captionProperty IsNot Nothing Then
                                            label = captionProperty.GetType().InvokeMember("Value", BindingFlags.GetProperty, Nothing, captionProperty, Nothing)
                                        End If
                                    Catch
                                        label = nm
                                    End Try
                                End If
                                fieldControl.Caption = label
                                col.Add(fieldControl)
                            End If
                        Next
                    End If
                    rs.GetType().InvokeMember("Close", BindingFlags.InvokeMethod, Nothing, rs, Nothing)
                End If
                Helper.MarshalReleaseComObject(db)
            End If
        End If
        Return col
    End Function
    ''' <summary>
    ''' Open form
    ''' </summary>
    ''' <param name="name">Form name</param>
    Friend Shared Sub OpenForm(name As String, Optional formView As FormView = FormView.Normal, Optional windowMode As WindowMode = WindowMode.Normal)
        ' Returns silently when the form does not exist or is already open, so an open form is
        ' never reopened in a different view or window mode.
        If Forms().Contains(name) = False Then Exit Sub
        If Forms(True).Contains(name) Then Exit Sub
        If Application Is Nothing Then Exit Sub
        Dim docmd = Application.GetType().InvokeMember("DoCmd", System.Reflection.BindingFlags.GetProperty, Nothing, Application, Nothing)
        If docmd IsNot Nothing Then
            ' Positional arguments of DoCmd.OpenForm: FormName, View, FilterName, WhereCondition,
            ' DataMode, WindowMode and OpenArgs. Nothing leaves an argument at its default.
            Dim objParam As Object() = {name, formView, Nothing, Nothing, Nothing, windowMode, Nothing}
            docmd.GetType().InvokeMember("OpenForm", BindingFlags.InvokeMethod, Nothing, docmd, objParam)
        End If
    End Sub
    ''' <summary>
    ''' Scans the Application collection named by objectsCollectionName by index, for example
    ''' "Forms", which holds only open forms. It returns the first item whose Name equals objectName
    ''' under the = operator, or Nothing when none matches. Items whose Item or Name call throws are
    ''' skipped.
    ''' </summary>
    Friend Shared Function GetAccessObject(objectName As String, objectsCollectionName As String) As Object
        GetAccessObject = Nothing
        If Application IsNot Nothing Then
            Dim accessObjects As Object = Application.GetType().InvokeMember(objectsCollectionName, BindingFlags.GetProperty, Nothing, Application, Nothing)
            If accessObjects IsNot Nothing Then
                Dim accessObjectsCount As Integer = accessObjects.GetType().InvokeMember("Count", BindingFlags.GetProperty, Nothing, accessObjects, Nothing)
                If accessObjectsCount > 0 Then
                    For objIndex As Integer = 0 To accessObjectsCount - 1
                        Try
                            Dim objParams As Object() = {objIndex}
                            Dim accessObject As Object = accessObjects.GetType().InvokeMember("Item", BindingFlags.GetProperty, Nothing, accessObjects, objParams)
                            If accessObject IsNot Nothing Then
                                Dim itmName As Object = accessObject.GetType().InvokeMember("Name", BindingFlags.GetProperty, Nothing, accessObject, Nothing)
                                If Not itmName Is Nothing AndAlso objectName = CStr(itmName) Then
                                    GetAccessObject = accessObject
                                    Exit For
                                End If
                            End If
                        Catch
                        End Try
                    Next
                End If
            End If
            ' Items that do not match are not released one by one; this forced collection lets
            ' their runtime wrappers be finalized.
            GC.Collect()
        End If
    End Function


    ''' <summary>
    ''' References.Item throws when no reference of that name exists, which leaves the result
    ''' Nothing. The reference is then added by GUID with major and minor version 0. Returns the
    ''' existing or new Reference, or Nothing after a reported error.
    ''' </summary>
    Friend Shared Function AddReferenceIfNotExist(ByVal libName As String, GUID As String) As Object
        AddReferenceIfNotExist = Nothing
        If Application Is Nothing Then Exit Function
        Try
            Dim refs As Microsoft.Vbe.Interop.References = Application.VBE.ActiveVBProject.References
            Try
                AddReferenceIfNotExist = refs.Item(libName)
            Catch
            End Try
            If AddReferenceIfNotExist Is Nothing Then
                AddReferenceIfNotExist = refs.AddFromGuid(GUID, 0, 0)
            End If
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
        End Try
    End Function
    ''' <summary>
    ''' Builds "&lt;application name&gt; &lt;major version&gt; &lt;bit32|bit64&gt;", for example
    ''' "... 16 bit64". IsOffice64 is consulted only for version 14 and later, so older versions
    ''' always report bit32.
    ''' </summary>
    Friend Shared Function ApplicationInfo() As String
        Dim v As Byte = GetVersion()
        Dim b As BitBits = BitBits.bit32
        If v >= 14 AndAlso IsOffice64() Then b = BitBits.bit64
        ApplicationInfo = Application.Name & " " & v.ToString & " " & b.ToString
    End Function
    ''' <summary>
    ''' Takes the text before the first dot of Application.Version, for example "16.0" gives 16. An
    ''' empty or unparsable version leaves v at 0, so callers must treat 0 as unknown.
    ''' </summary>
    Friend Shared Function GetVersion() As Byte
        ' Purpose     : Returns major version number of the running application.
        '               Corresponds to major version number of Office Suite
        '               (Ex. 11 = Office 2003, 12 = Office 2007).
        Dim v As Integer
        Dim ver As String = Application.GetType().InvokeMember("Version", BindingFlags.GetProperty, Nothing, Application, Nothing)
        If Not String.IsNullOrEmpty(ver) Then
            ver = ver.Split(New Char() {"."c})(0)
            Byte.TryParse(ver, v)
        End If
        Return CByte(v)
    End Function

    ''' <summary>
    ''' Returns the form object from the open-forms collection. A form that is not open is first
    ''' opened hidden in design view, and close is set True so the caller knows to close it
    ''' afterwards. An empty name or an unknown form returns Nothing without a message.
    ''' </summary>
    Friend Shared Function GetAccessForm(formName As String, Optional ByRef close As Boolean = False) As Object
        If String.IsNullOrEmpty(formName) Then Return Nothing
        Dim frm As Object = Nothing
        Try
            If Forms.Contains(formName) = False Then
                Return Nothing
            End If
            If Forms(True).Contains(formName) = False Then
                ' Set before OpenForm, so the caller is told to close the form even if the open or
                ' the lookup that follows fails.
                close = True
                OpenForm(formName, FormView.Design, WindowMode.Hidden)
            End If
            frm = GetAccessObject(formName, "Forms")
        Catch
        End Try
        ' The message is shown only for a form that exists in the project but whose object could
        ' not be obtained.
        If frm Is Nothing Then ' Exception is trapped so here is object null
            Dim msg As String = "Unable to get form object ""{0}"" from Forms collection." & Environment.NewLine & _
            "Probably the form module code contains errors."
            MessageBox.Show(Connect.Handle, String.Format(msg, formName), "CALVETRO Document Creation", _
            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
        Return frm
    End Function

    ''' <summary>
    ''' Returns the names of the standard modules in the active VBA project. The list is empty when
    ''' there is no Access instance or no active project.
    ''' </summary>
    Friend Shared Function StandardModules() As List(Of String)
        Dim stdModules As New List(Of String)
        If Application Is Nothing Then Return stdModules
        Dim vbeActive As vbe.VBE = Application.VBE
        If vbeActive.ActiveVBProject Is Nothing Then Return stdModules
        Dim activePrj As vbe.VBProject = vbeActive.ActiveVBProject
        For Each cmp As vbe.VBComponent In activePrj.VBComponents
            If cmp.Type = vbe.vbext_ComponentType.vbext_ct_StdModule Then
                stdModules.Add(cmp.Name)
            End If
        Next
        Return stdModules
    End Function
    ''' <summary>
    ''' Same scan as StandardModules, but keeps class-module components.
    ''' </summary>
    Friend Shared Function ClassModules() As List(Of String)
        Dim clsModules As New List(Of String)
        If Application Is Nothing Then Return clsModules
        Dim vbeActive As vbe.VBE = Application.VBE
        If vbeActive.ActiveVBProject Is Nothing Then Return clsModules
        Dim activePrj As vbe.VBProject = vbeActive.ActiveVBProject
        For Each cmp As vbe.VBComponent In activePrj.VBComponents
            If cmp.Type = vbe.vbext_ComponentType.vbext_ct_ClassModule Then
                clsModules.Add(cmp.Name)
            End If
        Next
        Return clsModules
    End Function
    ''' <summary>
    ''' Same scan as StandardModules, but keeps UserForm (MSForm) components.
    ''' </summary>
    Friend Shared Function MSFormsModules() As List(Of String)
        Dim clsModules As New List(Of String)
        If Application Is Nothing Then Return clsModules
        Dim vbeActive As vbe.VBE = Application.VBE
        If vbeActive.ActiveVBProject Is Nothing Then Return clsModules
        Dim activePrj As vbe.VBProject = vbeActive.ActiveVBProject
        For Each cmp As vbe.VBComponent In activePrj.VBComponents
            If cmp.Type = vbe.vbext_ComponentType.vbext_ct_MSForm Then
                clsModules.Add(cmp.Name)
            End If
        Next
        Return clsModules
    End Function
    ''' <summary>
    ''' Collects public procedure names from every standard module. ModuleProcedures removes
    ''' duplicates only within one module, so a name defined in two modules appears twice.
    ''' </summary>
    Friend Shared Function PublicProcedures() As List(Of String)
        Dim stdModules As New List(Of String)
        If Application Is Nothing Then Return stdModules
        Dim vbeActive As vbe.VBE = Application.VBE
        If vbeActive.ActiveVBProject Is Nothing Then Return stdModules
        Dim activePrj As vbe.VBProject = vbeActive.ActiveVBProject
        For Each cmp As vbe.VBComponent In activePrj.VBComponents
            If cmp.Type = vbe.vbext_ComponentType.vbext_ct_StdModule Then
                stdModules.AddRange(ModuleProcedures(cmp, True))
            End If
        Next
        Return stdModules
    End Function
    ''' <summary>
    ''' Finds a caption for a control in up to three places, in this order. Labels, pages, toggle
    ''' buttons and command buttons use their own Caption. Any other control uses the Label in its
    ''' own Controls collection whose Parent carries this control's name, that is, its attached
    ''' label. If still empty, and the control sits on a table or query datasheet, the caption comes
    ''' from the bound DAO field's Caption property. Returns an empty string when nothing is found.
    ''' </summary>
    Friend Shared Function ControlCaption(ctl As Object) As String
        Dim lbl As String = String.Empty
        Dim ret As String = String.Empty
        If ctl Is Nothing Then Return ret
        lbl = ctl.GetType().InvokeMember("Name", BindingFlags.GetProperty, Nothing, ctl, Nothing)
        Dim [ctype] As Integer = ctl.GetType().InvokeMember("ControlType", BindingFlags.GetProperty, Nothing, ctl, Nothing)
        Select Case [ctype]
            Case AccessControl.AccessControlType.Label, AccessControl.AccessControlType.Page, AccessControl.AccessControlType.ToggleButton, AccessControl.AccessControlType.CommandButton
                ret = ctl.GetType().InvokeMember("Caption", BindingFlags.GetProperty, Nothing, ctl, Nothing)
            Case Else
                Dim controls As Object = ctl.GetType().InvokeMember("Controls", BindingFlags.GetProperty, Nothing, ctl, Nothing)
                If controls IsNot Nothing Then
                    Dim ccount As Integer = controls.GetType().InvokeMember("Count", BindingFlags.GetProperty, Nothing, controls, Nothing)
                    If ccount > 0 Then
                        For c As Integer = 0 To ccount - 1
                            Dim objParams As Object() = {c}
                            Dim ctlLabl As Object = controls.GetType().InvokeMember("Item", BindingFlags.GetProperty, Nothing, controls, objParams)
                            If ctlLabl IsNot Nothing Then
                                If CInt(ctlLabl.GetType().InvokeMember("ControlType", BindingFlags.GetProperty, Nothing, ctlLabl, Nothing)) = AccessControl.AccessControlType.Label Then
                                    Dim labelParent As Object = ctlLabl.GetType().InvokeMember("Parent", BindingFlags.GetProperty, Nothing, ctlLabl, Nothing)
                                    If Not labelParent Is Nothing Then
                                        ' Comparing the label's Parent name with the control's
                                        ' name makes sure the caption belongs to a label attached
                                        ' to this control and not to some other label.
                                        If labelParent.GetType().InvokeMember("Name", BindingFlags.GetProperty, Nothing, labelParent, Nothing) = lbl Then ret = ctlLabl.GetType().InvokeMember("Caption", BindingFlags.GetProperty, Nothing, ctlLabl, Nothing) : Exit For
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
        End Select
        'then by labels in report
        If String.IsNullOrEmpty(ret) Then
            Dim parentObject As Object = ctl.GetType().InvokeMember("Parent", BindingFlags.GetProperty, Nothing, ctl, Nothing)
            If parentObject IsNot Nothing Then
                Dim parentName As String = parentObject.GetType().InvokeMember("Name", BindingFlags.GetProperty, Nothing, parentObject, Nothing)
                ' These TypeName patterns match the ones GetAccessObjectType maps to tables ("T_"
                ' plus name) and queries ("_" plus name, or the bare name). A form's TypeName
                ' starts with "Form_", so forms never take this branch.
                Select Case TypeName(parentObject)
                    Case "T_" & parentName, "_" & parentName, parentName
                        Dim pdb As Object = Nothing
                        Dim prs As Object = Nothing
                        Try
                            pdb = Application.GetType().InvokeMember("CurrentDb", BindingFlags.GetProperty, Nothing, Application, Nothing)
                            If Not pdb Is Nothing Then
                                ' Opens the table or query named by the parent, leaving the
                                ' optional OpenRecordset arguments missing so DAO uses its
                                ' defaults.
                                Dim openRecordsetArgs As Object() = {parentName, MissingValue, MissingValue, MissingValue}
                                prs = pdb.GetType().InvokeMember("OpenRecordset", BindingFlags.InvokeMethod, Nothing, pdb, openRecordsetArgs)
                                If Not prs Is Nothing Then
                                    Dim fls As Object = prs.GetType().InvokeMember("Fields", BindingFlags.GetProperty, Nothing, prs, Nothing)
                                    If Not fls Is Nothing Then
                                        Dim fieldNameArgs As String() = {lbl}
                                        ' Looks up the field named exactly like the control. When
                                        ' no such field exists, Item throws into the outer Catch
                                        ' and ret stays empty.
                                        Dim fl As Object = fls.GetType().InvokeMember("Item", BindingFlags.GetProperty, Nothing, fls, fieldNameArgs)
                                        If Not fl Is Nothing Then
                                            Dim props As Object = fl.GetType().InvokeMember("Properties", BindingFlags.GetProperty, Nothing, fl, Nothing)
                                            If Not props Is Nothing Then
                                                Try
                                                    Dim captionArgs As Object() = {"Caption"}
                                                    Dim captionProperty As Object = props.GetType().InvokeMember("Item", BindingFlags.GetProperty, Nothing, props, captionArgs)
                                                    If captionProperty IsNot Nothing Then ret = captionProperty.GetType().InvokeMember("Value", BindingFlags.GetProperty, Nothing, captionProperty, Nothing)
                                                Catch
                                                    ' The field exists but has no Caption property, so
                                                    ' the control name is used instead.
                                                    ret = lbl
                                                End Try
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Catch
                        Finally
                            ' Also when the control's name is not a field of the recordset.
                            CloseRecordset(prs)
                            Helper.MarshalReleaseComObject(pdb)
                        End Try
                End Select

            End If
        End If
        ControlCaption = ret
    End Function

    ''' <summary>
    ''' Gets top most active form if it is exist
    ''' </summary>
    ''' <returns>form or null</returns>
    Public Shared Function GetActiveForm(Optional ByVal withNotification As Boolean = True) As Access.Form
        ' Tries three sources in order: GetTopForm, which walks up from the active control; then
        ' Screen.ActiveForm; then Screen.ActiveDatasheet. Any form found must pass Test2455 and
        ' IsSavedObject. Failing either raises DocumentCreationException, which is caught here and
        ' shown as a message when withNotification is True. In every failure case the function
        ' returns Nothing.
        GetActiveForm = Nothing
        If Application Is Nothing Then Exit Function
        Try
            GetActiveForm = GetTopForm()
            If GetActiveForm Is Nothing Then
                Try
                    GetActiveForm = Application.Screen.ActiveForm
                Catch ex As Exception
                End Try
                If GetActiveForm Is Nothing Then
                    Try
                        GetActiveForm = Application.Screen.ActiveDatasheet
                    Catch ex As Exception
                    End Try
                ElseIf GetActiveForm.CurrentView <> 1 AndAlso GetActiveForm.CurrentView <> 2 Then
                    Helper.MarshalReleaseComObject(GetActiveForm)
                    GetActiveForm = Nothing
                End If
            End If
            If Not GetActiveForm Is Nothing Then
                ' Test2455 returns True once reading a form's name has failed, and from then on
                ' for every later call.
                If Test2455(GetActiveForm) Then Throw New DocumentCreationException("The database is having a 2455 problem." & Environment.NewLine & _
                                                 "You can try the following repair actions" & Environment.NewLine & _
                                                 "1. Compact and Repair the database" & Environment.NewLine & _
                                                 "If that doesn't help" & Environment.NewLine & _
                                                 "2. Decompile the database (http://support.microsoft.com/kb/819780/en-us)")
                ' A new object that has never been saved is rejected, because it has no stored
                ' definition to match by name.
                If Not IsSavedObject(GetActiveForm) Then
                    Throw New DocumentCreationException("Active object is not saved!")
                End If
            End If
        Catch ex As DocumentCreationException
            GetActiveForm = Nothing
            If withNotification Then MessageBox.Show(Connect.Handle, ex.Message, AppSettings.AppProduct, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Catch ex As Exception
            GetActiveForm = Nothing
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
        End Try
    End Function

    ''' <summary>
    ''' Compares the object's lowercased TypeName with patterns built from its lowercased Name. For
    ''' a name "Orders": "form_orders" gives acForm, "t_orders" gives acTable, "_orders" or "orders"
    ''' gives acQuery, and "report_orders" gives acReport. Any other TypeName, or an empty name,
    ''' leaves acDefault.
    ''' </summary>
    Friend Shared Function GetAccessObjectType(robjObject As Object) As Access.AcObjectType
        GetAccessObjectType = Access.AcObjectType.acDefault
        Try
            Dim formName As String = robjObject.GetType().InvokeMember("Name", BindingFlags.GetProperty, Nothing, robjObject, Nothing).ToString
            If String.IsNullOrEmpty(formName) Then Exit Function
            formName = formName.ToLower
            Select Case TypeName(robjObject).ToLower
                Case "form_" & formName
                    GetAccessObjectType = Access.AcObjectType.acForm
                Case "t_" & formName
                    GetAccessObjectType = Access.AcObjectType.acTable
                Case "_" & formName, formName
                    GetAccessObjectType = Access.AcObjectType.acQuery
                Case "report"
                Case CStr(GetAccessObjectType = Access.AcObjectType.acReport)
                Case "report_" & formName
                    GetAccessObjectType = Access.AcObjectType.acReport
            End Select
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
        End Try
    End Function

    ''' <summary>
    ''' Checks if object is saved in database
    ''' </summary>
    Friend Shared Function IsSavedObject(robjObject As Object) As Boolean
        ' Starts False, so an object with an empty name also counts as unsaved; GetActiveForm
        ' treats False as a reason to reject the object.
        IsSavedObject = False
        Try
            Dim objectType As Access.AcObjectType = GetAccessObjectType(robjObject)
            Dim formName As String = robjObject.name
            If String.IsNullOrEmpty(formName) Then Exit Function
            ' acSysCmdGetObjectState is a bit mask: 1 open, 2 dirty, 4 new (never saved). An object
            ' with the new bit counts as unsaved, and any error leaves the result False.
            IsSavedObject = Not ((CShort(Application.SysCmd(Access.AcSysCmdAction.acSysCmdGetObjectState, objectType, formName)) And 4) = 4)
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
        End Try
    End Function

    ''' <summary>
    ''' Creates macro that runs appropriate code function
    ''' </summary>
    ''' <param name="macroName">macro name</param>
    ''' <param name="procedureName">procedure name</param>
    Friend Shared Sub CreateRunCodeMacro(ByVal macroName As Object, ByVal procedureName As Object)
        ' Builds a macro definition in the text format of Application.LoadFromText whose single
        ' action is RunCode with procedureName followed by "()". It writes that text to
        ' "_<macroName>.txt" in the temp folder, loads it as macro macroName, and then deletes the
        ' file. For procedureName "MyProc" the argument line reads Argument ="MyProc()".
        Dim xs As XElement = New XElement(XName.Get("s", ""))
        xs.Add("Version =196611" & vbLf & _
           "PublishOption =1" & vbLf & _
           "ColumnsShown =0" & vbLf & _
           "Begin" & vbLf & _
           "    Action =""RunCode""" & vbLf & _
           "    Argument =""{0}()""" & vbLf & _
           "End " & vbLf)
        ' The XElement only holds the string; Value returns the same text.
        Dim macroBody As String = xs.Value
        ' {0} is the only placeholder in the template, so only the procedure name is substituted.
        macroBody = String.Format(macroBody, procedureName)
        Dim tmppath As String = Path.Combine(Path.GetTempPath, String.Format("_{0}.txt", macroName))
        File.WriteAllText(tmppath, macroBody)
        Application.LoadFromText(Access.AcObjectType.acMacro, macroName, tmppath)
        File.Delete(tmppath)
    End Sub

    ''' <summary>
    ''' Walks a form's controls and keeps those whose type is listed in
    ''' AccessControl.SuitableControls. For each one it records name, type, tab index, tag, DAO type
    ''' and attributes from the form's recordset, and the caption of the attached label. Option
    ''' groups without option buttons and non-image attachments are dropped. A datasheet subform
    ''' becomes one entry with its visible columns. Other subforms are walked recursively and their
    ''' controls are collected in _subFormControls. The top-level call appends its own controls,
    ''' sorted by tab index, to _elements and then appends everything in _subFormControls.
    ''' </summary>
    Friend Shared Sub GetAccessFormSuitableControls(ByVal accessForm As Object, _
                                                    ByRef _elements As List(Of AccessControl), _
                                                    ByRef _subFormControls As List(Of AccessControl), _
                                                    Optional subFormNames As List(Of String) = Nothing, _
                                                    Optional subFormId As String = Nothing)
        Dim subFormCount As Integer
        Dim fieldAttributes As Integer
        Dim columnAttributes As Integer
        Dim supported As Boolean
        Dim subAccessForm As Object = Nothing
        Dim frms As Object = Nothing
        Dim frm As Object = Nothing
        Dim rs As Object = Nothing
        Try
            Dim tmpElements As New List(Of AccessControl)
            If accessForm IsNot Nothing Then
                Try
                    ' The recordset may be Nothing, for example for an unbound form; data types
                    ' then stay 0.
                    rs = GetFormRecordset(accessForm)
                Catch
                End Try

                frms = accessForm.GetType().InvokeMember("Controls", BindingFlags.GetProperty, Nothing, accessForm, Nothing)
                Dim frmsCount As Integer = frms.GetType().InvokeMember("Count", BindingFlags.GetProperty, Nothing, frms, Nothing)
                If frmsCount > 0 Then
                    For co As Integer = 0 To frmsCount - 1
                        Dim objparams As Object() = {co}
                        frm = frms.GetType().InvokeMember("Item", BindingFlags.GetProperty, Nothing, frms, objparams)
                        If frm IsNot Nothing Then
                            Dim columns As New List(Of AccessControl)
                            Dim isMultiSelect As Boolean = False
                            Dim nameProperty As Object = frm.GetType().InvokeMember("Name", BindingFlags.GetProperty, Nothing, frm, Nothing)
                            If Not nameProperty Is Nothing Then
                                Dim widthPoints As Integer = 0
                                Dim heightPoints As Integer = 0
                                Dim [ctype] As Integer = 0
                                Try
                                    [ctype] = frm.GetType().InvokeMember("ControlType", BindingFlags.GetProperty, Nothing, frm, Nothing)
                                Catch
                                End Try
                                If AccessControl.SuitableControls.Contains([ctype]) Then
                                    If [ctype] = AccessControl.AccessControlType.SubForm Then
                                        Try
                                            subAccessForm = frm.GetType().InvokeMember("Form", BindingFlags.GetProperty, Nothing, frm, Nothing)
                                        Catch
                                        End Try
                                        If Not subAccessForm Is Nothing Then
                                            Dim subFormControlId As String
                                            Dim newNameList As List(Of String)
                                            Select Case CInt(subAccessForm.GetType().InvokeMember("DefaultView", BindingFlags.GetProperty, Nothing, subAccessForm, Nothing))
                                                Case 2
                                                    'support of a datasheet subform
                                                    Dim control As Object = Nothing
                                                    Dim prop As Object = Nothing
                                                    Dim rsSub As Object = Nothing
                                                    Try
                                                        ' The datasheet's own recordset supplies the column
                                                        ' types; it is closed in the Finally below.
                                                        rsSub = GetFormRecordset(subAccessForm)
                                                    Catch
                                                    End Try
                                                    Try
                                                        control = subAccessForm.GetType().InvokeMember("Controls", BindingFlags.GetProperty, Nothing, subAccessForm, Nothing)
                                                        If control IsNot Nothing Then
                                                            Dim controlCount As Integer = control.GetType().InvokeMember("Count", BindingFlags.GetProperty, Nothing, control, Nothing)
                                                            If controlCount > 0 Then
                                                                For i1 As Integer = 0 To controlCount - 1
                                                                    Dim objParamsItem As Object() = {i1}
                                                                    prop = control.GetType().InvokeMember("Item", BindingFlags.GetProperty, Nothing, control, objParamsItem)
                                                                    If prop IsNot Nothing Then
                                                                        Dim cw As Integer = 0
                                                                        Try
                                                                            cw = prop.GetType().InvokeMember("ColumnWidth", BindingFlags.GetProperty, Nothing, prop, Nothing)
                                                                        Catch
                                                                        End Try
                                                                        ' The Integer is used as a Boolean: a column hidden
                                                                        ' by width 0 is skipped, and so is any control whose
                                                                        ' ColumnWidth cannot be read, because cw then stays
                                                                        ' 0.
                                                                        If cw Then
                                                                            Dim cname As String = prop.GetType().InvokeMember("Name", BindingFlags.GetProperty, Nothing, prop, Nothing)
                                                                            Dim columnOrder As Integer = prop.GetType().InvokeMember("ColumnOrder", BindingFlags.GetProperty, Nothing, prop, Nothing)
                                                                            Dim columnCaption As String = ControlCaption(prop)
                                                                            ' The bookmark is built from the subform control's
                                                                            ' name and the column name; see TableColumnBookmark
                                                                            ' for how long names are cut.
                                                                            Dim bookmark As String = TableColumnBookmark(CStr(nameProperty), cname)
                                                                            Dim sDataType As Integer
                                                                            ' Reset for each column because
                                                                            ' GetFormControlDataType sets it only when it finds
                                                                            ' a bound field.
                                                                            columnAttributes = 0
                                                                            sDataType = GetFormControlDataType(prop, rsSub, columnAttributes)
                                                                            Dim newColumn As AccessControl
                                                                            newColumn = New AccessControl() With {.Name = cname, .Caption = columnCaption, .Bookmark = bookmark, .ColumnOrder = columnOrder, .DataType = sDataType, .FieldAttributes = columnAttributes}
                                                                            columns.Add(newColumn)
                                                                        End If
                                                                    End If
                                                                Next
                                                                ' Columns are sorted by their datasheet position
                                                                ' after all of them are gathered, so control order
                                                                ' on the subform does not matter.
                                                                columns = columns.OrderBy(Function(c As AccessControl) c.ColumnOrder).ToList
                                                            End If
                                                        End If
                                                    Catch e As Exception
                                                        Helper.ReportError(e, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
                                                    Finally
                                                        If Not control Is Nothing Then Helper.MarshalReleaseComObject(control)
                                                        If Not prop Is Nothing Then Helper.MarshalReleaseComObject(prop)
                                                        ' GetFormRecordset hands the recordset to its caller to close.
                                                        CloseRecordset(rsSub)
                                                    End Try
                                                Case Else
                                                    ' subFormCount is local to this call, so sibling
                                                    ' subforms at the top level get ids "s1" and "s2",
                                                    ' and the first subform inside "s1" gets "s1s1".
                                                    subFormCount += 1
                                                    newNameList = New List(Of String)
                                                    ' ToList copies the parent's path, so sibling
                                                    ' subforms do not append their names to one shared
                                                    ' list. For example, the path becomes ["Main sub",
                                                    ' "Inner sub"] for a nested subform.
                                                    If subFormNames IsNot Nothing Then newNameList = subFormNames.ToList
                                                    newNameList.Add(CStr(nameProperty))
                                                    subFormControlId = subFormId & "s" & subFormCount.ToString
                                                    GetAccessFormSuitableControls(subAccessForm, _elements, _subFormControls, newNameList, subFormControlId)
                                                    ' The subform control itself gets no entry. Both
                                                    ' objects are released and set to Nothing so the
                                                    ' releases at the end of the loop do not release
                                                    ' them a second time.
                                                    Helper.MarshalReleaseComObject(frm) : frm = Nothing
                                                    Helper.MarshalReleaseComObject(subAccessForm) : subAccessForm = Nothing
                                                    Continue For
                                            End Select
                                            ' A datasheet subform falls through to the code below
                                            ' and becomes one entry whose Columns holds the
                                            ' columns collected above.
                                            Helper.MarshalReleaseComObject(subAccessForm) : subAccessForm = Nothing
                                        End If
                                    Else
                                        Dim cm As Object = Nothing
                                        Dim alt As Object = Nothing
                                        ' An option group is kept only if at least one of its
                                        ' child controls is an option button. If reading its child
                                        ' controls throws, the Catch leaves supported False
                                        ' without skipping, so the group is kept.
                                        If [ctype] = AccessControl.AccessControlType.OptionGroup Then
                                            supported = False
                                            Try
                                                cm = frm.GetType().InvokeMember("Controls", BindingFlags.GetProperty, Nothing, frm, Nothing)
                                                If Not cm Is Nothing Then
                                                    For i1 As Integer = 0 To cm.GetType().InvokeMember("Count", BindingFlags.GetProperty, Nothing, cm, Nothing) - 1
                                                        Dim itemArgs As Object() = {i1}
                                                        alt = Nothing
                                                        Try
                                                            alt = cm.GetType().InvokeMember("Item", BindingFlags.GetProperty, Nothing, cm, itemArgs)
                                                        Catch
                                                        End Try
                                                        If Not alt Is Nothing Then
                                                            Dim altType As Integer = 0
                                                            Try
                                                                altType = alt.GetType().InvokeMember("ControlType", BindingFlags.GetProperty, Nothing, alt, Nothing)
                                                            Catch
                                                            End Try
                                                            If altType = AccessControl.AccessControlType.OptionButton Then
                                                                supported = True : Exit For
                                                            End If
                                                        End If
                                                    Next
                                                    ' Continue For leaves the Try block, and its Finally
                                                    ' still releases alt and cm.
                                                    If Not supported Then Continue For
                                                End If
                                            Catch
                                            Finally
                                                If Not alt Is Nothing Then Helper.MarshalReleaseComObject(alt)
                                                If Not cm Is Nothing Then Helper.MarshalReleaseComObject(cm)
                                            End Try
                                        ElseIf [ctype] = 110 Then 'Access.AcControlType.acListBox
                                            Dim lb As Access.ListBox = DirectCast(frm, Access.ListBox)
                                            ' MultiSelect 0 means single selection; any larger
                                            ' value means the list box accepts several selections.
                                            isMultiSelect = lb.MultiSelect > 0
                                        ElseIf [ctype] = 126 Then 'Access.AcControlType.acAttachment
                                            Dim att As Access.Attachment = DirectCast(frm, Access.Attachment)
                                            ' Only attachments of an image file type are kept, and
                                            ' only they get a width and height. Other controls
                                            ' keep a size of 0.
                                            If Not AttachmentIsImage(att) Then Continue For
                                            ' Control sizes come in twips and are stored in
                                            ' points, using the screen DPI per axis.
                                            widthPoints = TwipsToPoints(att.Width, True)
                                            heightPoints = TwipsToPoints(att.Height, False)
                                        End If
                                    End If
                                    Dim tabIndex As Integer = frm.GetType().InvokeMember("TabIndex", BindingFlags.GetProperty, Nothing, frm, Nothing)
                                    Dim tag As String = Nothing
                                    Try
                                        tag = frm.GetType().InvokeMember("Tag", BindingFlags.GetProperty, Nothing, frm, Nothing)
                                    Catch
                                    End Try
                                    fieldAttributes = 0
                                    ' Reset before each control because the ByRef argument is set
                                    ' only when a bound field is found.
                                    Dim dataType As Integer = GetFormControlDataType(frm, rs, fieldAttributes)
                                    Dim caption As String = GetControlCaption(frm, accessForm)
                                    ' SubFormNames and SubFormId are Nothing for controls on the
                                    ' top form; inside a subform they give the path and id built
                                    ' by the calling level.
                                    Dim newControl As AccessControl = New AccessControl() With {.Name = CStr(nameProperty), .ControlType = [ctype], .TabIndex = tabIndex, .Columns = columns, .SubFormNames = subFormNames, .SubFormId = subFormId, .DataType = dataType, .FieldAttributes = fieldAttributes, .IsMultiSelect = isMultiSelect, .Tag = tag, .Height = heightPoints, .Width = widthPoints, .Caption = caption}
                                    tmpElements.Add(newControl)
                                End If
                            End If
                        End If
                        If Not frm Is Nothing Then Helper.MarshalReleaseComObject(frm) : frm = Nothing
                        If Not subAccessForm Is Nothing Then Helper.MarshalReleaseComObject(subAccessForm) : subAccessForm = Nothing
                    Next
                End If
            End If
            ' Only this level's controls are sorted; controls from subforms keep the order in
            ' which their own calls produced them.
            tmpElements = OrderByTabIndex(tmpElements)
            ' subFormNames is Nothing only in the outermost call, which is where the final list is
            ' assembled.
            If subFormNames Is Nothing Then
                _elements.AddRange(tmpElements)
                ' Subform controls always come after all controls of the main form.
                _elements.AddRange(_subFormControls)
            Else
                _subFormControls.AddRange(tmpElements)
            End If

        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
        Finally
            ' Closes the form's recordset from GetFormRecordset; CloseRecordset accepts Nothing.
            CloseRecordset(rs)
            If Not frm Is Nothing Then Helper.MarshalReleaseComObject(frm)
            If Not frms Is Nothing Then Helper.MarshalReleaseComObject(frms)
            If Not subAccessForm Is Nothing Then Helper.MarshalReleaseComObject(subAccessForm)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the control's "LabelName" property, the name of its attached label, and returns that
    ''' label's Caption from the same form. It returns Nothing when the property is missing or
    ''' empty, when the label cannot be found, or when any other lookup fails.
    ''' </summary>
    Private Shared Function GetControlCaption(ctl As Access.Control, frm As Access.Form) As String
        GetControlCaption = Nothing
        Try
            Dim controlName As String = ctl.Properties("LabelName").Value
            If String.IsNullOrEmpty(controlName) = False Then
                GetControlCaption = CType(frm.Controls(controlName), Access.Label).Caption
            End If
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Prefers the form's RecordsetClone. When that is unavailable, it opens the form's
    ''' RecordSource from CurrentDb instead. Returns Nothing when both fail. The caller owns the
    ''' returned recordset and must pass it to CloseRecordset; only the CurrentDb wrapper is
    ''' released here.
    ''' </summary>
    Private Shared Function GetFormRecordset(accessForm As Object) As Object
        Dim rs As Object = Nothing
        Dim db As Object = Nothing
        Try
            Try
                rs = accessForm.RecordsetClone
            Catch
            End Try
            If rs Is Nothing Then
                Try
                    Dim objParams As Object() = {accessForm.RecordSource, MissingValue, MissingValue, MissingValue}
                    db = Application.GetType().InvokeMember("CurrentDb", BindingFlags.InvokeMethod, Nothing, Application, Nothing)
                    rs = db.GetType().InvokeMember("OpenRecordset", BindingFlags.InvokeMethod, Nothing, db, objParams)
                Catch
                End Try
            End If
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
        Finally
            If Not db Is Nothing Then Helper.MarshalReleaseComObject(db)
        End Try
        Return rs
    End Function

    ''' <summary>
    ''' Closes and releases a recordset handed over to its user, such as GetFormRecordset's; a
    ''' close that fails is ignored, and Nothing is passed over.
    ''' </summary>
    Private Shared Sub CloseRecordset(rs As Object)
        If rs Is Nothing Then Return
        Try
            rs.close()
        Catch
        End Try
        Helper.MarshalReleaseComObject(rs)
    End Sub

    ''' <summary>
    ''' Returns the DAO Type of the field the control is bound to and sets attributes to that
    ''' field's Attributes. It returns 0 and leaves attributes alone when the control's runtime type
    ''' lists no ControlSource, when the source is an expression starting with "=", when there is no
    ''' recordset, or when no field has that name. For example, a control bound to a Date/Time field
    ''' returns 8, dbDate.
    ''' </summary>
    Private Shared Function GetFormControlDataType(control As Access.Control, rs As Object, ByRef attributes As Integer) As Integer
        Dim flds As Object = Nothing
        Dim boundField As Object = Nothing
        Try
            Dim props As System.Reflection.PropertyInfo() = control.GetType().GetProperties()
            If props.Where(Function(p As PropertyInfo) p.Name = "ControlSource").Any Then

                If CStr(control.ControlSource).StartsWith("=") = False Then
                    If Not rs Is Nothing Then
                        flds = rs.GetType().InvokeMember("Fields", BindingFlags.GetProperty, Nothing, rs, Nothing)
                        Dim objParams As Object() = {control.ControlSource}
                        Try
                            boundField = flds.GetType().InvokeMember("Item", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.GetProperty, Nothing, flds, objParams)
                            GetFormControlDataType = boundField.GetType().InvokeMember("Type", BindingFlags.GetProperty, Nothing, boundField, Nothing)
                            attributes = boundField.GetType().InvokeMember("Attributes", BindingFlags.GetProperty, Nothing, boundField, Nothing)
                        Catch
                        End Try
                    End If
                End If
            End If
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", control.Name & "; " & control.controltype.ToString)
        Finally
            If Not boundField Is Nothing Then Helper.MarshalReleaseComObject(boundField)
            If Not flds Is Nothing Then Helper.MarshalReleaseComObject(flds)
        End Try
    End Function

    ''' <summary>
    ''' Compare start of type names of body and header or end of declaration
    ''' procedureName can be changed from sub or function to property
    ''' </summary>
    ''' <param name="lineNumber">start searching from this line</param>
    Friend Shared Function DepthCorrectProcType(ByRef code As vbe.CodeModule, procName As String, lineNumber As Integer) As vbe.vbext_ProcKind
        ' Purpose     : Identifies procedure kind (module, property get, property let...).
        ' Arguments   : Name of procedure, line number of definition.
        Dim r As Integer
        ' Scans forward from lineNumber for the first declaration line of procName and returns the
        ' kind it declares. Public, Private, Friend and Static are removed from the line first.
        ' For example, "Public Property Get Total(x)" becomes "Property Get Total(x)" and gives
        ' vbext_pk_Get. The words are removed wherever they occur in the line, not only at its
        ' start.
        Dim s As String
        Dim ProcBodyAtLine As Integer

        ' Stays vbext_pk_Proc when no matching declaration line is found before the end of the
        ' module.
        DepthCorrectProcType = vbe.vbext_ProcKind.vbext_pk_Proc
        ' Get start line of procedure body.
        ProcBodyAtLine = lineNumber
        For r = ProcBodyAtLine To code.CountOfLines
            s = code.Lines(r, 1)
            s = s.Replace("Public", "")
            s = s.Replace("Private", "")
            s = s.Replace("Friend", "")
            s = s.Replace("Static", "")
            s = s.TrimStart
            ' Function or sub, e.g.:
            '   Function DummyFunction(Dummy As Variant) As Boolean
            If s.StartsWith("Function " & procName & "(") OrElse _
                s.StartsWith("Sub " & procName & "(") Then
                DepthCorrectProcType = vbe.vbext_ProcKind.vbext_pk_Proc
                Exit For
            End If
            If s.StartsWith("Property Get " & procName & "(") Then
                DepthCorrectProcType = vbe.vbext_ProcKind.vbext_pk_Get
                Exit For
            End If
            If s.StartsWith("Property Set " & procName & "(") Then
                DepthCorrectProcType = vbe.vbext_ProcKind.vbext_pk_Set
                Exit For
            End If
            If s.StartsWith("Property Let " & procName & "(") Then
                DepthCorrectProcType = vbe.vbext_ProcKind.vbext_pk_Let
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Looks up the component by name in the active VBA project and delegates to the component
    ''' overload. An unknown name, a missing project or a missing Access instance yields an empty
    ''' list.
    ''' </summary>
    Friend Shared Function ModuleProcedures(ByVal moduleName As String, Optional ByVal onlyPublic As Boolean = True) As List(Of String)
        ModuleProcedures = New List(Of String)
        Dim vbeActive As vbe.VBE = Nothing
        Dim activePrj As vbe.VBProject = Nothing
        Dim component As vbe.VBComponent = Nothing
        Try
            If Application Is Nothing Then Exit Function
            vbeActive = Application.VBE
            If vbeActive.ActiveVBProject Is Nothing Then Exit Function
            activePrj = vbeActive.ActiveVBProject
            Try
                component = activePrj.VBComponents.Item(moduleName)
            Catch
            End Try
            If Not component Is Nothing Then
                ModuleProcedures.AddRange(ModuleProcedures(component, onlyPublic))
            End If
        Finally
            If Not component Is Nothing Then Helper.MarshalReleaseComObject(component)
            If Not activePrj Is Nothing Then Helper.MarshalReleaseComObject(activePrj)
            If Not vbeActive Is Nothing Then Helper.MarshalReleaseComObject(vbeActive)
        End Try
    End Function
    ''' <summary>
    ''' Walks a module's procedures, starting after its declaration section. At each position it
    ''' names the procedure, corrects its kind, tests for a "Private " prefix, and jumps past the
    ''' procedure. Each name is added once, so Property Get and Let pairs appear as one entry.
    ''' </summary>
    Friend Shared Function ModuleProcedures(ByVal vbComponent As vbe.VBComponent, Optional ByVal onlyPublic As Boolean = True) As List(Of String)
        ModuleProcedures = New List(Of String)
        Dim cm As vbe.CodeModule = vbComponent.CodeModule
        With cm
            Dim lineNo As Integer = .CountOfDeclarationLines + 1
            Dim procName As String
            Dim endLine As Integer
            Dim currentProcedureType As vbe.vbext_ProcKind
            Do Until lineNo >= .CountOfLines
                ' Get name of a procedure in the line.
                procName = .ProcOfLine(lineNo, currentProcedureType)
                ' Possibly correct the type of the procedure (Set, Get, Let).
                currentProcedureType = DepthCorrectProcType(cm, procName, lineNo)
                ' Only a body line that starts with "Private " counts as private; a procedure with
                ' no modifier counts as public.
                Dim isPrivate = .Lines(.ProcBodyLine(procName, currentProcedureType), 1).TrimStart.StartsWith("Private ")
                ' The same as Not onlyPublic OrElse Not isPrivate: with onlyPublic False, every
                ' procedure is listed.
                If (onlyPublic AndAlso isPrivate = False) OrElse (onlyPublic = False) Then
                    If Not ModuleProcedures.Contains(procName) Then
                        ModuleProcedures.Add(procName)
                    End If
                End If
                ' Get line number of next procedure in this module.
                endLine = .ProcStartLine(procName, currentProcedureType) + .ProcCountLines(procName, currentProcedureType) + 1
                If endLine > lineNo Then
                    lineNo = endLine
                Else
                    lineNo += 1
                End If
            Loop
        End With
    End Function

    ''' <summary>
    ''' Finds the object the user is working on. It first uses GetActiveForm, which may show a
    ''' message, and otherwise uses Application.CurrentObjectName and CurrentObjectType. Only forms,
    ''' tables and queries are accepted. The ByRef objectName and objectType are set only then, and
    ''' the matching AccessObject from AllForms, AllTables or AllQueries is returned. Returns
    ''' Nothing in every other case.
    ''' </summary>
    Friend Shared Function SelectedObject(ByRef objectName As String, ByRef objectType As Access.AcObjectType, Optional ByVal isLoaded As Boolean = False) As Microsoft.Office.Interop.Access.AccessObject
        Dim objectTypes As New List(Of Access.AcObjectType)({Access.AcObjectType.acForm, Access.AcObjectType.acTable, Access.AcObjectType.acQuery})
        Dim selObject As Microsoft.Office.Interop.Access.Form = GetActiveForm()
        Dim ot As Access.AcObjectType = Nothing
        Dim nm As String = Nothing
        If selObject IsNot Nothing Then
            ' A datasheet returned by GetActiveForm is classified by its TypeName, so a table or
            ' query datasheet resolves to acTable or acQuery rather than acForm.
            ot = GetAccessObjectType(selObject)
            nm = selObject.Name
        Else
            nm = Application.CurrentObjectName
            ot = Application.CurrentObjectType
        End If
        If Not String.IsNullOrEmpty(nm) AndAlso objectTypes.Contains(ot) Then
            objectName = nm : objectType = ot
            If ot = Access.AcObjectType.acForm Then
                Return Application.CurrentProject.AllForms(nm)
            ElseIf ot = Access.AcObjectType.acTable Then
                Return Application.CurrentData.AllTables(nm)
            ElseIf ot = Access.AcObjectType.acQuery Then
                Return Application.CurrentData.AllQueries(nm)
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Calls a VBA procedure through Application.Run, with one branch per argument count because
    ''' Run takes separate optional arguments. Six or more arguments pass only the first six. A
    ''' result of Nothing, including after a reported error, raises DocumentCreationException, so
    ''' the called procedure must return a value.
    ''' </summary>
    Friend Shared Function Run(procedureName As String, ParamArray arguments() As Object) As Object
        Run = Nothing
        Try
            Select Case arguments.Length
                Case 0
                    Run = Application.Run(procedureName)
                Case 1
                    Run = Application.Run(procedureName, arguments(0))
                Case 2
                    Run = Application.Run(procedureName, arguments(0), arguments(1))
                Case 3
                    Run = Application.Run(procedureName, arguments(0), arguments(1), arguments(2))
                Case 4
                    Run = Application.Run(procedureName, arguments(0), arguments(1), arguments(2), arguments(3))
                Case 5
                    Run = Application.Run(procedureName, arguments(0), arguments(1), arguments(2), arguments(3), arguments(4))
                Case Else
                    Run = Application.Run(procedureName, arguments(0), arguments(1), arguments(2), arguments(3), arguments(4), arguments(5))
            End Select
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
        End Try
        If Run Is Nothing Then
            Throw New DocumentCreationException( _
            "Perhaps VBA Project is not compilable. Please try to compile VBA Project to find the problem.")
        End If
    End Function
    ''' <summary>
    ''' Returns the database's "AppTitle" property. When that property is missing (the lookup
    ''' throws) or empty, it falls back to the project file name without its extension, for example
    ''' "Sales.accdb" gives "Sales".
    ''' </summary>
    Friend Shared Function Platform() As String
        Platform = Nothing
        Dim db As Object = Nothing
        Dim prs As Object = Nothing
        Dim prp As Object = Nothing
        Try
            Try
                db = Application.GetType().InvokeMember("CurrentDb", BindingFlags.InvokeMethod, Nothing, Application, Nothing)
                prs = db.GetType().InvokeMember("Properties", BindingFlags.GetProperty, Nothing, db, Nothing)
                Dim objparams As Object() = {"AppTitle"}
                prp = prs.GetType().InvokeMember("Item", BindingFlags.GetProperty, Nothing, prs, objparams)
                Platform = prp.GetType().InvokeMember("Value", BindingFlags.GetProperty, Nothing, prp, Nothing)
            Catch
            Finally
                If Not prp Is Nothing Then
                    Helper.MarshalReleaseComObject(prp)
                End If
                If Not prs Is Nothing Then
                    Helper.MarshalReleaseComObject(prs)
                End If
                If Not db Is Nothing Then
                    Helper.MarshalReleaseComObject(db)
                End If
            End Try
            If String.IsNullOrEmpty(Platform) Then
                Platform = IO.Path.GetFileNameWithoutExtension(Application.CurrentProject.Name)
            End If
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
        End Try
    End Function
    ''' <summary>
    ''' Searches only standard modules, and through ModuleProcedures' default only their public
    ''' procedures, so a private procedure counts as missing. Contains compares strings exactly, so
    ''' the case of procedureName must match the declaration. A module that fails to read is
    ''' skipped.
    ''' </summary>
    Friend Shared Function ProcedureExists(procedureName As String) As Boolean
        For Each cmpnt As vbe.VBComponent In Application.VBE.ActiveVBProject.VBComponents
            Try
                If cmpnt.Type = vbe.vbext_ComponentType.vbext_ct_StdModule Then
                    If ModuleProcedures(cmpnt.Name).Contains(procedureName) Then Return True
                End If
            Catch
            End Try
        Next
        Return False
    End Function
#End Region
#Region "Private Methods"

    ''' <summary>Check for supported picture type.</summary>
    ''' <remarks>Only file extensions supported by this library are taken into account.</remarks>
    ''' <param name="attachment">Attachment control</param>
    ''' <returns>True if supported, otherwise false.</returns>
    Private Shared Function AttachmentIsImage(attachment As Access.Attachment) As Boolean
        ' Compares the lowercased FileType of the attachment with the extensions listed below. Any
        ' failure to read it, for example an attachment with no file, gives False.
        AttachmentIsImage = False
        Dim ext As List(Of String) = New List(Of String)(New String() {"bmp", "rle", "dib", "gif", "jpeg", "jpg", "jpe", "exif", "png", "tiff", "tif", "icon", "ico", "wmf", "emf"})
        Try

            AttachmentIsImage = ext.Contains(attachment.FileType().ToLower)
        Catch
            AttachmentIsImage = False
        End Try
    End Function
    ''' <summary>
    ''' Probes the form by reading its name; a failure is treated as the 2455 condition. The Static
    ''' flag keeps a detected failure for the rest of the process, so after one failure every later
    ''' call returns True without probing again.
    ''' </summary>
    Private Shared Function Test2455(robjForm As Object) As Boolean
        Static blRet As Boolean
        Dim lngCount As Integer
        Test2455 = False
        If blRet Then
            Test2455 = True
        ElseIf lngCount >= 10 Then
            Test2455 = True
            blRet = Test2455
        Else
            Try
                Dim formName As String = robjForm.name
            Catch ex As Exception
                Test2455 = True
                blRet = Test2455
                Exit Function
            End Try
        End If
    End Function

    ''' <summary>
    ''' Starts at Screen.ActiveControl and follows Parent upward while a parent can be read, so a
    ''' control on a subform climbs to the outermost form. The last object is returned only when its
    ''' TypeName starts with "Form_". When no control is active, Screen.ActiveControl throws and the
    ''' result is Nothing.
    ''' </summary>
    Private Shared Function GetTopForm(Optional ByVal ctl As Object = Nothing) As Access.Form
        GetTopForm = Nothing
        If Application Is Nothing Then Exit Function
        Try
            Dim p As Object = Nothing
            If ctl Is Nothing Then
                Try
                    ctl = Application.Screen.ActiveControl
                    p = ctl
                    Dim lastP As Object = Nothing
                    Do
                        lastP = Nothing
                        Try
                            lastP = p.Parent
                        Catch
                        End Try
                        ' The walk stops at the first object whose Parent is Nothing or cannot be
                        ' read; that object is taken as the top.
                        If lastP Is Nothing Then Exit Do
                        p = lastP
                    Loop
                    If Not p Is Nothing Then
                        If TypeName(p).StartsWith("Form_") Then
                            Return p
                        End If
                    End If
                Catch
                End Try
            End If

        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
        End Try
    End Function

    ''' <summary>
    ''' Reports 64-bit when the character at index 20 of Application.ProductCode is "1". A missing
    ''' property or a shorter code gives False.
    ''' </summary>
    Private Shared Function IsOffice64() As Boolean
        Dim ret As Boolean = False
        Try
            Dim productCode As String = Application.GetType().InvokeMember("ProductCode", BindingFlags.GetProperty, Nothing, Application, Nothing)
            If String.Equals("1", productCode.Substring(20, 1), StringComparison.InvariantCulture) Then ret = True
        Catch
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Reads Application.&lt;parentName&gt;.&lt;objectsCollectionName&gt;, for example
    ''' CurrentProject.AllForms or CurrentData.AllQueries, and returns the Name of each item. With
    ''' onlyIsLoaded, an item is kept only when its IsLoaded value parses as True. A missing parent
    ''' or collection yields an empty list.
    ''' </summary>
    Private Shared Function GetAccessObjects(objectsCollectionName As String, parentName As String, Optional ByVal onlyIsLoaded As Boolean = False) As List(Of String)
        GetAccessObjects = New List(Of String)
        If Application Is Nothing Then Exit Function
        Dim currentDataParent As Object = Nothing
        Dim allObjects As Object = Nothing
        Dim itm As Object = Nothing
        Try
            Try
                currentDataParent = Application.GetType().InvokeMember(parentName, BindingFlags.GetProperty, Nothing, Application, Nothing)
            Catch
            End Try
            If currentDataParent IsNot Nothing Then
                Try
                    allObjects = currentDataParent.GetType().InvokeMember(objectsCollectionName, BindingFlags.GetProperty, Nothing, currentDataParent, Nothing)
                Catch
                End Try
                If Not allObjects Is Nothing Then
                    Dim itmCnt As Integer = allObjects.GetType().InvokeMember("Count", BindingFlags.GetProperty, Nothing, allObjects, Nothing)
                    If itmCnt > 0 Then
                        For icol As Integer = 0 To itmCnt - 1
                            Dim itemArgs As Object() = {icol}
                            Try
                                itm = allObjects.GetType().InvokeMember("Item", BindingFlags.GetProperty, Nothing, allObjects, itemArgs)
                            Catch
                            End Try
                            If itm IsNot Nothing Then
                                Dim nm As String = itm.GetType().InvokeMember("Name", BindingFlags.GetProperty, Nothing, itm, Nothing)
                                If onlyIsLoaded Then
                                    Dim loaded As Boolean = False
                                    Try
                                        ' Under late binding, the IsLoaded value is converted to a
                                        ' string for TryParse, so "True" parses to True and
                                        ' "False" parses to False.
                                        If Boolean.TryParse(itm.GetType().InvokeMember("IsLoaded", BindingFlags.GetProperty, Nothing, itm, Nothing), loaded) Then
                                            If loaded Then GetAccessObjects.Add(nm)
                                        End If
                                    Catch
                                    End Try
                                Else
                                    GetAccessObjects.Add(nm)
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Finally
            If Not currentDataParent Is Nothing Then Helper.MarshalReleaseComObject(currentDataParent)
            If Not allObjects Is Nothing Then Helper.MarshalReleaseComObject(allObjects)
            If Not itm Is Nothing Then Helper.MarshalReleaseComObject(itm)
        End Try
        ' The wrappers for all items except the last are not released explicitly; this forced
        ' collection lets them be finalized.
        GC.Collect()
    End Function

    ''' <summary>
    ''' Normalizes both names with DestApp.Current.BookmarkNormalizeName and joins them with "_".
    ''' When their combined length reaches the maximum, the table part is cut to max\2 characters
    ''' and the column part to max\2 - 1. For example, with a maximum of 40, lengths 30 and 15
    ''' become 20 and 19, giving 20 + 1 + 19 = 40 characters.
    ''' </summary>
    Private Shared Function TableColumnBookmark(tableObjectName As String, columnControlName As String) As String
        TableColumnBookmark = String.Empty
        Dim bookmarkNameMaxLength As Integer = DestApp.Current.MaxBookmarkNameLength
        Dim tableObjectNameValid As String = DestApp.Current.BookmarkNormalizeName(tableObjectName, Nothing)
        Dim columnControlNameValid As String = DestApp.Current.BookmarkNormalizeName(columnControlName, Nothing)
        If tableObjectNameValid.Length + columnControlNameValid.Length >= bookmarkNameMaxLength Then
            tableObjectNameValid = tableObjectNameValid.Substring(0, Math.Min(tableObjectNameValid.Length, bookmarkNameMaxLength \ 2))
            columnControlNameValid = columnControlNameValid.Substring(0, Math.Min(columnControlNameValid.Length, bookmarkNameMaxLength \ 2 - 1))
        End If
        Return tableObjectNameValid & "_" & columnControlNameValid
    End Function
    Private Shared Function OrderByTabIndex(rcol As List(Of AccessControl)) As List(Of AccessControl)
        ' LINQ's Order By is a stable sort, so controls with equal tab indexes keep their
        ' collection order.
        Return (From x In rcol Order By x.TabIndex).ToList
    End Function

    ''' <summary>
    ''' Reads the screen DPI from a throwaway form's Graphics, for the horizontal axis when X is
    ''' True and the vertical one otherwise, and converts twips to pixels and then to points.
    ''' </summary>
    Private Shared Function TwipsToPoints(ByVal twips As Integer, ByVal X As Boolean) As Integer
        Dim dummy As New System.Windows.Forms.Form
        Dim gfx As System.Drawing.Graphics = dummy.CreateGraphics
        Dim dpi As Single
        If X Then
            dpi = gfx.DpiX
        Else
            dpi = gfx.DpiY
        End If
        ' At 96 DPI, CInt(1440 / 96) = 15, so 1440 twips gives 96 pixels, and 96 * 72 / 96 gives
        ' 72 points. The divisor is rounded to an Integer first, and the result is converted to
        ' Integer on return.
        TwipsToPoints = twips / CInt(1440 / dpi) * 72 / dpi
        gfx.Dispose() : dummy.Dispose()
    End Function

#End Region

End Class
