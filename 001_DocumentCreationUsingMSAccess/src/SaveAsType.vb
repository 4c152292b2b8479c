''' <summary>
''' Holds one save format the wizard offers: its comma-separated extension patterns, its save and
''' export type names, and whether it needs exporting; ToString shows the description with the
''' extensions.
''' </summary>
Friend Class SaveAsType
    Friend Description As String
    Friend Extensions As String
    Friend Type As String
    Friend ExportType As String
    Friend Index As Integer
    Friend NonNativeType As Boolean

    Public Overrides Function ToString() As String
        Return Description & " (" & Extensions & ")"
    End Function
End Class
