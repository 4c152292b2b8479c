#Region "Imports"
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.IO
#End Region 'Imports

#Region "  AppSettings  "
''' <summary>
''' App Settings common to all apps
''' </summary>
Module AppSettings

#Region " AppSettings Declarations "
    ''' <summary>
    ''' Kept as a constant so every generated message and dialog shows the same support address.
    ''' </summary>
    Friend Const EmailTo As String = "support@vendor.example"
    Friend Const AppName As String = "CALVETRO Document Creation"
    Friend Const AppPage As String = "https://www.vendor.example/"
    Friend Const DefaultHtmlTemplateName As String = "WebPage.html"
    Friend Const DefaultEmailBody As String = "EmailBody.html"
    Friend Const AppHelpRootPage As String = "https://www.vendor.example/document-creation-using-microsoft-access/"
    Friend Const UnitTestFileName As String = "unittest.txt"
    Friend Const UnitTestXMLFileName As String = "unittest.xml"
    ''' <summary>
    ''' Folder of this assembly's own file, which for an add-in is not necessarily the host
    ''' program's folder.
    ''' </summary>
    Friend Function AppPath() As String
        ' Returns the Path of the Launching EXE File
        Return Path.GetDirectoryName([Assembly].GetExecutingAssembly.Location)
    End Function
    ''' <summary>
    ''' Path.GetFileName keeps the extension, so this returns a name such as "x.dll", not "x".
    ''' </summary>
    Friend Function AppFileName() As String
        ' Returns the Launching EXE FileName (without Extension)
        Return Path.GetFileName([Assembly].GetExecutingAssembly.Location)
    End Function
    ''' <summary>
    ''' Creates the per-user folder on first use, so callers can write into it straight away. Errors
    ''' from CreateDirectory are not caught here.
    ''' </summary>
    Friend Function AppDataFolder() As String
        Dim ret As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), AppSettings.AppName)
        If Not Directory.Exists(ret) Then
            Directory.CreateDirectory(ret)
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Filled once on first use by any App* accessor and then reused for the life of the module.
    ''' </summary>
    Private _objAssemblyExecutedAttribs As Specialized.NameValueCollection = Nothing
    Friend Function AppProduct() As String
        ' Returns the Application Product found in the [Assembly] Information
        If _objAssemblyExecutedAttribs Is Nothing Then
            _objAssemblyExecutedAttribs = GetAssemblyAttribs()
        End If
        ' A key that was never stored returns Nothing, for example when the assembly has no
        ' Product attribute.
        Return _objAssemblyExecutedAttribs("Product")
    End Function
    Friend Function AppTitle() As String
        ' Returns the Application Title found in the [Assembly] Information
        If _objAssemblyExecutedAttribs Is Nothing Then
            _objAssemblyExecutedAttribs = GetAssemblyAttribs()
        End If
        Return _objAssemblyExecutedAttribs("Title")
    End Function
    Public Function AppVersion() As String
        ' Returns the Application Version found in the [Assembly] Information
        If _objAssemblyExecutedAttribs Is Nothing Then
            _objAssemblyExecutedAttribs = GetAssemblyAttribs()
        End If
        Return _objAssemblyExecutedAttribs("Version")
    End Function
    Friend Function AppVersionMajor() As String
        ' Returns the Application Version found in the [Assembly] Information
        Return CStr(Integer.Parse(AppVersion.Split(New Char() {"."c})(0)))
    End Function

    ''' <summary>
    ''' Only the six attribute types listed below are stored. Any other attribute keeps an empty
    ''' value and is skipped.
    ''' </summary>
    Private Function GetAssemblyAttribs(Optional GetExecutingAssembly As Boolean = True) As Specialized.NameValueCollection
        ' Returns a collection of [Assembly] Values
        Dim objAssemblyAttributes As Specialized.NameValueCollection = New Specialized.NameValueCollection()
        Dim objAssemblyHandle As Assembly = GetAssembly(GetExecutingAssembly)
        ' Iterate through the collection of [Assembly] Values found in the 
        ' Properties->Application->[Assembly] Info Dialog Box
        For Each objAttribute In objAssemblyHandle.GetCustomAttributes(False)
            ' Get the Current [Assembly] Attribute
            Dim strAttributeType As String = objAttribute.GetType.ToString
            Dim strAttributeValue As String = ""
            ' Store each [Assembly] Value in a collection
            Select Case strAttributeType
                Case "System.Reflection.AssemblyTrademarkAttribute"
                    strAttributeType = "Trademark"
                    strAttributeValue = CType(objAttribute, AssemblyTrademarkAttribute).Trademark.ToString
                Case "System.Reflection.AssemblyProductAttribute"
                    strAttributeType = "Product"
                    strAttributeValue = CType(objAttribute, AssemblyProductAttribute).Product.ToString
                Case "System.Reflection.AssemblyCopyrightAttribute"
                    strAttributeType = "Copyright"
                    strAttributeValue = CType(objAttribute, AssemblyCopyrightAttribute).Copyright.ToString
                Case "System.Reflection.AssemblyCompanyAttribute"
                    strAttributeType = "Company"
                    strAttributeValue = CType(objAttribute, AssemblyCompanyAttribute).Company.ToString
                Case "System.Reflection.AssemblyTitleAttribute"
                    strAttributeType = "Title"
                    strAttributeValue = CType(objAttribute, AssemblyTitleAttribute).Title.ToString
                Case "System.Reflection.AssemblyDescriptionAttribute"
                    strAttributeType = "Description"
                    strAttributeValue = CType(objAttribute, AssemblyDescriptionAttribute).Description.ToString
            End Select
            ' Only the first non-empty value for each key is kept, so a repeated attribute never
            ' becomes a comma-joined value.
            If strAttributeValue <> "" Then
                ' Only Store [Assembly] Attribute Values found in the [Assembly] Information
                If objAssemblyAttributes(strAttributeType) = "" Then
                    objAssemblyAttributes.Add(strAttributeType, strAttributeValue)
                End If
            End If
        Next
        ' Store other [Assembly] Attributes not found in the [Assembly] Information
        With objAssemblyAttributes
            ' These three keys are always added, so AppVersion never sees a missing "Version" key.
            .Add("BuildDate", AssemblyBuildDate(objAssemblyHandle).ToString)
            .Add("Version", objAssemblyHandle.GetName().Version.ToString)
            .Add("FullName", objAssemblyHandle.FullName)
        End With
        Return objAssemblyAttributes
    End Function
    Private Function GetAssembly(GetExecutingAssembly As Boolean) As Assembly
        ' Get the [assembly] Handle
        Dim ret As Assembly
        If GetExecutingAssembly Then
            ' Returns the Currently Executing Assembly
            ret = [Assembly].GetExecutingAssembly
        Else
            ' GetEntryAssembly returns Nothing when the process was not started from a managed
            ' executable, as when an add-in is loaded by a native host.
            If [Assembly].GetEntryAssembly() Is Nothing Then
                ' Returns the Assembly of the Method that has been called 
                ' by the currently executing method.
                ret = [Assembly].GetCallingAssembly()
            Else
                ' Returns the Assembly of the Method that has been called 
                ' by the currently executing method.
                ret = [Assembly].GetEntryAssembly()
            End If
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Reads the build date from the version numbers, taking Build as days and Revision as
    ''' two-second steps. Build 100 and Revision 1800 give 100 days and one hour after the base
    ''' date.
    ''' </summary>
    Private Function AssemblyBuildDate(objAssembly As Assembly, Optional blnForceFileDate As Boolean = False) As Date
        Dim objVersion As Version = objAssembly.GetName.Version
        If blnForceFileDate Then
            ' Force File Date to be returned
            AssemblyBuildDate = AssemblyFileTime(objAssembly)
        Else
            ' Attempt to Build assembly date from assembly version else Force File Date
            Try
                Dim datBuild As Date = New Date(2000, 1, 1)
                ' Calculate assembly Build date from Assembly Build number of days
                datBuild = datBuild.AddDays(objVersion.Build)
                ' Calculate assembly Build date from Assembly Revision number of seconds received
                ' Revision number can only contain up to 65535 (0 - FFFF)
                ' so multiple by 2 to support 0 - 131070 seconds (131070 / 60 / 60 = 36 Hours max)
                AssemblyBuildDate = datBuild.AddSeconds(objVersion.Revision * 2)
                ' Account for possible Day Light Saving Time adjustments when in Summer time
                If TimeZone.IsDaylightSavingTime(AssemblyBuildDate, TimeZone.CurrentTimeZone.GetDaylightChanges(AssemblyBuildDate.Year)) Then
                    AssemblyBuildDate = AssemblyBuildDate.AddHours(1)
                End If
                ' validate Build Date 
                If AssemblyBuildDate > Date.Now OrElse objVersion.Build < 730 OrElse objVersion.Revision = 0 Then
                    AssemblyBuildDate = AssemblyFileTime(objAssembly)
                End If
            Catch ex As Exception
                AssemblyBuildDate = AssemblyFileTime(objAssembly)
            End Try
        End If
    End Function
    ''' <summary>
    ''' Returns Date.MaxValue if the file time cannot be read, so callers get a value and no
    ''' exception.
    ''' </summary>
    Private Function AssemblyFileTime(objAssembly As Assembly) As Date
        ' Return File Update datetime of the [Assembly] DLL or EXE
        Try
            AssemblyFileTime = File.GetLastWriteTime(objAssembly.Location)
        Catch ex As Exception
            AssemblyFileTime = Date.MaxValue
        End Try
    End Function

    ''' <summary>
    ''' Defaults to True. Only the presence of the marker file turns it off, and a failed check
    ''' leaves it True.
    ''' </summary>
    Friend Function UseCloseHandle() As Boolean
        Dim ret As Boolean = True
        Try
            ret = Not File.Exists(Path.Combine(AppDataFolder(), "NotUseCloseHandle.txt"))
        Catch ex As Exception
        End Try
        Return ret
    End Function
#End Region 'AppSettings Declarations

    Friend Property GenerateUnitTests As Boolean

    Friend Function UnitTestFile() As String
        Return Path.Combine(AppDataFolder(), AppSettings.UnitTestFileName)
    End Function
    Friend Function UnitTestXMLFile() As String
        Return Path.Combine(AppDataFolder(), AppSettings.UnitTestXMLFileName)
    End Function
    ''' <summary>
    ''' The simulator is switched on by the mere presence of the XML file. Its content is not
    ''' checked here.
    ''' </summary>
    Friend Function UseWizardSimulator() As Boolean
        Return File.Exists(UnitTestXMLFile)
    End Function
    ''' <summary>
    ''' Folder creation errors are swallowed, so the returned path may not exist.
    ''' </summary>
    Friend Function UnitTestFolder() As String
        Dim ret As String = Path.Combine(AppDataFolder(), "tests")
        If Not Directory.Exists(ret) Then
            ' Catch Any Errors
            Try
                Directory.CreateDirectory(ret)
            Catch ex As Exception
            End Try
        End If
        Return ret
    End Function
End Module
#End Region ' AppSettings
