Attribute VB_Name = "DocumentsTable"
Option Compare Database
Option Explicit

' Records the documents the generated procedures create, in DocumentCreationHelpers' DocumentsTableName.
Public Sub RecordDocument(ByVal FullFileName As String, ByVal TemplateFile As String, ByVal ProcedureName As String)
    Dim db As DAO.Database
    Set db = CurrentDb
    On Error Resume Next
    db.TableDefs(DocumentsTableName).Name = DocumentsTableName
    If Err.Number <> 0 Then
        Err.Clear
        On Error GoTo 0
        db.Execute "CREATE TABLE [" & DocumentsTableName & "] (ID COUNTER PRIMARY KEY, Document TEXT(255), Template TEXT(255), ProcessName TEXT(255), Created DATETIME, CreatedBy TEXT(255))"
    End If
    On Error GoTo 0
    With db.OpenRecordset(DocumentsTableName, dbOpenDynaset)
        .AddNew
        !Document = Left(FullFileName, 255)
        !Template = Left(TemplateFile, 255)
        !ProcessName = ProcedureName
        !Created = Now
        !CreatedBy = Environ$("UserName")
        .Update
        .Close
    End With
End Sub
