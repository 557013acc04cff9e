' Declares MainForm and the five interfaces it implements.
Namespace Forms

    Public Class MainForm
        Implements IFormHost, IFormState, IActivityLogController, ITaskHost, ILanguageProvider

    End Class

End Namespace
