' Handles HTML output by starting a separate designer program rather than automating an Office
' application. A template request becomes a semicolon-separated command line for that program. The
' XML travels through a named shared memory map, and the map's random name and byte size are
' passed on the command line. The remaining members return VBA code lines for an HTMLFiller, most
' with {n} placeholders left for the caller. The current map is kept in _mmFile until the next
' start replaces it.
Imports System.Xml.Linq
Imports System.IO.MemoryMappedFiles
Imports System.Text
Imports System.IO
Imports System.Windows.Forms

Class DestAppHTML
    Inherits DestApp

    Friend Const AppName As String = "HTML"
    Friend Const ExtHtml As String = "*.htm;*.html"
    Friend Const ExtTxt As String = "*.txt"
    ''' <summary>
    ''' Kept as a field so the map outlives the CreateTemplate call while the designer starts up.
    ''' </summary>
    Private _mmFile As MemoryMappedFile = Nothing
    Private _mmFileName As String = Nothing

    Private ReadOnly _htmlFiles As String = CreateFilter(description:="HTML Files", extensions:=ExtHtml)
    Private ReadOnly _txtFiles As String = CreateFilter(description:="Text Files", extensions:=ExtTxt)
    ''' <summary>
    ''' Gives "*.htm;*.html;*.txt" for the combined filter entry.
    ''' </summary>
    Private ReadOnly _allAcceptableFilesExt As String = String.Join(";",
                                                                    (New List(Of String) From {
                                                                     ExtHtml,
                                                                     ExtTxt
                                                                     }))
    Private ReadOnly _allAcceptableFiles As String = CreateFilter(description:="All supported files", extensions _
                                                              :=_allAcceptableFilesExt)
    Private ReadOnly _basedOnFilters As New List(Of String) From {_allAcceptableFiles, _htmlFiles, _txtFiles}

    ''' <summary>
    ''' When True, CreateTemplate seeds new templates from EmailBody.html instead of WebPage.html.
    ''' </summary>
    Friend UsedByOutlook As Boolean
    Friend HTMLEditor As String = IO.Path.Combine(AppSettings.AppPath, "HTML Template Designer.exe")
    Private ReadOnly randomGenerator As New Random


    ''' <summary>
    ''' Sets FileDialogFilters here to a single HTML entry, whereas the Excel target reads its
    ''' filters from the running application. It also calls AccessHelper.AddReferenceIfNotExist for
    ''' "Office".
    ''' </summary>
    Friend Sub New()
        Name = AppName
        DefaultTemplateExtension = "html"
        TemplateBasedOnFilter = String.Join("|", _basedOnFilters)
        GUID = "{3050F1C5-98B5-11CF-BB82-00AA00BDCE0B}"
        FillerVarName = "hfr"
        FileDialogFilters = New List(Of SaveAsType) From {New SaveAsType With {.Description = "HTML Files",
                                                      .Extensions = ExtHtml}}
        AccessHelper.AddReferenceIfNotExist("Office", "{2DF8D04C-5BFA-101B-BDE5-00AA0044DE52}")
    End Sub

    Friend Overrides Function FillerPrefix() As String
        Return AppName
    End Function

    ''' <summary>
    ''' Opening and creating both start the same program. Because defaultTemplateFileName and
    ''' basedOnFile are Nothing, no starting page gets copied.
    ''' </summary>
    Friend Overrides Function OpenTemplate(templateFile As String,
                                           temporaryFile As String,
                                           xml As XDocument,
                                           Optional visible As Boolean = True,
                                           Optional caller As Integer = 0) As Boolean
        Return CreateTemplate(templateFile:=templateFile,
                              defaultTemplateFileName:=Nothing,
                              temporaryFile:=temporaryFile,
                              basedOnFile:=Nothing,
                              xml:=xml,
                              visible:=visible,
                              caller:=caller)
    End Function

    ''' <summary>
    ''' Returns True once the process has started; it does not wait for it to finish. For example,
    ''' templateFile a.html, temporaryFile t.xml, visible True and caller 0 produce
    ''' "a.html";;"t.xml";;name;size;;0, where name and size come from RandomString and
    ''' CreateMappedFile. Empty inputs leave empty fields, so the program always receives eight
    ''' fields.
    ''' </summary>
    Friend Overrides Function CreateTemplate(templateFile As String,
                                             defaultTemplateFileName As String,
                                             temporaryFile As String,
                                             basedOnFile As String,
                                             xml As XDocument,
                                             Optional visible As Boolean = True,
                                             Optional caller As Integer = 0) As Boolean
        Try
            Dim mapFileName As String = RandomString(8)
            Dim mapFileSize As Integer = CreateMappedFile(xml:=xml, mapFileName:=mapFileName)
            Dim proc As New Process
            Dim winState As String = Nothing
            proc.StartInfo.FileName = HTMLEditor
            ' Non-empty paths are wrapped in double quotes so that spaces inside a path do not
            ' split the argument.
            If Not String.IsNullOrEmpty(templateFile) Then
                templateFile = Chr(34) & templateFile & Chr(34)
            End If
            If Not String.IsNullOrEmpty(defaultTemplateFileName) Then
                defaultTemplateFileName = Chr(34) & defaultTemplateFileName & Chr(34)
            End If
            If Not String.IsNullOrEmpty(temporaryFile) Then
                temporaryFile = Chr(34) & temporaryFile & Chr(34)
            End If
            If Not String.IsNullOrEmpty(basedOnFile) Then
                basedOnFile = Chr(34) & basedOnFile & Chr(34)
            End If
            ' When visible is True, winState stays Nothing and becomes an empty field.
            If Not visible Then
                winState = "1"
                proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            End If
            ' A starting page is supplied only when a new default name is given and no base file
            ' was chosen.
            If Not String.IsNullOrEmpty(defaultTemplateFileName) AndAlso String.IsNullOrEmpty(basedOnFile) Then
                Dim fileToCopy As String
                If UsedByOutlook Then
                    fileToCopy = IO.Path.Combine(Preferences.TemplateFolder, "EmailBody.html")
                Else
                    fileToCopy = IO.Path.Combine(Preferences.TemplateFolder, "WebPage.html")
                End If
                ' The page is copied from the application folder into the template folder the
                ' first time it is needed. If the source file is missing, File.Copy throws and
                ' control goes to the Catch.
                If Not IO.File.Exists(fileToCopy) Then
                    IO.File.Copy(IO.Path.Combine(AppSettings.AppPath, IO.Path.GetFileName(fileToCopy)), fileToCopy)
                End If
                If IO.File.Exists(fileToCopy) Then
                    basedOnFile = Chr(34) & fileToCopy & Chr(34)
                End If
            End If
            proc.StartInfo.Arguments = templateFile &
                                       ";" &
                                       defaultTemplateFileName &
                                       ";" &
                                       temporaryFile &
                                       ";" &
                                       basedOnFile &
                                       ";" &
                                       mapFileName &
                                       ";" &
                                       mapFileSize.ToString &
                                       ";" &
                                       winState &
                                       ";" &
                                       caller.ToString
            ' Dispose frees only the Process object; the started program keeps running.
            proc.Start()
            proc.Dispose()
        Catch ex As Exception
            Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", "", "The action you requested was not performed.", "")
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Writes xml into a new named map whose size is its exact UTF-8 byte count, and returns that
    ''' count so the reader knows how much to take. For example, 1000 ASCII characters give 1000
    ''' bytes. An empty document gives 0, which CreateNew rejects, and a name that is already in use
    ''' also throws. Both errors reach CreateTemplate's Catch.
    ''' </summary>
    Private Function CreateMappedFile(xml As XDocument,
                                      mapFileName As String) As Integer
        Dim text As String = xml.ToString
        Dim mapFileSize As Integer = Encoding.UTF8.GetByteCount(text)
        ' The mapping of an earlier start has been read by its editor and is released.
        If _mmFile IsNot Nothing Then _mmFile.Dispose()
        _mmFile = MemoryMappedFile.CreateNew(mapFileName, mapFileSize)
        Using writer As MemoryMappedViewStream = _mmFile.CreateViewStream()
            Using memWriter As New StreamWriter(stream:=writer)
                memWriter.Write(xml.ToString)
            End Using
        End Using
        Return mapFileSize
    End Function

    ''' <summary>
    ''' Emits two lines with the same indent: one declares the filler, the other loads
    ''' strTemplateFile into it. Unlike the Excel filler, there is no document object to bind.
    ''' </summary>
    Friend Overrides Function SetFillerCodeLine(indent As Integer) As String
        Return New String(vbTab, indent) & "Dim " & FillerVarName & " As New HTMLFiller" & Environment.NewLine _
               & New String(vbTab, indent) & FillerVarName & ".Load FileName:=strTemplateFile"
    End Function

    Friend Overrides Function FillAttachmentLine() As String
        Return FillerVarName & ".FillPictureFromAttachment Bookmark:=""{0}"", Control:=!{1}"
    End Function

    ''' <summary>
    ''' {0} carries the filler method name, so one pattern serves several element kinds. Only the
    ''' datasheet branch uses {3}.
    ''' </summary>
    Friend Overrides Function FillElementLine(useDatasheet As Boolean) As String
        Dim line As String
        If useDatasheet Then
            line = FillerVarName & ".{0} Bookmark:=""{1}"", Value:=ControlValue(Control:=!{2}{3})"
        Else
            line = FillerVarName & ".{0} Bookmark:=""{1}"", Value:=Nz(!{2}.Value)"
        End If
        Return line
    End Function

    Friend Overrides Function FillPictureLine() As String
        Return FillerVarName & ".FillPicture Bookmark:=""{0}"", ImageFile:=ControlValue(Control:=!{1})"
    End Function

    Friend Overrides Function FillListCodeLine() As String
        Return FillerVarName & ".FillListFromArray Bookmark:=""{0}"", Array1D:={1}(Control:=!{2}{3})"
    End Function

    ''' <summary>
    ''' The bookmark is inserted directly, and arr2D must already be filled in the generated code.
    ''' </summary>
    Friend Overrides Function FillTableCodeLine(indent As Integer, bookmark As String) As String
        Return New String(vbTab, indent) & FillerVarName & ".FillTableFromArray Bookmark:=""" & bookmark & """, Array2D:=arr2D"
    End Function

    Friend Overrides Function FillInsertFileLine() As String
        Return FillerVarName & ".InsertFile Bookmark:=""{0}"", FileName:=ControlValue(Control:=!{1})"
    End Function

    ''' <summary>
    ''' Repeats the alphabet length times and picks one random letter from each copy, so a length of
    ''' 8 gives eight lowercase letters out of 26^8 possible names.
    ''' </summary>
    Private Function RandomString(length As Integer) As String
        Return New String((From s As String In Enumerable.Repeat("abcdefghijklmnopqrstuvwxyz", length) Select s(randomGenerator.Next(s.Length))).ToArray())
    End Function

End Class
