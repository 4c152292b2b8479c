Attribute VB_Name = "DocumentCreationMessages"
Option Compare Database
Option Explicit

' Messages of the generated Document Creation procedures.

Public Function TemplateDoesntExist(ByVal TemplateFile As String) As String
    TemplateDoesntExist = "The template " & TemplateFile & " doesn't exist."
End Function

Public Function FormMustBeOpen() As String
    FormMustBeOpen = "The form must be open to create documents."
End Function

Public Function FormMayNotBeInDesignMode() As String
    FormMayNotBeInDesignMode = "The form may not be in design mode to create documents."
End Function

Public Function PleaseOpen(ByVal ObjectName As String) As String
    PleaseOpen = "Please open " & ObjectName & " first."
End Function

Public Function ActiveDatasheetIsNot(ByVal ObjectName As String) As String
    ActiveDatasheetIsNot = "The active datasheet is not " & ObjectName & "."
End Function

Public Function FileAlreadyExistsDoYouWantToReplace(ByVal FullFileName As String) As String
    FileAlreadyExistsDoYouWantToReplace = "The file " & FullFileName & " already exists." & vbCrLf & "Do you want to replace it?"
End Function

Public Function ContinueProcessing() As String
    ContinueProcessing = "Do you want to continue with the next document?"
End Function
