Attribute VB_Name = "Timer"
Option Compare Database
Option Explicit

' Waits the given milliseconds while Access goes on handling its events.
Public Sub Wait(ByVal Milliseconds As Long)
    Dim finish As Single
    finish = VBA.Timer + Milliseconds / 1000
    Do While VBA.Timer < finish
        DoEvents
    Loop
End Sub
