''' <summary>
''' Mail variant of OutlookItem that adds To, CC and BCC address strings, each starting as Nothing.
''' </summary>
Public Class OutlookMail
	Inherits OutlookItem

	Friend Property [To] As String
	Friend Property CC As String
	Friend Property BCC As String

	Sub New()
		MyBase.New()

		[To] = Nothing
		CC = Nothing
		BCC = Nothing
	End Sub

End Class
