Partial Public Class DocumentCreationProcessWizard
    Inherits System.Windows.Forms.Form

End Class
