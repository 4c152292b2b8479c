Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

''' <summary>
''' Shared helpers: error reports, COM release, URLs, folder choice, VBA names and file locks.
''' </summary>
Friend Module Helper

    ''' <summary>
    ''' Shows the error: fmt takes the source (the failing method when none is given), then the
    ''' message, the action text and any extra information.
    ''' </summary>
    Friend Sub ReportError(ex As Exception,
                           Optional fmt As String = "There was an error in {0}. This may be due to a programming bug.",
                           Optional source As String = "",
                           Optional action As String = "The action you requested was not performed.",
                           Optional info As String = "")
        If String.IsNullOrEmpty(source) Then
            source = If(ex.TargetSite IsNot Nothing, ex.TargetSite.DeclaringType.Name & "." & ex.TargetSite.Name, ex.Source)
        End If
        Dim text As String = String.Format(fmt, source) & vbCrLf & vbCrLf & ex.Message & vbCrLf & vbCrLf & action
        If Not String.IsNullOrEmpty(info) Then text &= vbCrLf & info
        MessageBox.Show(text, AppSettings.AppProduct(), MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Releases a COM object; Nothing and .NET objects are left alone.
    ''' </summary>
    Friend Sub MarshalReleaseComObject(o As Object)
        If o IsNot Nothing AndAlso Marshal.IsComObject(o) Then
            Marshal.ReleaseComObject(o)
        End If
    End Sub

    ''' <summary>
    ''' Joins URL parts with exactly one slash at each join.
    ''' </summary>
    Friend Function UrlCombine(ParamArray parts() As String) As String
        Dim url As String = ""
        For Each part As String In parts
            If url.Length = 0 Then
                url = part
            Else
                url = url.TrimEnd("/"c) & "/" & part.TrimStart("/"c)
            End If
        Next
        Return url
    End Function

    ''' <summary>
    ''' Lets the user choose a folder, starting at start. Returns "" when cancelled.
    ''' </summary>
    Friend Function SelectFolder(owner As IntPtr, start As String) As String
        Using dialog As New FolderBrowserDialog()
            dialog.SelectedPath = start
            Dim window As New NativeWindow()
            window.AssignHandle(owner)
            Try
                If dialog.ShowDialog(window) = DialogResult.OK Then Return dialog.SelectedPath
            Finally
                window.ReleaseHandle()
            End Try
        End Using
        Return ""
    End Function

    ''' <summary>
    ''' Makes a valid VBA name: characters other than letters, digits and underscore become
    ''' replacement, a name that does not start with a letter gets an "x" in front, and the result
    ''' is cut to maxLength.
    ''' </summary>
    Friend Function NormalizeVBAName(s As String, maxLength As Integer, replacement As String) As String
        Dim name As String = Regex.Replace(If(s, ""), "[^A-Za-z0-9_]", replacement)
        If name.Length = 0 OrElse Not Char.IsLetter(name(0)) Then name = "x" & name
        Return If(name.Length > maxLength, name.Substring(0, maxLength), name)
    End Function

    ''' <summary>
    ''' True when the file exists and another program holds it open.
    ''' </summary>
    Friend Function FileIsOpen(path As String) As Boolean
        If Not File.Exists(path) Then Return False
        Try
            Using stream As New FileStream(path, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            End Using
            Return False
        Catch ex As IOException
            Return True
        End Try
    End Function
End Module
