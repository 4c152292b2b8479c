Attribute VB_Name = "DocumentCreationAttributes"
Option Compare Database
Option Explicit

' The Document Creation processes of this database. The add-in inserts one line per process
' after the "Dim ite(1 To" line: ite(1) procedure name, ite(2) friendly name, ite(3) object type,
' ite(4) object name, ite(5) use datasheet, ite(6) application, ite(7) records, ite(8) author,
' ite(9) date, ite(10) suffixes, ite(11) save documents, ite(12) category.

Public Function ProcedureAttributes(Optional ByVal Check As Boolean = False) As Collection
    Dim col As New Collection
    Dim ite(1 To 12) As Variant
    Set ProcedureAttributes = col
End Function

' The procedure names of the processes of an object, as a zero-based array; empty when it has none.
Public Function DocumentCreationMacros(ByVal ObjectName As String, ByVal ObjectType As Long) As String()
    Dim result() As String
    Dim item As Variant
    Dim n As Long
    result = Split(vbNullString)
    For Each item In ProcedureAttributes()
        If item(4) = ObjectName And item(3) = ObjectType Then
            ReDim Preserve result(0 To n)
            result(n) = item(1)
            n = n + 1
        End If
    Next
    DocumentCreationMacros = result
End Function

Public Function ProcedureNameToFriendlyName(ByVal ProcedureName As String) As String
    Dim item As Variant
    ProcedureNameToFriendlyName = ProcedureName
    For Each item In ProcedureAttributes()
        If item(1) = ProcedureName Then
            If Len(item(2)) > 0 Then ProcedureNameToFriendlyName = item(2)
            Exit Function
        End If
    Next
End Function

Public Function FriendlyNameToProcedureName(ByVal FriendlyName As String, ByVal ObjectName As String, ByVal ObjectType As Long) As String
    Dim item As Variant
    For Each item In ProcedureAttributes()
        If (item(2) = FriendlyName Or item(1) = FriendlyName) And item(4) = ObjectName And item(3) = ObjectType Then
            FriendlyNameToProcedureName = item(1)
            Exit Function
        End If
    Next
End Function
