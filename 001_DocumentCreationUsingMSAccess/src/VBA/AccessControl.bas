Attribute VB_Name = "AccessControl"
Option Compare Database
Option Explicit

' Values of form controls for the generated Document Creation procedures.

' The control's value, formatted when a format is given; with UseDisplayValue a combo or list
' box gives the text shown (its second column when it has one).
Public Function ControlValue(Control As Variant, Optional Format As String = "", Optional UseDisplayValue As Boolean = True) As Variant
    Dim value As Variant
    value = Control.Value
    If UseDisplayValue And (Control.ControlType = acComboBox Or Control.ControlType = acListBox) Then
        If Control.ColumnCount > 1 And Not IsNull(value) Then value = Control.Column(1)
    End If
    If IsNull(value) Then
        ControlValue = ""
    ElseIf Len(Format) > 0 Then
        ControlValue = VBA.Format(value, Format)
    Else
        ControlValue = value
    End If
End Function

' The chosen items of a multi-select list box, or all its items otherwise.
Public Function ListBoxItems(Control As Variant) As Variant
    Dim result() As String, i As Long, n As Long
    ReDim result(0 To 0)
    If Control.ItemsSelected.Count > 0 Then
        For i = 0 To Control.ItemsSelected.Count - 1
            ReDim Preserve result(0 To n)
            result(n) = Control.ItemData(Control.ItemsSelected(i))
            n = n + 1
        Next
    Else
        For i = 0 To Control.ListCount - 1
            ReDim Preserve result(0 To n)
            result(n) = Control.ItemData(i)
            n = n + 1
        Next
    End If
    ListBoxItems = result
End Function

' The values of one column of a subform, as a one-dimensional array.
Public Function ValuesInSubFormColumn(Control As Variant, ByVal ColumnControlName As String) As Variant
    Dim result() As String, n As Long
    ReDim result(0 To 0)
    With Control.Form.RecordsetClone
        If .RecordCount > 0 Then .MoveFirst
        Do While Not .EOF
            ReDim Preserve result(0 To n)
            result(n) = Nz(.Fields(Control.Form.Controls(ColumnControlName).ControlSource).Value, "")
            n = n + 1
            .MoveNext
        Loop
    End With
    ValuesInSubFormColumn = result
End Function

' Saves the first file of an attachment control to the temporary folder and returns its path;
' "" when the record has none.
Public Function SaveFirstAttachment(Control As Variant) As String
    Dim files As Object
    Set files = Control.Parent.Recordset.Fields(Control.ControlSource).Value
    If files.EOF Then Exit Function
    SaveFirstAttachment = Environ$("TEMP") & "\" & files.Fields("FileName").Value
    If Len(Dir(SaveFirstAttachment)) > 0 Then Kill SaveFirstAttachment
    files.Fields("FileData").SaveToFile SaveFirstAttachment
End Function
