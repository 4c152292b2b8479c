VERSION 5.00
Begin {C62A69F0-16DC-11CE-9E98-00AA00574A4F} EmailAccountSelection 
   Caption         =   "Select e-mail account"
   ClientHeight    =   2400
   ClientLeft      =   120
   ClientTop       =   465
   ClientWidth     =   4200
   StartUpPosition =   1  'CenterOwner
End
Attribute VB_Name = "EmailAccountSelection"
Attribute VB_GlobalNameSpace = False
Attribute VB_Creatable = False
Attribute VB_PredeclaredId = True
Attribute VB_Exposed = False
Option Explicit

' Lets the user choose the e-mail account: a list of the accounts, OK and Cancel. The controls are
' made when the form starts.
Private WithEvents lstAccounts As MSForms.ListBox
Private WithEvents cmdOK As MSForms.CommandButton
Private WithEvents cmdCancel As MSForms.CommandButton
Private m_selectedIndex As Long

Private Sub UserForm_Initialize()
    Set lstAccounts = Me.Controls.Add("Forms.ListBox.1", "lstAccounts")
    lstAccounts.Move 6, 6, 198, 90
    Set cmdOK = Me.Controls.Add("Forms.CommandButton.1", "cmdOK")
    cmdOK.Move 60, 102, 66, 24
    cmdOK.Caption = "OK"
    cmdOK.Default = True
    Set cmdCancel = Me.Controls.Add("Forms.CommandButton.1", "cmdCancel")
    cmdCancel.Move 132, 102, 66, 24
    cmdCancel.Caption = "Cancel"
    cmdCancel.Cancel = True
End Sub

Public Sub AddAccount(ByVal DisplayName As String)
    lstAccounts.AddItem DisplayName
    If lstAccounts.ListIndex < 0 Then lstAccounts.ListIndex = 0
End Sub

' The 1-based number of the chosen account; 0 when cancelled.
Public Property Get SelectedIndex() As Long
    SelectedIndex = m_selectedIndex
End Property

Private Sub cmdOK_Click()
    m_selectedIndex = lstAccounts.ListIndex + 1
    Me.Hide
End Sub

Private Sub lstAccounts_DblClick(ByVal Cancel As MSForms.ReturnBoolean)
    cmdOK_Click
End Sub

Private Sub cmdCancel_Click()
    m_selectedIndex = 0
    Me.Hide
End Sub
