Partial Public Class DocumentCreationProcessWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The wizard pages in the order ButtonNext_Click walks them.
    ''' </summary>
    Friend Enum WizardPageIndex
        ''' <summary>
        ''' Each value, counted from 0, indexes the panels array in SelectWizardPage, so this order
        ''' must match that array.
        ''' </summary>
        Source
        MailRecipients
        MailSubject
        Template
        MailOptions
        MailAttachments
        SingleOrMultipleRecords
        ''' <summary>
        ''' SingleRecord, AllRecords and SelectedRecords must stay adjacent, because the name pages
        ''' pick their text boxes by offset from SingleRecord.
        ''' </summary>
        SingleRecord
        AllRecords
        SelectedRecords
        SaveAsChoice
        SpecifyType
        SpecifyFolder
        SpecifyFilename
        SaveAsNoAutomaticOverwriting
        AdditionalCloseBehaviour
        Code
    End Enum
End Class
