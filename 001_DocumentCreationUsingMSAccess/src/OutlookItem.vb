''' <summary>
''' A plain data holder for an Outlook item: the late-bound Outlook objects, message text in plain
''' or HTML form, delivery, importance and folder settings, recipients, attachment paths, and the
''' action to take on it. The constructor clears the references and defaults the action to Display.
''' </summary>
Public Class OutlookItem
	Friend Enum ItemAction
		Display
		Send
		Save
		Close
	End Enum

	Friend Enum OlBodyFormat
		''' <summary>
		''' These numbers match Outlook's own format and importance constants.
		''' </summary>
		olFormatPlain = 1
		olFormatHTML = 2
	End Enum

	Friend Enum OlImportance
		olImportanceLow = 0
		olImportanceNormal = 1
		olImportanceHigh = 2
	End Enum

	Friend Property Application As Object
	Friend Property MailItem As Object
	Friend Property Subject As String
	Friend Property Body As String
	Friend Property HTMLBody As String
	Friend Property BodyFormat As OlBodyFormat
	Friend Property DeferredDeliveryTime As Date
	Friend Property DeleteAfterSubmit As Boolean
	Friend Property Importance As OlImportance
	Friend Property SaveSentMessageFolder As Object
	Friend Property Recipients As Object
	Friend Property Attachments As List(Of String)

	Friend Property Action As ItemAction

	Friend Sub New()
		Application = Nothing
		MailItem = Nothing
		Subject = Nothing
		Body = Nothing
		HTMLBody = Nothing
		SaveSentMessageFolder = Nothing
		Recipients = Nothing
		Attachments = Nothing
		Action = ItemAction.Display
	End Sub
End Class
