Attribute VB_Name = "DocumentCreationOutlookHelpers"
Option Compare Database
Option Explicit

' What a generated e-mail procedure does with its mail.
Public Enum dcMailAction
    Display = 0
    Send = 1
    Draft = 2
End Enum

' The account to send from: the only one, or the one the user chooses. False when cancelled.
Public Function SelectEmailAccount(ByVal OutlookApplication As Object, ByVal ProcedureName As String, ByRef Account As Object) As Boolean
    Dim accounts As Object, i As Long
    Set accounts = OutlookApplication.Session.Accounts
    If accounts.Count <= 1 Then
        If accounts.Count = 1 Then Set Account = accounts(1)
        SelectEmailAccount = True
        Exit Function
    End If
    With New EmailAccountSelection
        .Caption = ProcedureName & " - select e-mail account"
        For i = 1 To accounts.Count
            .AddAccount accounts(i).DisplayName
        Next
        .Show
        If .SelectedIndex > 0 Then
            Set Account = accounts(.SelectedIndex)
            SelectEmailAccount = True
        End If
    End With
End Function
