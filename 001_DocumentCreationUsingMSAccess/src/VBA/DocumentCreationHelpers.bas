Attribute VB_Name = "DocumentCreationHelpers"
Option Compare Database
Option Explicit

' Helpers of the generated Document Creation procedures.

' The table in which the generated procedures record the documents they create (module DocumentsTable).
Public Const DocumentsTableName As String = "tblDocumentCreationDocuments"

' The add-in asks after every process run: the table's name once a process has made it, else "".
Public Function GetDocumentsTableName() As String
    Dim tbl As AccessObject
    For Each tbl In CurrentData.AllTables
        If tbl.Name = DocumentsTableName Then GetDocumentsTableName = DocumentsTableName
    Next
End Function

Public Function FileExists(ByVal FileSpec As String) As Boolean
    On Error Resume Next
    FileExists = Len(FileSpec) > 0 And Len(Dir(FileSpec)) > 0
End Function

Public Sub CreateFolder(ByVal Folder As String)
    Dim parent As String
    If Len(Folder) = 0 Or Len(Dir(Folder, vbDirectory)) > 0 Then Exit Sub
    parent = Left(Folder, InStrRev(Folder, "\") - 1)
    If Len(parent) > 2 Then CreateFolder parent
    MkDir Folder
End Sub

Public Function GetBaseName(ByVal FullFileName As String) As String
    Dim name As String
    name = Mid(FullFileName, InStrRev(FullFileName, "\") + 1)
    If InStrRev(name, ".") > 0 Then name = Left(name, InStrRev(name, ".") - 1)
    GetBaseName = name
End Function

Public Function GetExtensionName(ByVal FullFileName As String) As String
    Dim name As String
    name = Mid(FullFileName, InStrRev(FullFileName, "\") + 1)
    If InStrRev(name, ".") > 0 Then GetExtensionName = Mid(name, InStrRev(name, ".") + 1)
End Function

' The first free name with the suffix: Format's # becomes 1, 2, 3...
Public Function MakeFileNameWithSuffix(FullFileName As String, Optional Format As String = " (#)") As String
    Dim folder As String, extension As String, i As Long
    folder = Left(FullFileName, InStrRev(FullFileName, "\"))
    extension = GetExtensionName(FullFileName)
    Do
        i = i + 1
        MakeFileNameWithSuffix = folder & GetBaseName(FullFileName) & Replace(Format, "#", CStr(i)) & "." & extension
    Loop While FileExists(MakeFileNameWithSuffix)
End Function

Public Function ReplaceIllegalCharacters(ByVal Text As Variant, Optional ByVal Replacement As String = "_") As String
    Dim c As Variant
    ReplaceIllegalCharacters = Nz(Text, "")
    For Each c In Array("\", "/", ":", "*", "?", """", "<", ">", "|")
        ReplaceIllegalCharacters = Replace(ReplaceIllegalCharacters, c, Replacement)
    Next
End Function

Public Sub ErrorHandle(ByVal ErrorObject As ErrObject, ByVal ProcedureName As String)
    MsgBox "Error " & ErrorObject.Number & " in " & ProcedureName & ":" & vbCrLf & ErrorObject.Description, vbCritical
End Sub
